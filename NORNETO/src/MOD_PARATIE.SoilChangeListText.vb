' Parses whitespace-separated numeric tables from text and maintains an array of SOIL_CHANGE
' records, each overriding one soil property (code VAR, value VAL, side TYPE) from stage nACT
' through nFIN for a soil index or a layer. Delete_SoilChange is the shared removal step used by
' the cleanup routines. Those routines restart their scans after each removal because indices
' shift and the array may become Nothing. Remove_Redudant_SoilChanges and Set_SoilChange_nFIN
' prune entries and bound their stage ranges, and Delete_Stage_ForSoilChange renumbers them when a
' stage is removed. The RETURN_ functions then read the list for one stage: one family builds
' display text, the others fetch a single overriding value.
Imports DevExpress.XtraReports.UI
Imports System.Xml.Schema
Imports System.Math

Partial Module MOD_PARATIE

    ''' <summary>
    ''' Reads rows of up to eight numbers from S, starting at character nS, until a line that is
    ''' exactly "\END" and is terminated by CRLF. Row n goes into element n of each array. Because
    ''' nS is passed ByVal, the caller learns the new read position only from the return value. That
    ''' value is the start index of the "\END" line plus two.
    ''' </summary>
    Function PAR_ToPARAM_upTo8(ByRef PAR1() As Double, ByRef PAR2() As Double, ByRef PAR3() As Double, ByRef PAR4() As Double,
                               ByRef PAR5() As Double, ByRef PAR6() As Double, ByRef PAR7() As Double, ByRef PAR8() As Double,
                               ByVal Redim1 As Boolean, ByVal Redim2 As Boolean, ByVal Redim3 As Boolean,
                               ByVal Redim4 As Boolean, ByVal Redim5 As Boolean, ByVal Redim6 As Boolean,
                               ByVal Redim7 As Boolean, ByVal Redim8 As Boolean, ByVal nPARAM As Integer,
                               ByVal nS As Integer, ByRef S As String) As Integer

        Dim i As Integer
        Dim n As Integer
        Dim n1 As Integer
        Dim S2 As String
        Dim Stmp As String
        Dim j As Integer
        Dim Tmp As String
        ' Arrays flagged for resizing start at a single element, so the row loop can grow them one
        ' index per row. Arrays not flagged must already be large enough for every row written
        ' into them.
        If Redim1 And nPARAM >= 1 Then ReDim Preserve PAR1(0 To 0)
        If Redim2 And nPARAM >= 2 Then ReDim Preserve PAR2(0 To 0)
        If Redim3 And nPARAM >= 3 Then ReDim Preserve PAR3(0 To 0)
        If Redim4 And nPARAM >= 4 Then ReDim Preserve PAR4(0 To 0)
        If Redim5 And nPARAM >= 5 Then ReDim Preserve PAR5(0 To 0)
        If Redim6 And nPARAM >= 6 Then ReDim Preserve PAR6(0 To 0)
        If Redim7 And nPARAM >= 7 Then ReDim Preserve PAR7(0 To 0)
        If Redim8 And nPARAM >= 8 Then ReDim Preserve PAR8(0 To 0)
Em01:
        ' n is the zero-based row index. It becomes 0 on the first data row.
        n = -1
Em06:
        ' Finds the end of the current line. If no CRLF remains, IndexOf returns -1 and Substring
        ' throws, so the text must contain a CRLF-terminated "\END" line.
        n1 = S.IndexOf(Chr(13) & Chr(10), nS)
        S2 = S.Substring(nS, n1 - nS)
        ' The terminator must match the whole line exactly, so "\END" with leading or trailing
        ' spaces is read as a data row.
        If S2 = "\END" Then
            nS = nS + 2
            PAR_ToPARAM_upTo8 = nS
            Exit Function
        End If
        n += 1
        ' Grows each flagged array to n+1 elements while keeping earlier rows. Only the first
        ' nPARAM arrays are touched.
        If Redim1 And nPARAM >= 1 Then ReDim Preserve PAR1(0 To n)
        If Redim2 And nPARAM >= 2 Then ReDim Preserve PAR2(0 To n)
        If Redim3 And nPARAM >= 3 Then ReDim Preserve PAR3(0 To n)
        If Redim4 And nPARAM >= 4 Then ReDim Preserve PAR4(0 To n)
        If Redim5 And nPARAM >= 5 Then ReDim Preserve PAR5(0 To n)
        If Redim6 And nPARAM >= 6 Then ReDim Preserve PAR6(0 To n)
        If Redim7 And nPARAM >= 7 Then ReDim Preserve PAR7(0 To n)
        If Redim8 And nPARAM >= 8 Then ReDim Preserve PAR8(0 To n)
