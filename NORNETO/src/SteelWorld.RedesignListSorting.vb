' Picks beam sections for redesign and orders them by ascending steel area, with an optional cap
' on how many are kept. The first sub keeps only sections whose stress check is at most 1 and
' fills parallel arrays of section indices, areas and report lines. The second sub re-sorts arrays
' that already exist and rebuilds the report lines. Both subs swap entries in step across their
' arrays, so the arrays stay aligned.
Partial Module MOD_SteelWorld

    Partial Public Class SteelWorld


        'This sub sorts the MyArea() and MyList() and reselects MyArea(0) and MyArea(nMax) and MyList()

        Public Sub SortSteelBeamRedesignList(ByRef MyList() As Integer, ByRef MyBM() As SheetPile,
                      ByRef MyCH() As Beam_Check, ByRef MyArea() As Double, ByRef nMax As Integer,
                    ByRef tempString() As String, ByRef MyI As ProjectInformation, ByRef BEAM_DES() As String)
            Dim i As Integer, j As Integer, k As Integer
            Dim n As Integer, nMAXbda As Integer, mm As Integer
            Dim MykeepBeam() As Boolean
            Dim nKeep As Integer = -1
            Dim ThisArea As Double = 0
            Dim tok As Boolean

            n = MyBM.GetUpperBound(0)

            For i = 0 To n
                'check piles already at the limit and skip if at the limit
                tok = True
                ' A stress check of exactly 1 still passes; only values above 1 are dropped.
                If MyCH(i).StressCheck > 1 Then tok = False
                'check this pile
                If tok Then
                    nKeep += 1
                    ' MyList holds indices into MyBM, MyCH and BEAM_DES. If no section passes,
                    ' nKeep stays -1 and the caller's arrays are left unchanged.
                    ReDim Preserve MyList(nKeep)
                    ReDim Preserve MyArea(nKeep)
                    ReDim Preserve tempString(nKeep)
                    ThisArea = MyBM(i).A
                    MyList(nKeep) = i
                    MyArea(nKeep) = ThisArea
                    Dim tempLine As String = ""
                    tempLine = "Asteel= " & Math.Round(MyArea(nKeep), MyI.RoundA) & " " & MyI.UnitA
                    ' PadRight only widens the area text to at least 12 characters; longer text is
                    ' not cut.
                    tempLine = tempLine.PadRight(12)
                    tempLine = tempLine & ", Section: " & BEAM_DES(i) & ", Sxx= " & Math.Round(MyBM(i).Sxx, 3) & ", Stress check= " & Math.Round(MyCH(i).StressCheck, 3)
                    tempString(nKeep) = tempLine
                End If
            Next

            ' With a single kept entry (nKeep = 0), both the sort and the trim are skipped.
            If nKeep > 0 Then
                'sort the MyArea() and MyList() vectors
                For i = 0 To nKeep - 1
                    For j = i + 1 To nKeep
                        ' Each later smaller area is swapped into position i, so slot i ends up
                        ' with the minimum. For example, [5,3,4] becomes [3,5,4] and then [3,4,5].
                        If MyArea(i) > MyArea(j) Then
                            SwapValues(MyArea(i), MyArea(j))
                            SwapValues(MyList(i), MyList(j))

                            SwapValues(tempString(i), tempString(j))
                        End If
                    Next j
                Next i

                'refine lengths
                If nMax >= 0 Then
                    ' nMax is an upper index, not a count. For example, nMax = 2 with nKeep = 5
                    ' keeps three entries.
                    nKeep = Math.Min(nMax, nKeep)
                    ReDim Preserve MyList(nKeep)
                    ReDim Preserve MyArea(nKeep)
                    ReDim Preserve tempString(nKeep)
                End If
            End If

        End Sub

        Public Sub SortListRedesignList(ByRef MyArea() As Double, ByRef MyList() As Integer, ByRef BEAM_DES() As String,
                    ByRef nMax As Integer, ByRef MyI As ProjectInformation, ByRef tempString() As String)
            Dim i As Integer, j As Integer, k As Integer
            Dim n As Integer, nMAXbda As Integer, mm As Integer
            Dim MykeepBeam() As Boolean
            Dim nKeep As Integer = -1
            Dim ThisArea As Double = 0
            Dim tok As Boolean

            ' The length is taken from MyArea, so MyList and BEAM_DES must have at least as many
            ' entries.
            nKeep = MyArea.GetUpperBound(0)
            If nKeep > 0 Then
                'sort the MyArea() and MyList() vectors
                For i = 0 To nKeep - 1
                    For j = i + 1 To nKeep
                        If MyArea(i) > MyArea(j) Then
                            SwapValues(MyArea(i), MyArea(j))
                            SwapValues(MyList(i), MyList(j))
                            SwapValues(BEAM_DES(i), BEAM_DES(j))
                        End If
                    Next j
                Next i
            End If

            ' Unlike the first sub, this trim also runs when nKeep is 0.
            If nMax >= 0 Then
                'refine lengths
                nKeep = Math.Min(nMax, nKeep)
                ReDim Preserve MyList(nKeep)
                ReDim Preserve MyArea(nKeep)
                ReDim Preserve BEAM_DES(nKeep)
            End If

                'form tempString string
                ReDim tempString(nKeep)
                For i = 0 To nKeep
                    tempString(i) = "Asteel= " & Math.Round(MyArea(i), MyI.RoundA) & " " & MyI.UnitA & "                                               "
                    ' The trailing spaces pad the area text before the cut, so each prefix is
                    ' exactly 22 characters wide.
                    tempString(i) = tempString(i).Substring(0, 22)
                    tempString(i) = tempString(i) & ": " & BEAM_DES(i)
                Next i

        End Sub

    End Class 'end of SteelWorld class

End Module 'end of MOD_SteelWorld module