Em02:
        ' Skips leading spaces before the first value. Every later value has the same skip loop,
        ' so runs of spaces between columns are allowed.
        Stmp = S.Substring(nS, 1)
        If Stmp = " " Then
            nS = nS + 1
            GoTo Em02
        End If

Em05:
        '------------------------------I°PARAM------------------------
        j = S.IndexOf(" ", nS)
        ' A value runs up to the next space, so every value, including the last one on a row, must
        ' be followed by a space. For example, in "  1.5 2 " with nPARAM = 2, the first token is
        ' "1.5" and the second is "2".
        Tmp = S.Substring(nS, j - nS)
        ' The first column is written whether or not Redim1 is set, so PAR1 must always hold index
        ' n. CDbl parses using the current culture's number format.
        PAR1(n) = CDbl(Tmp)
        nS = j + 1

        ' Once nPARAM values have been read, the remaining columns on the line are ignored and
        ' parsing jumps to the next line.
        If nPARAM = 1 Then GoTo Em04
Em08:
        '----------------------------II°PARAM-------------------------
        Stmp = S.Substring(nS, 1)
        If Stmp = " " Then
            nS = nS + 1
            GoTo Em08
        End If

        j = S.IndexOf(" ", nS)
        Tmp = S.Substring(nS, j - nS)
        ' Columns two to eight are read either way, so the cursor advances past them. They are
        ' stored only when their Redim flag is set.
        If Redim2 Then
            PAR2(n) = CDbl(Tmp)
            S2 = S2 & Tmp & vbCrLf
        End If
        nS = j + 1

        If nPARAM = 2 Then GoTo Em04
Em11:
        '----------------------------III°PARAM------------------------
        Stmp = S.Substring(nS, 1)
        If Stmp = " " Then
            nS = nS + 1
            GoTo Em11
        End If

        j = S.IndexOf(" ", nS)
        Tmp = S.Substring(nS, j - nS)
        If Redim3 Then
            PAR3(n) = CDbl(Tmp)
        End If
        nS = j + 1

        If nPARAM = 3 Then GoTo Em04
Em12:
        '----------------------------IV°PARAM------------------------
        Stmp = S.Substring(nS, 1)
        If Stmp = " " Then
            nS = nS + 1
            GoTo Em12
        End If

        j = S.IndexOf(" ", nS)
        Tmp = S.Substring(nS, j - nS)
        If Redim4 Then
            PAR4(n) = CDbl(Tmp)
        End If
        nS = j + 1

        If nPARAM = 4 Then GoTo Em04
Em13:
        '----------------------------V°PARAM------------------------
        Stmp = S.Substring(nS, 1)
        If Stmp = " " Then
            nS = nS + 1
            GoTo Em13
        End If

        j = S.IndexOf(" ", nS)
        Tmp = S.Substring(nS, j - nS)
        If Redim5 Then
            PAR5(n) = CDbl(Tmp)
        End If
        nS = j + 1

        If nPARAM = 5 Then GoTo Em04
Em14:
        '----------------------------VI°PARAM------------------------
        Stmp = S.Substring(nS, 1)
        If Stmp = " " Then
            nS = nS + 1
            GoTo Em14
        End If

        j = S.IndexOf(" ", nS)
        Tmp = S.Substring(nS, j - nS)
        If Redim6 Then
            PAR6(n) = CDbl(Tmp)
        End If
        nS = j + 1

        If nPARAM = 6 Then GoTo Em04
Em15:
        '----------------------------VII°PARAM------------------------
        Stmp = S.Substring(nS, 1)
        If Stmp = " " Then
            nS = nS + 1
            GoTo Em15
        End If

        j = S.IndexOf(" ", nS)
        Tmp = S.Substring(nS, j - nS)
        If Redim7 Then
            PAR7(n) = CDbl(Tmp)
        End If
        nS = j + 1

        If nPARAM = 7 Then GoTo Em04
Em16:
        '----------------------------VIII°PARAM------------------------
        Stmp = S.Substring(nS, 1)
        If Stmp = " " Then
            nS = nS + 1
            GoTo Em16
        End If

        j = S.IndexOf(" ", nS)
        Tmp = S.Substring(nS, j - nS)
        If Redim8 Then
            PAR8(n) = CDbl(Tmp)
        End If
        nS = j + 1
Em04:
        ' Moves nS just past the CRLF that ends the current row. Any trailing text after the last
        ' needed column is dropped.
        nS = S.IndexOf(Chr(13) & Chr(10), nS) + 2

        ' Goes back for the next row. The loop ends only through the "\END" check.
        GoTo Em06
    End Function

    ''' <summary>
    ''' Removes element n by shifting later elements down one slot and shrinking the array. Removing
    ''' the only element sets SL to Nothing, so callers must not rely on the array still existing
    ''' afterward. Any exception, such as SL being Nothing, is swallowed and leaves SL as it was.
    ''' </summary>
    Sub Delete_SoilChange(ByRef SL() As SOIL_CHANGE, ByVal n As Integer)
        Try

            Dim UB As Integer
            Dim i As Integer
            UB = SL.GetUpperBound(0)
            ' The last element can simply be dropped by shrinking the array. No shifting is
            ' needed.
            If n = UB And UB >= 0 Then
                If UB > 0 Then
                    ReDim Preserve SL(0 To UB - 1)
                Else
                    ' A zero-length array is not produced here. The single-element case sets SL to
                    ' Nothing instead.
                    SL = Nothing
                End If
            Else
                ' Example with UB = 3 and n = 1: elements 2 and 3 move to slots 1 and 2, then the
                ' array is cut to 0..2.
                For i = n To UB - 1
                    SL(i) = SL(i + 1)
                Next i
                ReDim Preserve SL(0 To UB - 1)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Deletes duplicate changes that share stage nACT, property VAR and target, keeping the later
    ''' entry in the array. There is no Try, so a Nothing array raises an exception to the caller.
    ''' </summary>
    Sub Remove_Redudant_SoilChanges(ByRef SL() As SOIL_CHANGE)
        'SISTEMA le stesse variazioni ripetate; resta attivo a livello di terreno il valore sotto e toglie il più alto/basso.
        Dim UB As Integer
        Dim n1 As Integer
        Dim n2 As Integer

Em01:
        ' The scan restarts from the top after every deletion because Delete_SoilChange shifts
        ' indices and shrinks UB. A single-entry list returns at once, and an empty array skips
        ' the loops.
        UB = SL.GetUpperBound(0)
        If UB = 0 Then Exit Sub
        For n1 = 0 To UB - 1
            For n2 = n1 + 1 To UB
                ' Two entries match when nACT, VAR and the IsAppliedToLayer flag agree and they
                ' point at the same target. The target is Soil_Index for soil-wide changes and
                ' nLayer for layer changes.
                If SL(n1).nACT = SL(n2).nACT Then
                    If SL(n1).VAR = SL(n2).VAR Then
                        If SL(n1).IsAppliedToLayer = SL(n2).IsAppliedToLayer Then
                            If SL(n1).IsAppliedToLayer = False Then
                                If SL(n1).Soil_Index = SL(n2).Soil_Index Then
                                    ' For VAR 0 to 2, TYPE is not compared, so entries differing
                                    ' only in side still count as duplicates. Higher codes also
                                    ' need an equal TYPE.
                                    If SL(n1).VAR <= 2 Then
                                        ' Removes the earlier entry n1, so the entry listed later
                                        ' wins. For example, with two c' changes for soil 1 at
                                        ' stage 2 and equal TYPE, index 0 is deleted and the
                                        ' former index 1 becomes index 0.
                                        Delete_SoilChange(SL, n1)
                                        GoTo Em01
                                    Else
                                        If SL(n1).TYPE = SL(n2).TYPE Then
                                            Delete_SoilChange(SL, n1)
                                            GoTo Em01
                                        Else
                                        End If
                                    End If
                                Else
                                End If
                            Else
                                ' Layer-applied changes are matched by layer number instead of
                                ' soil index.
                                If SL(n1).nLayer = SL(n2).nLayer Then
                                    If SL(n1).VAR <= 2 Then
                                        Delete_SoilChange(SL, n1)
                                        GoTo Em01
                                    Else
                                        If SL(n1).TYPE = SL(n2).TYPE Then
                                            Delete_SoilChange(SL, n1)
                                            GoTo Em01
                                        Else
                                        End If
                                    End If
                                Else
                                End If
                            End If
                        Else
                        End If
                    Else
                    End If
                End If
            Next n2
        Next n1
    End Sub
    ''' <summary>
    ''' Limits the list to changes starting at or before stage nST and sets each one's last active
    ''' stage. When several changes of the same soil, property and side start at different stages,
    ''' each one ends just before the next begins.
    ''' </summary>
    Sub Set_SoilChange_nFIN(ByRef SL() As SOIL_CHANGE, ByVal nST As Integer)
        ' SISTEMA LE VARIAZIONI DA nACT A nFIN NEI CASI PRECEDENTI LO SCENARIO
        ' TROVA LE VARIAZIONI IDENTICHE E REGOLA LE CONDUZIONI
        Try
Em01:
            Dim UB As Integer
            Dim i As Integer
            Dim k As Integer
            ' Em01 is the restart point after a deletion. If deletions empty the array, SL becomes
            ' Nothing and GetUpperBound throws. The Try then ends the routine quietly.
            UB = SL.GetUpperBound(0)
            If UB < 0 Then Exit Sub

            For i = 0 To UB
                ' Changes starting after stage nST are removed. Entries before the removed one
                ' have already been given nFIN, and the restart simply sets it again.
                If SL(i).nACT > nST Then
                    Delete_SoilChange(SL, i)
                    GoTo Em01
                Else
                    ' Every surviving change is first assumed to last through nST + 1.
                    SL(i).nFIN = nST + 1
                End If
            Next i

            ' Pairs are compared only on Soil_Index, VAR and TYPE. IsAppliedToLayer and nLayer are
            ' not considered here.
            If UB > 0 Then
                For i = 0 To UB - 1

                    For k = i + 1 To UB
                        If SL(i).Soil_Index = SL(k).Soil_Index Then
                            If SL(i).VAR = SL(k).VAR Then
                                If SL(i).TYPE = SL(k).TYPE Then
                                    If SL(i).nACT <> SL(k).nACT Then
                                        ' Example with nST = 5: changes starting at 1 and 3 both
                                        ' get nFIN 6, then the first is cut to Min(6, 3 - 1) = 2,
                                        ' so it is active at 1..2 and the second at 3..6. Min
                                        ' keeps the tightest limit when several later changes
                                        ' exist.
                                        If SL(i).nACT < SL(k).nACT Then
                                            SL(i).nFIN = Min(SL(i).nFIN, SL(k).nACT - 1)
                                        Else
                                            SL(k).nFIN = Min(SL(k).nFIN, SL(i).nACT - 1)
                                        End If
                                    Else


                                    End If
                                Else


                                End If
                            Else


                            End If
                        Else


                        End If
                    Next k
                Next i
            Else


            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Renumbers stages after stage n has been removed. Starts after n move down one, and every end
    ''' stage moves down one. For example, with n = 2, a change at 4..6 becomes 3..5, and one at
    ''' 2..6 becomes 2..5.
    ''' </summary>
    Sub Delete_Stage_ForSoilChange(ByRef SL() As SOIL_CHANGE, ByVal n As Integer)
        Try
            Dim MyUB As Integer
            Dim Mystage As Integer
            MyUB = SL.GetUpperBound(0)
            For Mystage = 0 To MyUB
                ' A change starting exactly at n keeps its start, so it now begins at the stage
                ' that followed the removed one.
                If SL(Mystage).nACT > n Then
                    SL(Mystage).nACT -= 1
                Else

                End If

                ' nFIN is decremented for every entry, including those ending before n.
                SL(Mystage).nFIN -= 1
            Next Mystage
        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Builds display text, one CRLF-ended line per change, for the changes active at stage MyN
    ''' that target soil nSoil or layer iLayer of boring MyB. Soil names and clay flags come from
    ''' MySoils, indexed by each change's Soil_Index.
    ''' </summary>
    Function RETURN_SoilChangeString(ByRef SL() As SOIL_CHANGE, ByRef nSoil As Integer, ByRef MyN As Integer, ByRef MyU As Integer, ByRef MySoils() As Soil, ByRef iLayer As Integer, ByRef MyB As Boring) As String
        'CERCA LE VARIAZIONI PER IL TERRENO nSoil nel MyN INPUT STEP
        Dim i As Integer
        Dim k As Integer
        Dim TMP As String
        Dim pS1 As String = " pcf"
        Dim pS2 As String = " ksf"
        Dim pS3 As String = " kcf"
        Dim pS4 As String = " psf"
        Dim pS5 As String = " ft/sec"
        Try
            ' Default labels are imperial. When MyU is 2 or more, they are taken from the
            ' GeneralInfo unit strings.
            If MyU >= 2 Then
                pS4 = " " & GeneralInfo.UnitC
                pS1 = " " & GeneralInfo.UnitDS
                pS2 = " " & GeneralInfo.UnitS
                pS3 = " " & GeneralInfo.UnitS & "/m"
                pS5 = " " & GeneralInfo.UnitL & "/sec"
            End If
            For i = 0 To SL.GetUpperBound(0)
                TMP = ""
                ' Soil-wide changes must match nSoil. Layer changes must match iLayer instead,
                ' regardless of nSoil.
                If SL(i).IsAppliedToLayer = False Then
                    If SL(i).Soil_Index <> nSoil Then Continue For
                Else
                    If SL(i).nLayer = iLayer And SL(i).nLayer <= MyB.Layers.GetUpperBound(0) Then
                        ' Writes the layer's soil index back into the caller's array element.
                        ' Later lookups by Soil_Index, such as the RETURN_SOilChange functions,
                        ' then see it.
                        SL(i).Soil_Index = MyB.Layers(iLayer)
                    Else
                        Continue For
                    End If
                End If


                ' A change is active when nACT <= MyN <= nFIN, inclusive at both ends.
                If SL(i).nACT <= MyN And SL(i).nFIN >= MyN Then
                    Select Case SL(i).VAR
                        Case 0
                            TMP = "gd= " & SL(i).VAL & pS1 & vbCrLf
                        Case 1
                            TMP = "g'= " & SL(i).VAL & pS1 & vbCrLf
                        Case 2
                            TMP = "gw= " & SL(i).VAL & pS1 & vbCrLf
                        Case 3
                            TMP = "c'= " & SL(i).VAL & pS4 & vbCrLf
                        Case 4
                            TMP = "fr= " & SL(i).VAL & " deg" & vbCrLf
                        Case 5
                            ' Codes 5 and 8 to 12 produce text only for the matching soil kind.
                            ' Otherwise TMP stays empty and the change adds nothing.
                            If MySoils(SL(i).Soil_Index).IsClay = False Then
                                TMP = "Non clay Spring KaP= " & SL(i).VAL & vbCrLf
                            Else

                            End If
                        Case 6
                            If MySoils(SL(i).Soil_Index).IsClay = False Then
                                TMP = "Non clay Spring KpP= " & SL(i).VAL & vbCrLf
                            Else
                                ' Code 6 on a clay soil still yields a line, a notice instead of a
                                ' value.
                                TMP = "Kp Change not applicable for clay type soil. " & vbCrLf
                            End If
                        Case 7
                            TMP = "Emult= " & SL(i).VAL & vbCrLf
                        Case 8
                            If MySoils(SL(i).Soil_Index).IsClay = True Then
                                TMP = "Su= " & SL(i).VAL & pS4 & vbCrLf
                            Else

                            End If
                        Case 9
                            If MySoils(SL(i).Soil_Index).IsClay = True Then
                                TMP = "Eu= " & SL(i).VAL & pS2 & vbCrLf
                            Else

                            End If
                        Case 10
                            If MySoils(SL(i).Soil_Index).IsClay = True Then
                                TMP = "Kwu= " & SL(i).VAL & pS3 & vbCrLf
                            Else

                            End If
                        Case 11
                            If MySoils(SL(i).Soil_Index).IsClay = True Then
                                TMP = "Drained" & vbCrLf
                            Else

                            End If
                        Case 12
                            If MySoils(SL(i).Soil_Index).IsClay = True Then
                                TMP = "Undrained" & vbCrLf
                            Else

                            End If
                        Case 13
                            TMP = "Perm kZ= " & SL(i).VAL & pS5 & vbCrLf
                    End Select
                    ' For codes 2 and up, TYPE -1, 0 and 1 select the side wording. Any other TYPE
                    ' leaves the line with no prefix at all. Example: VAR 3, TYPE -1, VAL 200,
                    ' soil "S1", MyU < 2 gives "Upper sides, Set: S1 c'= 200 psf".
                    If SL(i).VAR >= 2 And TMP <> "" Then
                        Select Case SL(i).TYPE
                            Case -1
                                TMP = "Upper sides, Set: " & MySoils(SL(i).Soil_Index).Name & " " & TMP
                            Case 0
                                TMP = "Both sides, Set: " & MySoils(SL(i).Soil_Index).Name & " " & TMP
                            Case 1
                                TMP = "Lower sides, Set: " & MySoils(SL(i).Soil_Index).Name & " " & TMP
                        End Select
                    Else
                        ' Codes 0 and 1 carry no side and get only the soil name.
                        If TMP <> "" Then TMP = "Set: " & MySoils(SL(i).Soil_Index).Name & " " & TMP
                    End If
                    ' The function value starts as Nothing and stays Nothing if no change passes
                    ' the filters. Otherwise each line is appended in array order.
                    RETURN_SoilChangeString += TMP
                End If
            Next i

        Catch ex As Exception
            ' Any exception, for example a Soil_Index outside MySoils or SL being Nothing,
            ' discards the text already built and returns an empty string.
            RETURN_SoilChangeString = ""
        End Try
    End Function
    ''' <summary>
    ''' Same as the boring version, but layers come from a SurfaceLine array. The layer's soil is
    ''' taken from its Index.
    ''' </summary>
    Function RETURN_SoilChangeString(ByRef SL() As SOIL_CHANGE, ByRef nSoil As Integer, ByRef MyN As Integer, ByRef MyU As Integer, ByRef MySoils() As Soil, ByRef iLayer As Integer, ByRef MyB() As SurfaceLine) As String
        'CERCA LE VARIAZIONI PER IL TERRENO nSoil nel MyN INPUT STEP
        Dim i As Integer
        Dim k As Integer
        Dim TMP As String
        Dim pS1 As String = " pcf"
        Dim pS2 As String = " ksf"
        Dim pS3 As String = " kcf"
        Dim pS4 As String = " psf"
        ' Permeability is labelled per day here, where the boring version uses per second.
        Dim pS5 As String = " ft/day"
        Try
            If MyU >= 2 Then
                pS4 = " " & GeneralInfo.UnitC
                pS1 = " " & GeneralInfo.UnitDS
                pS2 = " " & GeneralInfo.UnitS
                pS3 = " " & GeneralInfo.UnitS & "/m"
                pS5 = " " & GeneralInfo.UnitL & "/day"
            End If
            For i = 0 To SL.GetUpperBound(0)
                TMP = ""
                If SL(i).IsAppliedToLayer = False Then
                    If SL(i).Soil_Index <> nSoil Then Continue For
                Else
                    If SL(i).nLayer = iLayer And SL(i).nLayer <= MyB.GetUpperBound(0) Then
                        ' The mapped soil index is written back into the caller's array element,
                        ' as in the boring version.
                        SL(i).Soil_Index = MyB(iLayer).Index
                    Else
                        Continue For
                    End If
                End If


                If SL(i).nACT <= MyN And SL(i).nFIN >= MyN Then
                    Select Case SL(i).VAR
                        Case 0
                            TMP = "gd= " & SL(i).VAL & pS1 & vbCrLf
                        Case 1
                            TMP = "g'= " & SL(i).VAL & pS1 & vbCrLf
                        Case 2
                            TMP = "gw= " & SL(i).VAL & pS1 & vbCrLf
                        Case 3
                            TMP = "c'= " & SL(i).VAL & pS4 & vbCrLf
                        Case 4
                            TMP = "fr= " & SL(i).VAL & " deg" & vbCrLf
                        Case 5
                            If MySoils(SL(i).Soil_Index).IsClay = False Then
                                TMP = "Non clay Spring KaP= " & SL(i).VAL & vbCrLf
                            Else

                            End If
                        Case 6
                            If MySoils(SL(i).Soil_Index).IsClay = False Then
                                TMP = "Non clay Spring KpP= " & SL(i).VAL & vbCrLf
                            Else
                                TMP = "Kp Change not applicable for clay type soil. " & vbCrLf
                            End If

                        Case 7
                            TMP = "Emult= " & SL(i).VAL & vbCrLf
                        Case 8
                            If MySoils(SL(i).Soil_Index).IsClay = True Then
                                TMP = "Su= " & SL(i).VAL & pS4 & vbCrLf
                            Else

                            End If
                        Case 9
                            If MySoils(SL(i).Soil_Index).IsClay = True Then
                                TMP = "Eu= " & SL(i).VAL & pS2 & vbCrLf
                            Else

                            End If
                        Case 10
                            If MySoils(SL(i).Soil_Index).IsClay = True Then
                                TMP = "Kwu= " & SL(i).VAL & pS3 & vbCrLf
                            Else

                            End If
                        Case 11
                            If MySoils(SL(i).Soil_Index).IsClay = True Then
                                TMP = "Drained" & vbCrLf
                            Else

                            End If
                        Case 12
                            If MySoils(SL(i).Soil_Index).IsClay = True Then
                                TMP = "Undrained" & vbCrLf
                            Else

                            End If
                        Case 13
                            TMP = "Perm kZ= " & SL(i).VAL & pS5 & vbCrLf

                    End Select

                    If SL(i).VAR >= 2 And TMP <> "" Then
                        Select Case SL(i).TYPE
                            Case -1
                                TMP = "Upper sides, Set: " & MySoils(SL(i).Soil_Index).Name & " " & TMP
                            Case 0
                                TMP = "Both sides, Set: " & MySoils(SL(i).Soil_Index).Name & " " & TMP
                            Case 1
                                TMP = "Lower sides, Set: " & MySoils(SL(i).Soil_Index).Name & " " & TMP
                        End Select
                    Else
                        If TMP <> "" Then TMP = "Set: " & MySoils(SL(i).Soil_Index).Name & " " & TMP
                    End If
                    RETURN_SoilChangeString += TMP
                End If
            Next i

        Catch ex As Exception
            RETURN_SoilChangeString = ""
        End Try
    End Function

    ''' <summary>
    ''' Describes a single change when it targets nSoil and is active at MyN. Layer targeting is not
    ''' used, and no soil name is added to the prefix. The result is an empty string when the change
    ''' does not apply.
    ''' </summary>
    Function RETURN_SoilChangeString(ByRef SL As SOIL_CHANGE, ByRef nSoil As Integer, ByRef MyN As Integer, ByRef MyU As Integer, ByRef MySoils() As Soil) As String
        'CERCA LE VARIAZIONI PER IL TERRENO nSoil nel MyN INPUT STEP
        Dim k As Integer
        Dim TMP As String
        Dim pS1 As String = " pcf"
        Dim pS2 As String = " ksf"
        Dim pS3 As String = " kcf"
        Dim pS4 As String = " psf"
        Dim pS5 As String = " ft/day"
        Try
            If MyU >= 2 Then
                pS4 = " " & GeneralInfo.UnitC
                pS1 = " " & GeneralInfo.UnitDS
                pS2 = " " & GeneralInfo.UnitS
                pS3 = " " & GeneralInfo.UnitS & "/m"
                pS5 = " " & GeneralInfo.UnitL & "/day"
            End If

            TMP = ""
            ' Only Soil_Index is compared. IsAppliedToLayer is not checked here.
            If SL.Soil_Index = nSoil Then
                If SL.nACT <= MyN And SL.nFIN >= MyN Then
                    Select Case SL.VAR
                        Case 0
                            TMP = "gd= " & SL.VAL & pS1 & vbCrLf
                        Case 1
                            TMP = "g'= " & SL.VAL & pS1 & vbCrLf
                        Case 2
                            TMP = "gw= " & SL.VAL & pS1 & vbCrLf
                        Case 3
                            TMP = "c'= " & SL.VAL & pS4 & vbCrLf
                        Case 4
                            TMP = "fr= " & SL.VAL & " deg" & vbCrLf
                        Case 5
                            If MySoils(SL.Soil_Index).IsClay = False Then
                                TMP = "Non clay Spring KaP= " & SL.VAL & vbCrLf
                            Else
                                ' Unlike the array versions, code 5 on a clay soil yields a notice
                                ' line.
                                TMP = "Ka Change not applicable for clay type soil. " & vbCrLf
                            End If
                        Case 6
                            If MySoils(SL.Soil_Index).IsClay = False Then
                                TMP = "Non clay Spring KpP= " & SL.VAL & vbCrLf
                            Else
                                TMP = "Kp Change not applicable for clay type soil. " & vbCrLf
                            End If
                        Case 7
                            TMP = "Emult= " & SL.VAL & vbCrLf
                        Case 8
                            If MySoils(SL.Soil_Index).IsClay = True Then
                                TMP = "Su= " & SL.VAL & pS4 & vbCrLf
                            Else

                            End If
                        Case 9
                            If MySoils(SL.Soil_Index).IsClay = True Then
                                TMP = "Eu= " & SL.VAL & pS2 & vbCrLf
                            Else

                            End If
                        Case 10
                            If MySoils(SL.Soil_Index).IsClay = True Then
                                TMP = "Kwu= " & SL.VAL & pS3 & vbCrLf
                            Else

                            End If
                        Case 11
                            If MySoils(SL.Soil_Index).IsClay = True Then
                                TMP = "Drained" & vbCrLf
                            Else

                            End If
                        Case 12
                            If MySoils(SL.Soil_Index).IsClay = True Then
                                TMP = "Undrained" & vbCrLf
                            Else

                            End If
                        Case 13
                            TMP = "Perm kZ= " & SL.VAL & pS5 & vbCrLf
                    End Select
                    ' Side wording follows the same TYPE mapping as the array versions. A TYPE
                    ' outside -1..1 leaves the line unprefixed.
                    If SL.VAR >= 2 And TMP <> "" Then
                        Select Case SL.TYPE
                            Case -1
                                TMP = "Upper sides, Set: " & TMP
                            Case 0
                                TMP = "Both sides, Set: " & TMP
                            Case 1
                                TMP = "Lower sides, Set: " & TMP
                        End Select
                    Else
                        If TMP <> "" Then TMP = "Set: " & TMP
                    End If
                End If
            End If
            ' TMP is always initialised, so the function returns a string, never Nothing, unless
            ' an exception occurs.
            RETURN_SoilChangeString += TMP

        Catch ex As Exception
            RETURN_SoilChangeString = ""
        End Try
    End Function

    ''' <summary>
    ''' Looks for a friction angle override (VAR 4) for soil nSL at stage MyN. A change applies when
    ''' its TYPE equals DR_SIDE or is 0, meaning both sides.
    ''' </summary>
    Function RETURN_SOilChangeFriction(ByRef SL() As SOIL_CHANGE, ByRef nSL As Integer, ByRef MyN As Integer, ByRef MyVAL As Double, ByRef DR_SIDE As Integer) As Boolean
        'CERCA LE VARIAZIONI PER IL TERRENO nSoil nel MyN INPUT STEP
        Dim i As Integer
        Dim k As Integer
        RETURN_SOilChangeFriction = False
        Try
            For i = 0 To SL.GetUpperBound(0)
                If SL(i).Soil_Index = nSL Then
                    If SL(i).nACT <= MyN And SL(i).nFIN >= MyN Then

                        If SL(i).VAR = 4 Then

                            ' The first qualifying entry in array order wins, so when overrides
                            ' overlap, list position decides.
                            If DR_SIDE = SL(i).TYPE Or SL(i).TYPE = 0 Then
                                ' MyVAL is written only on a match. On False the caller's value is
                                ' left unchanged.
                                MyVAL = SL(i).VAL
                                RETURN_SOilChangeFriction = True
                                Exit Function
                            End If
                        End If
                    End If
                End If
            Next i

        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Same lookup as the friction version, but for the cohesion override, VAR 3. The first active
    ''' entry whose TYPE equals DR_SIDE or 0 supplies MyVAL and returns True.
    ''' </summary>
    Function RETURN_SOilChangeCeff(ByRef SL() As SOIL_CHANGE, ByRef nSL As Integer, ByRef MyN As Integer, ByRef MyVAL As Double, ByRef DR_SIDE As Integer) As Boolean
        'CERCA LE VARIAZIONI PER IL TERRENO nSoil nel MyN INPUT STEP
        Dim i As Integer
        Dim k As Integer
        RETURN_SOilChangeCeff = False
        Try
            For i = 0 To SL.GetUpperBound(0)
                If SL(i).Soil_Index = nSL Then
                    If SL(i).nACT <= MyN And SL(i).nFIN >= MyN Then

                        If SL(i).VAR = 3 Then

                            If DR_SIDE = SL(i).TYPE Or SL(i).TYPE = 0 Then
                                MyVAL = SL(i).VAL
                                RETURN_SOilChangeCeff = True
                                Exit Function
                            End If
                        End If
                    End If
                End If
            Next i
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Same lookup for the undrained strength override, VAR 8. The side and stage rules match the
    ''' friction version, and MyVAL is untouched when nothing matches.
    ''' </summary>
    Function RETURN_SOilChangeSu(ByRef SL() As SOIL_CHANGE, ByRef nSL As Integer, ByRef MyN As Integer, ByRef MyVAL As Double, ByRef DR_SIDE As Integer) As Boolean
        'CERCA LE VARIAZIONI PER IL TERRENO nSoil nel MyN INPUT STEP
        Dim i As Integer
        Dim k As Integer
        RETURN_SOilChangeSu = False
        Try

            For i = 0 To SL.GetUpperBound(0)

                If SL(i).Soil_Index = nSL Then
                    If SL(i).nACT <= MyN And SL(i).nFIN >= MyN Then
                        If SL(i).VAR = 8 Then
                            If DR_SIDE = SL(i).TYPE Or SL(i).TYPE = 0 Then
                                MyVAL = SL(i).VAL
                                RETURN_SOilChangeSu = True
                                Exit Function
                            End If
                        End If
                    End If
                End If
            Next i

        Catch ex As Exception

        End Try
    End Function

End Module
