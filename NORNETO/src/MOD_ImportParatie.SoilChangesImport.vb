' Turns imported per-layer soil property strings (WC) into SOIL_CHANGE records appended to SC, one
' record per property and side. Each WC entry is matched by Id against InName. The matching
' position NR selects layer NR + 1 of the boring MyB, whose Layers value becomes the soil index.
' Entries with no match, or with a soil index below 1, add nothing. Parsed values are scaled by
' factors built from ConvF, ConvL and MyU, then tagged with a VAR code and a TYPE of 0, -1 or 1
' for the side. At the end, SC and nST are passed to MOD_PARATIE.Set_SoilChange_nFIN.
Partial Module MOD_ImportParatie

    ''' <summary>
    ''' SC is grown in place and returned through ByRef; records already in it are kept and new ones
    ''' are appended after them. The shown code only reads WC, InName and MyB. ConvF and ConvL are
    ''' combined below into one factor per property, and MyU switches on the extra ×1000 for unit
    ''' weights and cohesions. nST is written as nFIN on every new record and is passed to
    ''' Set_SoilChange_nFIN at the end.
    ''' </summary>
    Public Sub WINPARA_SET_SOILCHANGES_FromWINPARA(ByRef SC() As MOD_PARATIE.SOIL_CHANGE, ByRef WC() As WINPARA_mSOIL, ByRef InName() As String, ByRef MyB As ModBorings.Boring, ByRef SL() As MODsoils.Soil, ByVal nST As Integer, ByRef MyU As Integer, ByRef ConvF As Double, ByRef ConvL As Double)
        Dim k As Integer
        Dim i As Integer
        ' j is the index of the last filled slot of SC. Every append is j += 1 followed by ReDim
        ' Preserve SC(j), and a dropped record is undone with j -= 1 and another ReDim Preserve.
        Dim j As Integer
        Dim NR As Integer
        ' L is the 1-based layer number written to nLayer. It is set only when a name matches and
        ' is not cleared between entries, but records are written only when the same pass also set
        ' X.
        Dim L As Integer
        ' X holds the soil index read from MyB.Layers. It is reset to -1 for each entry, so an
        ' entry whose Id is empty or matches no name fails the X >= 1 test and adds no records.
        Dim X As Integer
        Dim NewName As String
        Dim MyNum As Double
        Dim IDX_SL As Integer
        ' ConvFS scales unit weights (VAR 0, 1 and 2). It starts as force over length cubed and is
        ' multiplied by 1000 when MyU = 1.
        Dim ConvFS As Double = ConvF / (ConvL ^ 3.0)
        ' ConvFS2 scales elastic moduli (VAR 9), and divided by ConvL it scales subgrade reaction
        ' coefficients (VAR 10). Unlike ConvFS and ConvFL2, it is never multiplied by 1000.
        Dim ConvFS2 As Double = ConvF / (ConvL ^ 2.0)
        ' ConvFL2 starts equal to ConvFS2 and scales both cohesions (VAR 3 and 8). For example,
        ' ConvF = 2 and ConvL = 0.5 give ConvFS = 2 / 0.125 = 16 and ConvFS2 = ConvFL2 = 2 / 0.25
        ' = 8. With MyU = 1, ConvFS becomes 16000 and ConvFL2 becomes 8000, while ConvFS2 stays 8.
        Dim ConvFL2 As Double = ConvF / (ConvL ^ 2.0)

        ' Only MyU = 1 triggers the extra factor; any other value leaves all three factors as
        ' computed above.
        If MyU = 1 Then
            ConvFS = ConvFS * 1000.0
            ConvFL2 = ConvFL2 * 1000.0
        End If

        ' If SC is Nothing, GetUpperBound throws. The catch then sets j to -1, so the first
        ' appended record lands at index 0 just as it would for an empty array.
        Try
            j = SC.GetUpperBound(0)
        Catch ex As Exception
            j = -1
        End Try

        ' This Try covers the whole loop. An exception raised outside the inner behaviour Try
        ' therefore stops processing of every remaining WC entry, while records appended before it
        ' stay in SC.
        Try
            ' Entries are handled one at a time and in order. Records appear in SC grouped by
            ' entry and, within an entry, in the fixed property order of the blocks below.
            For i = 0 To WC.GetUpperBound(0)
                X = -1
                ' An empty Id skips the lookup, leaving X at -1.
                If (WC(i).Id <> "") Then
                    ' Names are compared with plain string equality, so case and surrounding
                    ' spaces must match exactly. The first matching position wins, and a later
                    ' duplicate of the same name in InName is never reached.
                    For NR = 0 To InName.GetUpperBound(0)
                        If (InName(NR) = WC(i).Id) Then
                            ' Position NR in InName maps to entry NR + 1 in the boring's LayerName
                            ' and Layers lists, so InName must list the layers in the boring's
                            ' order. For example, a match at NR = 2 reads MyB.Layers(3) and sets L
                            ' = 3.
                            NewName = MyB.LayerName(NR + 1)
                            X = MyB.Layers(NR + 1)
                            L = NR + 1
                            Exit For
                        End If
                    Next
                End If

                ' A soil index below 1 counts as no soil, and the entry is skipped entirely.
                If (X >= 1) Then
                    ' *** LAYER DEFINITION *** '

                    Dim CodeF As String
                    ' Exceptions inside the behaviour block are swallowed by the empty Catch. A
                    ' failure there does not stop the property blocks that follow for the same
                    ' entry.
                    Try
                        'UH_Behaviour:
                        'Soil Strength Model (Coulomb or Rankine)
                        'DH_Behaviour:
                        'Soil Strength Model (Coulomb or Rankine)
                        If (WC(i).nUH_Behaviour <> "") And (WC(i).nDH_Behaviour <> "") Then
                            ' Both sides are compared as raw text before any trimming. A code
                            ' quoted on one side and unquoted on the other counts as different, so
                            ' it takes the two-record branch even though both map to the same VAR.
                            If (WC(i).nUH_Behaviour = WC(i).nDH_Behaviour) Then
                                ' Equal codes give one TYPE 0 record. Its slot is claimed before
                                ' the code is checked, so a rejected code has to undo the append
                                ' below.
                                j += 1
                                ReDim Preserve SC(j)
                                SC(j).IsAppliedToLayer = True
                                SC(j).nLayer = L
                                ' nACT comes from the entry's own iSTEP while nFIN is the shared
                                ' nST. Every record from one entry therefore starts at that
                                ' entry's step and ends at the same final step.
                                SC(j).nACT = WC(i).iSTEP
                                SC(j).nFIN = nST
                                SC(j).Soil_Index = X
                                ' TYPE 0 marks a value for both sides, -1 the UH side only and 1
                                ' the DH side only. Every property block below uses the same
                                ' convention.
                                SC(j).TYPE = 0
                                CodeF = WC(i).nUH_Behaviour
                                ' Trim(Chr(34)) strips only leading and trailing double quotes, so
                                ' a quoted 1 becomes 1. A code with spaces or any other extra
                                ' characters still falls to Case Else.
                                CodeF = CodeF.Trim(Chr(34))
                                ' Code 1 maps to VAR 12 and code 0 maps to VAR 11. VAL is not
                                ' assigned for these behaviour records.
                                Select Case CodeF
                                    Case "1"
                                        SC(j).VAR = 12
                                    Case "0"
                                        SC(j).VAR = 11
                                    Case Else
                                        ' Any other code removes the record just added by stepping
                                        ' j back and shrinking SC. If this was the first record, j
                                        ' becomes -1 and ReDim Preserve SC(-1) leaves a
                                        ' zero-length array.
                                        j -= 1
                                        ReDim Preserve SC(j)
                                End Select
                            Else 'They have different behaviour
                                ' Differing codes produce an UH record with TYPE -1 followed by a
                                ' DH record with TYPE 1, and each code is checked on its own.
                                j += 1
                                ReDim Preserve SC(j)
                                SC(j).IsAppliedToLayer = True
                                SC(j).nLayer = L
                                SC(j).nACT = WC(i).iSTEP
                                SC(j).nFIN = nST
                                SC(j).Soil_Index = X
                                SC(j).TYPE = -1
                                SC(j).IsAppliedToLayer = True
                                SC(j).nLayer = NR + 1
                                CodeF = WC(i).nUH_Behaviour
                                CodeF = CodeF.Trim(Chr(34))
                                Select Case CodeF
                                    Case "1"
                                        SC(j).VAR = 12
                                    Case "0"
                                        SC(j).VAR = 11
                                    Case Else
                                        ' If the UH code is rejected, j steps back so the DH
                                        ' record below reuses the same slot. Either side can
                                        ' therefore be dropped without affecting the other.
                                        j -= 1
                                        ReDim Preserve SC(j)
                                End Select
                                ' A second slot is claimed for the DH side whether or not the UH
                                ' record survived.
                                j += 1
                                ReDim Preserve SC(j)
                                SC(j).IsAppliedToLayer = True
                                SC(j).nLayer = L
                                SC(j).nACT = WC(i).iSTEP
                                SC(j).nFIN = nST
                                SC(j).Soil_Index = X
                                SC(j).TYPE = 1
                                CodeF = WC(i).nDH_Behaviour
                                CodeF = CodeF.Trim(Chr(34))
                                Select Case CodeF
                                    Case "1"
                                        SC(j).VAR = 12
                                    Case "0"
                                        SC(j).VAR = 11
                                    Case Else
                                        j -= 1
                                        ReDim Preserve SC(j)
                                End Select
                            End If
                        ElseIf (WC(i).nUH_Behaviour <> "") And (WC(i).nDH_Behaviour = "") Then
                            ' When only the UH behaviour is given, a single TYPE -1 record is
                            ' written. The next branch mirrors this for the DH side with TYPE 1.
                            ' An entry with both behaviours empty writes nothing here.
                            j += 1
                            ReDim Preserve SC(j)
                            SC(j).IsAppliedToLayer = True
                            SC(j).nLayer = L
                            SC(j).nACT = WC(i).iSTEP
                            SC(j).nFIN = nST
                            SC(j).Soil_Index = X
                            SC(j).TYPE = -1
                            CodeF = WC(i).nUH_Behaviour
                            CodeF = CodeF.Trim(Chr(34))
                            Select Case CodeF
                                Case "1"
                                    SC(j).VAR = 12
                                Case "0"
                                    SC(j).VAR = 11
                                Case Else
                                    j -= 1
                                    ReDim Preserve SC(j)
                            End Select
                        ElseIf (WC(i).nUH_Behaviour = "") And (WC(i).nDH_Behaviour <> "") Then
                            j += 1
                            ReDim Preserve SC(j)
                            SC(j).IsAppliedToLayer = True
                            SC(j).nLayer = L
                            SC(j).nACT = WC(i).iSTEP
                            SC(j).nFIN = nST
                            SC(j).Soil_Index = X
                            SC(j).TYPE = 1
                            CodeF = WC(i).nDH_Behaviour
                            CodeF = CodeF.Trim(Chr(34))
                            Select Case CodeF
                                Case "1"
                                    SC(j).VAR = 12
                                Case "0"
                                    SC(j).VAR = 11
                                Case Else
                                    j -= 1
                                    ReDim Preserve SC(j)
                            End Select
                        End If
                    Catch

                    End Try



                    'Kind of mapping
                    'GammaD: UnitWeight
                    'GammaP: Gamma_Sat
                    'GammaW: unit weight of water

                    If (WC(i).IdxLC <> "") Then

                    End If


                    'j.Layer(i).GammaD | unit weight of soil or rock, as saturated, computed, or buoyant conditions
                    If (WC(i).GammaD <> "") Then
                        ' Unit weights have no UH/DH split, so each one that is given becomes a
                        ' single TYPE 0 record.
                        j += 1
                        ReDim Preserve SC(j)
                        SC(j).IsAppliedToLayer = True
                        SC(j).nLayer = L
                        SC(j).Soil_Index = X
                        SC(j).nACT = WC(i).iSTEP
                        SC(j).nFIN = nST
                        ' VAR 0, 1 and 2 tag the three unit weights GammaD, GammaP and GammaW, and
                        ' all three are scaled by ConvFS.
                        SC(j).VAR = 0
                        Try
                            ' The third argument True is passed for every property except elastic
                            ' moduli and subgrade reaction coefficients, which pass False.
                            MyNum = WINPARA_GetVAL(WC(i).GammaD, MyU, True) 'UnitWeight
                        Catch ex As Exception
                            ' If WINPARA_GetVAL throws, the raw text is converted with CDbl
                            ' instead. If CDbl also throws, the exception reaches the outer Catch
                            ' and ends the loop, and this new record keeps VAL and TYPE
                            ' unassigned.
                            MyNum = CDbl(WC(i).GammaD)
                        End Try
                        ' If WINPARA_GetVAL returns 18, with ConvF = 1, ConvL = 1 and MyU = 1, the
                        ' stored value is 18 × 1000 = 18000.
                        MyNum = MyNum * ConvFS
                        SC(j).VAL = MyNum
                        SC(j).TYPE = 0
                    End If

                    'j.Layer(i).GammaP |  saturated unit weight of soil or rock
                    If (WC(i).GammaP <> "") Then
                        ' GammaP goes through the same parse, fallback and ConvFS scaling as
                        ' GammaD but is tagged VAR 1.
                        j += 1
                        ReDim Preserve SC(j)
                        SC(j).IsAppliedToLayer = True
                        SC(j).nLayer = L
                        SC(j).nACT = WC(i).iSTEP
                        SC(j).nFIN = nST
                        SC(j).Soil_Index = X
                        SC(j).VAR = 1
                        Try
                            MyNum = WINPARA_GetVAL(WC(i).GammaP, MyU, True)    'GAMMA_SAT
                        Catch ex As Exception
                            MyNum = CDbl(WC(i).GammaP)
                        End Try
                        MyNum = MyNum * ConvFS
                        SC(j).VAL = MyNum
                        SC(j).TYPE = 0

                    End If

                    'j.GammaW | unit weight of water
                    If (WC(i).GammaW <> "") Then
                        ' GammaW is read per WC entry, so an entry that sets it adds a VAR 2
                        ' record tied to that entry's layer and step like any soil property.
                        j += 1
                        ReDim Preserve SC(j)
                        SC(j).IsAppliedToLayer = True
                        SC(j).nLayer = L
                        SC(j).Soil_Index = X
                        SC(j).VAR = 2
                        SC(j).nACT = WC(i).iSTEP
                        SC(j).nFIN = nST
                        Try
                            MyNum = WINPARA_GetVAL(WC(i).GammaW, MyU, True)    'GAMMA_WATER
                        Catch ex As Exception
                            MyNum = CDbl(WC(i).GammaW)
                        End Try
                        MyNum = MyNum * ConvFS
                        SC(j).VAL = MyNum
                        SC(j).TYPE = 0
                    End If
                    'j.Layer(i).UH_Cohesion | cohesion intercept used to compute passive failure lines
                    'j.Layer(i).DH_Cohesion | cohesion intercept used to compute passive failure lines
                    If (WC(i).UH_Cohesion <> "") And (WC(i).DH_Cohesion <> "") Then
                        ' For cohesion and every paired property below, the UH and DH strings are
                        ' compared as text. For example, "5" and "5.0" count as different and
                        ' yield two records holding the same number, one with TYPE -1 and one with
                        ' TYPE 1.
                        If (WC(i).UH_Cohesion = WC(i).DH_Cohesion) Then
                            ' When the two strings match, one TYPE 0 record is parsed from the UH
                            ' field and the DH field is not parsed at all.
                            j += 1
                            ReDim Preserve SC(j)
                            SC(j).nACT = WC(i).iSTEP
                            SC(j).nFIN = nST
                            SC(j).IsAppliedToLayer = True
                            SC(j).nLayer = L
                            SC(j).Soil_Index = X
                            SC(j).VAR = 3
                            ' Unlike the unit weights, cohesion has no CDbl fallback. A failure in
                            ' WINPARA_GetVAL goes straight to the outer Catch and ends the loop.
                            MyNum = WINPARA_GetVAL(WC(i).UH_Cohesion, MyU, True)    'UH_cohesion
                            ' Cohesion is scaled by ConvFL2. For example, a parsed 5 with ConvF =
                            ' 2, ConvL = 0.5 and MyU = 1 gives 5 × 8000 = 40000.
                            MyNum = MyNum * ConvFL2
                            SC(j).VAL = MyNum
                            SC(j).TYPE = 0
                        Else
                            j += 1
                            ReDim Preserve SC(j)
                            SC(j).IsAppliedToLayer = True
                            SC(j).nLayer = L
                            SC(j).nACT = WC(i).iSTEP
                            SC(j).nFIN = nST
                            SC(j).Soil_Index = X
                            SC(j).VAR = 3
                            MyNum = WINPARA_GetVAL(WC(i).UH_Cohesion, MyU, True)    'UH_cohesion
                            MyNum = MyNum * ConvFL2
                            SC(j).VAL = MyNum
                            ' The UH value is stored first with TYPE -1, then a second slot is
                            ' appended for the DH value with TYPE 1. Both records share L, X, nACT
                            ' and nFIN.
                            SC(j).TYPE = -1
                            j += 1
                            ReDim Preserve SC(j)
                            SC(j).IsAppliedToLayer = True
                            SC(j).nLayer = L
                            SC(j).nACT = WC(i).iSTEP
                            SC(j).nFIN = nST
                            SC(j).Soil_Index = X
                            SC(j).VAR = 3

                            MyNum = WINPARA_GetVAL(WC(i).DH_Cohesion, MyU, True)    'DH_cohesion
                            MyNum = MyNum * ConvFL2
                            SC(j).VAL = MyNum
                            SC(j).TYPE = 1
                        End If
                    ElseIf (WC(i).UH_Cohesion <> "") And (WC(i).DH_Cohesion = "") Then
                        ' When only one side is given, the record carries that side's TYPE: -1
                        ' here and 1 in the next branch. No record is made for the missing side.
                        j += 1
                        ReDim Preserve SC(j)
                        SC(j).IsAppliedToLayer = True
                        SC(j).nLayer = L
                        SC(j).Soil_Index = X
                        SC(j).nACT = WC(i).iSTEP
                        SC(j).nFIN = nST
                        SC(j).VAR = 3
                        MyNum = WINPARA_GetVAL(WC(i).UH_Cohesion, MyU, True)    'UH_cohesion
                        MyNum = MyNum * ConvFL2
                        SC(j).VAL = MyNum
                        SC(j).TYPE = -1
                    ElseIf (WC(i).UH_Cohesion = "") And (WC(i).DH_Cohesion <> "") Then
                        ' A DH-only cohesion is parsed from DH_Cohesion and written with TYPE 1.
                        j += 1
                        ReDim Preserve SC(j)
                        SC(j).IsAppliedToLayer = True
                        SC(j).nLayer = L
                        SC(j).Soil_Index = X
                        SC(j).nACT = WC(i).iSTEP
                        SC(j).nFIN = nST
                        SC(j).VAR = 3
                        MyNum = WINPARA_GetVAL(WC(i).DH_Cohesion, MyU, True)    'DH_cohesion
                        MyNum = MyNum * ConvFL2
                        SC(j).VAL = MyNum
                        SC(j).TYPE = 1
                    End If

                    'j.Layer(i).UH_Delta | interface angle of friction used to compute active failure lines
                    'j.Layer(i).DH_Delta | interface angle of friction used to compute active failure lines
                    If (WC(i).UH_Delta <> "") Then
                    End If

                    'j.Layer(i).UH_Ka | soil or rock active pressure coefficient
                    'j.Layer(i).DH_Ka | soil or rock active pressure coefficient
                    If (WC(i).UH_Ka <> "") And (WC(i).DH_Ka <> "") Then
                        ' Ka values use the same three-way split as cohesion. Equal text gives
                        ' TYPE 0, different text gives a TYPE -1 and a TYPE 1 record, and a single
                        ' side gives one record for that side.
                        If (WC(i).UH_Ka = WC(i).DH_Ka) Then
                            j += 1
                            ReDim Preserve SC(j)
                            SC(j).IsAppliedToLayer = True
                            SC(j).nLayer = L
                            SC(j).Soil_Index = X
                            SC(j).nACT = WC(i).iSTEP
                            SC(j).nFIN = nST
                            ' Active coefficients (VAR 5) are stored as parsed, with no conversion
                            ' factor. The same holds for passive coefficients (VAR 6), stiffness
                            ' factors (VAR 7) and friction angles (VAR 4).
                            SC(j).VAR = 5
                            MyNum = WINPARA_GetVAL(WC(i).UH_Ka, MyU, True)    'upheel active coeff
                            SC(j).VAL = MyNum
                            SC(j).TYPE = 0
                        Else
                            j += 1
                            ReDim Preserve SC(j)
                            SC(j).IsAppliedToLayer = True
                            SC(j).nLayer = L
                            SC(j).Soil_Index = X
                            SC(j).VAR = 5
                            SC(j).nACT = WC(i).iSTEP
                            SC(j).nFIN = nST
                            MyNum = WINPARA_GetVAL(WC(i).UH_Ka, MyU, True)    'upheel active coeff
                            SC(j).VAL = MyNum
                            SC(j).TYPE = -1
                            j += 1
                            ReDim Preserve SC(j)
                            SC(j).IsAppliedToLayer = True
                            SC(j).nLayer = L
                            SC(j).Soil_Index = X
                            SC(j).nACT = WC(i).iSTEP
                            SC(j).nFIN = nST
                            SC(j).VAR = 5
                            MyNum = WINPARA_GetVAL(WC(i).DH_Ka, MyU, True)    'downheel active coeff
                            SC(j).VAL = MyNum
                            SC(j).TYPE = 1
                        End If
                    ElseIf (WC(i).UH_Ka <> "") And (WC(i).DH_Ka = "") Then
                        j += 1
                        ReDim Preserve SC(j)
                        SC(j).IsAppliedToLayer = True
                        SC(j).nLayer = L
                        SC(j).Soil_Index = X
                        SC(j).VAR = 5
                        SC(j).nACT = WC(i).iSTEP
                        SC(j).nFIN = nST
                        MyNum = WINPARA_GetVAL(WC(i).UH_Ka, MyU, True)    'upheel active coeff
                        SC(j).VAL = MyNum
                        SC(j).TYPE = -1
                    ElseIf (WC(i).UH_Ka = "") And (WC(i).DH_Ka <> "") Then
                        j += 1
                        ReDim Preserve SC(j)
                        SC(j).IsAppliedToLayer = True
                        SC(j).nLayer = L
                        SC(j).Soil_Index = X
                        SC(j).nACT = WC(i).iSTEP
                        SC(j).nFIN = nST
                        SC(j).VAR = 5
                        MyNum = WINPARA_GetVAL(WC(i).DH_Ka, MyU, True)    'downheel active coeff
                        SC(j).VAL = MyNum
                        SC(j).TYPE = 1
                    End If

                    'j.Layer(i).UH_Kp | soil or rock passive coefficient
                    'j.Layer(i).DK_Kp | soil or rock passive coefficient
                    If (WC(i).UH_Kp <> "") And (WC(i).DK_Kp <> "") Then
                        ' The DH passive coefficient is read from the DK_Kp field; the pairing
                        ' logic is otherwise the same as in the Ka block.
                        If (WC(i).UH_Kp = WC(i).DK_Kp) Then
                            j += 1
                            ReDim Preserve SC(j)
                            SC(j).IsAppliedToLayer = True
                            SC(j).nLayer = L
                            SC(j).Soil_Index = X
                            SC(j).nACT = WC(i).iSTEP
                            SC(j).nFIN = nST
                            SC(j).VAR = 6
                            MyNum = WINPARA_GetVAL(WC(i).UH_Kp, MyU, True)    'upheel passive coeff
                            SC(j).VAL = MyNum
                            SC(j).TYPE = 0
                        Else
                            j += 1
                            ReDim Preserve SC(j)
                            SC(j).IsAppliedToLayer = True
                            SC(j).nLayer = L
                            SC(j).Soil_Index = X
                            SC(j).VAR = 6
                            SC(j).nACT = WC(i).iSTEP
                            SC(j).nFIN = nST
                            MyNum = WINPARA_GetVAL(WC(i).UH_Kp, MyU, True)    'upheel passive coeff
                            SC(j).VAL = MyNum
                            SC(j).TYPE = -1
                            j += 1
                            ReDim Preserve SC(j)
                            SC(j).IsAppliedToLayer = True
                            SC(j).nLayer = L
                            SC(j).Soil_Index = X
                            SC(j).nACT = WC(i).iSTEP
                            SC(j).nFIN = nST
                            SC(j).VAR = 6

                            MyNum = WINPARA_GetVAL(WC(i).DK_Kp, MyU, True)    'downheel passive coeff
                            SC(j).VAL = MyNum
                            SC(j).TYPE = 1
                        End If
                    ElseIf (WC(i).UH_Kp <> "") And (WC(i).DK_Kp = "") Then
                        j += 1
                        ReDim Preserve SC(j)
                        SC(j).IsAppliedToLayer = True
                        SC(j).nLayer = L
                        SC(j).Soil_Index = X
                        SC(j).VAR = 6
                        SC(j).nACT = WC(i).iSTEP
                        SC(j).nFIN = nST

                        MyNum = WINPARA_GetVAL(WC(i).UH_Kp, MyU, True)    'upheel passive coeff
                        SC(j).VAL = MyNum
                        SC(j).TYPE = -1
                    ElseIf (WC(i).UH_Kp = "") And (WC(i).DK_Kp <> "") Then
                        j += 1
                        ReDim Preserve SC(j)
                        SC(j).IsAppliedToLayer = True
                        SC(j).nLayer = L
                        SC(j).Soil_Index = X
                        SC(j).nACT = WC(i).iSTEP
                        SC(j).nFIN = nST
                        SC(j).VAR = 6
                        MyNum = WINPARA_GetVAL(WC(i).DK_Kp, MyU, True)    'downheel passive coeff
                        SC(j).VAL = MyNum
                        SC(j).TYPE = 1
                    End If

                    'j.Layer(i).UH_Stifac | soil stiffness factor
                    'j.Layer(i).DH_Stifac | soil stiffness factor
                    If (WC(i).UH_Stifac <> "") And (WC(i).DH_Stifac <> "") Then
                        ' For example, UH_Stifac 1.5 and DH_Stifac 2 differ as text, so they give
                        ' two VAR 7 records: VAL 1.5 with TYPE -1 and VAL 2 with TYPE 1, taking
                        ' whatever numbers WINPARA_GetVAL returns for those strings.
                        If (WC(i).UH_Stifac = WC(i).DH_Stifac) Then
                            j += 1
                            ReDim Preserve SC(j)
                            SC(j).IsAppliedToLayer = True
                            SC(j).nLayer = L
                            SC(j).Soil_Index = X
                            SC(j).nACT = WC(i).iSTEP
                            SC(j).nFIN = nST
                            SC(j).VAR = 7
                            MyNum = WINPARA_GetVAL(WC(i).UH_Stifac, MyU, True)    'Upheel stiff factor
                            SC(j).VAL = MyNum
                            SC(j).TYPE = 0
                        Else
                            j += 1
                            ReDim Preserve SC(j)
                            SC(j).IsAppliedToLayer = True
                            SC(j).nLayer = L
                            SC(j).Soil_Index = X
                            SC(j).VAR = 7
                            SC(j).nACT = WC(i).iSTEP
                            SC(j).nFIN = nST
                            MyNum = WINPARA_GetVAL(WC(i).UH_Stifac, MyU, True)    'Upheel stiff factor
                            SC(j).VAL = MyNum
                            SC(j).TYPE = -1
                            j += 1
                            ReDim Preserve SC(j)
                            SC(j).IsAppliedToLayer = True
                            SC(j).nLayer = L
                            SC(j).Soil_Index = X
                            SC(j).nACT = WC(i).iSTEP
                            SC(j).nFIN = nST
                            SC(j).VAR = 7
                            MyNum = WINPARA_GetVAL(WC(i).DH_Stifac, MyU, True)    'downheel stiff factor
                            SC(j).VAL = MyNum
                            SC(j).TYPE = 1
                        End If
                    ElseIf (WC(i).UH_Stifac <> "") And (WC(i).DH_Stifac = "") Then
                        j += 1
                        ReDim Preserve SC(j)
                        SC(j).IsAppliedToLayer = True
                        SC(j).nLayer = L
                        SC(j).Soil_Index = X
                        SC(j).VAR = 7
                        SC(j).nACT = WC(i).iSTEP
                        SC(j).nFIN = nST
                        MyNum = WINPARA_GetVAL(WC(i).UH_Stifac, MyU, True)    'Upheel stiff factor
                        SC(j).VAL = MyNum
                        SC(j).TYPE = -1

                    ElseIf (WC(i).UH_Stifac = "") And (WC(i).DH_Stifac <> "") Then
                        j += 1
                        ReDim Preserve SC(j)
                        SC(j).IsAppliedToLayer = True
                        SC(j).nLayer = L
                        SC(j).Soil_Index = X
                        SC(j).nACT = WC(i).iSTEP
                        SC(j).nFIN = nST
                        SC(j).VAR = 7
                        MyNum = WINPARA_GetVAL(WC(i).DH_Stifac, MyU, True)    'downheel stiff factor
                        SC(j).VAL = MyNum
                        SC(j).TYPE = 1
                    End If

                    'j.Layer(i).UH_Permeability | soil water permeability
                    ' j.Layer(i).DH_Permeability | soil water permeability
                    If (WC(i).UH_Permeability <> "") And (WC(i).DH_Permeability <> "") Then
                        ' Permeability (VAR 13) is multiplied by ConvL alone, so MyU has no effect
                        ' on it.
                        If (WC(i).UH_Permeability = WC(i).DH_Permeability) Then
                            j += 1
                            ReDim Preserve SC(j)
                            SC(j).IsAppliedToLayer = True
                            SC(j).nLayer = L
                            SC(j).Soil_Index = X
                            SC(j).nACT = WC(i).iSTEP
                            SC(j).nFIN = nST
                            SC(j).VAR = 13
                            MyNum = WINPARA_GetVAL(WC(i).UH_Permeability, MyU, True)    'upheel K
                            ' For example, a parsed 0.002 with ConvL = 0.5 stores 0.002 × 0.5 =
                            ' 0.001.
                            MyNum = MyNum * ConvL
                            SC(j).VAL = MyNum
                            SC(j).TYPE = 0
                        Else
                            j += 1
                            ReDim Preserve SC(j)
                            SC(j).IsAppliedToLayer = True
                            SC(j).nLayer = L
                            SC(j).Soil_Index = X
                            SC(j).VAR = 13
                            SC(j).nACT = WC(i).iSTEP
                            SC(j).nFIN = nST
                            MyNum = WINPARA_GetVAL(WC(i).UH_Permeability, MyU, True)    'upheel K
                            MyNum = MyNum * ConvL
                            SC(j).VAL = MyNum
                            SC(j).TYPE = -1
                            j += 1
                            ReDim Preserve SC(j)
                            SC(j).IsAppliedToLayer = True
                            SC(j).nLayer = L
                            SC(j).Soil_Index = X
                            SC(j).nACT = WC(i).iSTEP
                            SC(j).nFIN = nST
                            SC(j).VAR = 13
                            MyNum = WINPARA_GetVAL(WC(i).DH_Permeability, MyU, True)    'DOWNheel K
                            MyNum = MyNum * ConvL
                            SC(j).VAL = MyNum
                            SC(j).TYPE = 1
                        End If
                    ElseIf (WC(i).UH_Permeability <> "") And (WC(i).DH_Permeability = "") Then

                        j += 1
                        ReDim Preserve SC(j)
                        SC(j).IsAppliedToLayer = True
                        SC(j).nLayer = L
                        SC(j).Soil_Index = X
                        SC(j).VAR = 13
                        SC(j).nACT = WC(i).iSTEP
                        SC(j).nFIN = nST
                        MyNum = WINPARA_GetVAL(WC(i).UH_Permeability, MyU, True)    'upheel K
                        MyNum = MyNum * ConvL
                        SC(j).VAL = MyNum
                        SC(j).TYPE = -1
                    ElseIf (WC(i).UH_Permeability = "") And (WC(i).DH_Permeability <> "") Then

                        j += 1
                        ReDim Preserve SC(j)
                        SC(j).IsAppliedToLayer = True
                        SC(j).nLayer = L
                        SC(j).Soil_Index = X
                        SC(j).nACT = WC(i).iSTEP
                        SC(j).nFIN = nST
                        SC(j).VAR = 13
                        MyNum = WINPARA_GetVAL(WC(i).DH_Permeability, MyU, True)    'DOWNheel K
                        MyNum = MyNum * ConvL
                        SC(j).VAL = MyNum
                        SC(j).TYPE = 1
                    End If

                    'j.Layer(i).UH_Friction | angle of friction used to compute active and passive failure lines
                    'j.Layer(i).DH_Friction | angle of friction used to compute active and passive failure lines
                    If (WC(i).UH_Friction <> "") And (WC(i).DH_Friction <> "") Then
                        ' When both friction fields are equal, only UH_Friction is parsed and the
                        ' DH field is ignored.
                        If (WC(i).UH_Friction = WC(i).DH_Friction) Then
                            j += 1
                            ReDim Preserve SC(j)
                            SC(j).IsAppliedToLayer = True
                            SC(j).nLayer = L
                            SC(j).Soil_Index = X
                            SC(j).nACT = WC(i).iSTEP
                            SC(j).nFIN = nST
                            ' Friction angles use VAR 4 and are stored exactly as WINPARA_GetVAL
                            ' returns them.
                            SC(j).VAR = 4
                            MyNum = WINPARA_GetVAL(WC(i).UH_Friction, MyU, True)    'upheel friction
                            SC(j).VAL = MyNum
                            SC(j).TYPE = 0
                        Else
                            j += 1
                            ReDim Preserve SC(j)
                            SC(j).IsAppliedToLayer = True
                            SC(j).nLayer = L
                            SC(j).Soil_Index = X
                            SC(j).VAR = 4
                            SC(j).nACT = WC(i).iSTEP
                            SC(j).nFIN = nST
                            MyNum = WINPARA_GetVAL(WC(i).UH_Friction, MyU, True)    'upheel friction
                            SC(j).VAL = MyNum
                            SC(j).TYPE = -1

                            j += 1
                            ReDim Preserve SC(j)
                            SC(j).IsAppliedToLayer = True
                            SC(j).nLayer = L
                            SC(j).Soil_Index = X
                            SC(j).nACT = WC(i).iSTEP
                            SC(j).nFIN = nST
                            SC(j).VAR = 4
                            MyNum = WINPARA_GetVAL(WC(i).DH_Friction, MyU, True)    'downheel friction
                            SC(j).VAL = MyNum
                            SC(j).TYPE = 1
                        End If
                    ElseIf (WC(i).UH_Friction <> "") And (WC(i).DH_Friction = "") Then
                        j += 1
                        ReDim Preserve SC(j)
                        SC(j).IsAppliedToLayer = True
                        SC(j).nLayer = L
                        SC(j).Soil_Index = X
                        SC(j).VAR = 4
                        SC(j).nACT = WC(i).iSTEP
                        SC(j).nFIN = nST
                        MyNum = WINPARA_GetVAL(WC(i).UH_Friction, MyU, True)    'upheel friction
                        SC(j).VAL = MyNum
                        SC(j).TYPE = -1
                    ElseIf (WC(i).UH_Friction = "") And (WC(i).DH_Friction <> "") Then
                        j += 1
                        ReDim Preserve SC(j)
                        SC(j).IsAppliedToLayer = True
                        SC(j).nLayer = L
                        SC(j).Soil_Index = X
                        SC(j).nACT = WC(i).iSTEP
                        SC(j).nFIN = nST
                        SC(j).VAR = 4
                        MyNum = WINPARA_GetVAL(WC(i).DH_Friction, MyU, True)    'downheel friction
                        SC(j).VAL = MyNum
                        SC(j).TYPE = 1
                    End If

                    'j.Layer(i).DH_Delta | interface angle of friction used to compute passive failure lines
                    If (WC(i).DH_Delta <> "") Then
                    End If

                    'j.Layer(i).UH_UndCohesion | undrained cohesion intercept used to compute passive failure lines
                    'j.Layer(i).DH_UndCohesion | undrained cohesion intercept used to compute passive failure lines
                    If (WC(i).UH_UndCohesion <> "") And (WC(i).DH_UndCohesion <> "") Then
                        ' Undrained cohesion (VAR 8) follows the cohesion block exactly, including
                        ' the ConvFL2 scaling and the lack of a CDbl fallback.
                        If (WC(i).UH_UndCohesion = WC(i).DH_UndCohesion) Then
                            j += 1
                            ReDim Preserve SC(j)
                            SC(j).nACT = WC(i).iSTEP
                            SC(j).nFIN = nST
                            SC(j).IsAppliedToLayer = True
                            SC(j).nLayer = L
                            SC(j).Soil_Index = X
                            SC(j).VAR = 8
                            MyNum = WINPARA_GetVAL(WC(i).UH_UndCohesion, MyU, True)    'UH_undcohesion
                            ' With MyU = 1 and unit ConvF and ConvL, a parsed 20 becomes 20 × 1000
                            ' = 20000 through ConvFL2.
                            MyNum = MyNum * ConvFL2
                            SC(j).VAL = MyNum
                            SC(j).TYPE = 0
                        Else
                            j += 1
                            ReDim Preserve SC(j)
                            SC(j).IsAppliedToLayer = True
                            SC(j).nLayer = L
                            SC(j).nACT = WC(i).iSTEP
                            SC(j).nFIN = nST
                            SC(j).VAR = 8
                            SC(j).Soil_Index = X
                            MyNum = WINPARA_GetVAL(WC(i).UH_UndCohesion, MyU, True)    'UH_undcohesion
                            MyNum = MyNum * ConvFL2
                            SC(j).VAL = MyNum
                            SC(j).TYPE = -1
                            j += 1
                            ReDim Preserve SC(j)
                            SC(j).IsAppliedToLayer = True
                            SC(j).nLayer = L
                            SC(j).Soil_Index = X
                            SC(j).nACT = WC(i).iSTEP
                            SC(j).nFIN = nST
                            SC(j).VAR = 8

                            MyNum = WINPARA_GetVAL(WC(i).DH_UndCohesion, MyU, True)    'DH_undcohesion
                            MyNum = MyNum * ConvFL2
                            SC(j).VAL = MyNum
                            SC(j).TYPE = 1
                        End If
                    ElseIf (WC(i).UH_UndCohesion <> "") And (WC(i).DH_UndCohesion = "") Then
                        j += 1
                        ReDim Preserve SC(j)
                        SC(j).IsAppliedToLayer = True
                        SC(j).nLayer = L
                        SC(j).Soil_Index = X
                        SC(j).nACT = WC(i).iSTEP
                        SC(j).nFIN = nST
                        SC(j).VAR = 8
                        MyNum = WINPARA_GetVAL(WC(i).UH_UndCohesion, MyU, True)    'UH_undcohesion
                        MyNum = MyNum * ConvFL2
                        SC(j).VAL = MyNum
                        SC(j).TYPE = -1
                    ElseIf (WC(i).UH_UndCohesion = "") And (WC(i).DH_UndCohesion <> "") Then
                        j += 1
                        ReDim Preserve SC(j)

                        SC(j).IsAppliedToLayer = True
                        SC(j).nLayer = L
                        SC(j).Soil_Index = X
                        SC(j).nACT = WC(i).iSTEP
                        SC(j).nFIN = nST
                        SC(j).VAR = 8
                        MyNum = WINPARA_GetVAL(WC(i).DH_UndCohesion, MyU, True)    'DH_undcohesion
                        MyNum = MyNum * ConvFL2
                        SC(j).VAL = MyNum
                        SC(j).TYPE = 1
                    End If

                    'j.Layer(i).UH_UndFriction | undrained angle of friction used to compute active and passive failure lines
                    'j.Layer(i).DH_UndFriction | undrained angle of friction used to compute active and passive failure lines
                    If (WC(i).UH_UndFriction <> "") And (WC(i).DH_UndFriction <> "") Then
                        ' Undrained friction angles are stored unscaled and follow the same UH/DH
                        ' pairing rules as the blocks above.
                        If (WC(i).UH_UndFriction = WC(i).DH_UndFriction) Then
                            j += 1
                            ReDim Preserve SC(j)
                            SC(j).IsAppliedToLayer = True
                            SC(j).nLayer = L
                            SC(j).Soil_Index = X
                            SC(j).nACT = WC(i).iSTEP
                            SC(j).nFIN = nST
                            SC(j).VAR = 4
                            MyNum = WINPARA_GetVAL(WC(i).UH_UndFriction, MyU, True)    'upheel friction
                            SC(j).VAL = MyNum
                            SC(j).TYPE = 0
                        Else
                            j += 1
                            ReDim Preserve SC(j)
                            SC(j).IsAppliedToLayer = True
                            SC(j).nLayer = L
                            SC(j).Soil_Index = X
                            SC(j).VAR = 4
                            SC(j).nACT = WC(i).iSTEP
                            SC(j).nFIN = nST
                            MyNum = WINPARA_GetVAL(WC(i).UH_UndFriction, MyU, True)    'upheel friction
                            SC(j).VAL = MyNum
                            SC(j).TYPE = -1

                            j += 1
                            ReDim Preserve SC(j)
                            SC(j).IsAppliedToLayer = True
                            SC(j).nLayer = L
                            SC(j).Soil_Index = X
                            SC(j).nACT = WC(i).iSTEP
                            SC(j).nFIN = nST
                            SC(j).VAR = 4

                            MyNum = WINPARA_GetVAL(WC(i).DH_UndFriction, MyU, True)    'downheel friction
                            SC(j).VAL = MyNum
                            SC(j).TYPE = 1
                        End If
                    ElseIf (WC(i).UH_UndFriction <> "") And (WC(i).DH_UndFriction = "") Then
                        j += 1
                        ReDim Preserve SC(j)
                        SC(j).IsAppliedToLayer = True
                        SC(j).nLayer = L
                        SC(j).Soil_Index = X
                        SC(j).VAR = 4
                        SC(j).nACT = WC(i).iSTEP
                        SC(j).nFIN = nST
                        MyNum = WINPARA_GetVAL(WC(i).UH_UndFriction, MyU, True)    'upheel friction
                        SC(j).VAL = MyNum
                        SC(j).TYPE = -1
                    ElseIf (WC(i).UH_UndFriction = "") And (WC(i).DH_UndFriction <> "") Then
                        j += 1
                        ReDim Preserve SC(j)
                        SC(j).IsAppliedToLayer = True
                        SC(j).nLayer = L
                        SC(j).Soil_Index = X
                        SC(j).nACT = WC(i).iSTEP
                        SC(j).nFIN = nST
                        SC(j).VAR = 4
                        MyNum = WINPARA_GetVAL(WC(i).DH_UndFriction, MyU, True)    'downheel friction
                        SC(j).VAL = MyNum
                        SC(j).TYPE = 1
                    End If
                    'j.Layer(i).UH_UndYoung | drained or undrained elastic modulus used to compute active and passive failure lines and to compute deformations
                    'j.Layer(i).DH_UndYoung | drained or undrained elastic modulus used to compute active and passive failure lines and to compute deformations
                    If (WC(i).UH_UndYoung <> "") And (WC(i).DH_UndYoung <> "") Then
                        ' Elastic moduli use the same split. With MyU = 1, a modulus does not
                        ' receive the ×1000 applied to cohesions, because ConvFS2 never takes that
                        ' factor.
                        If (WC(i).UH_UndYoung = WC(i).DH_UndYoung) Then
                            j += 1
                            ReDim Preserve SC(j)
                            SC(j).IsAppliedToLayer = True
                            SC(j).nLayer = L
                            SC(j).Soil_Index = X
                            SC(j).nACT = WC(i).iSTEP
                            SC(j).nFIN = nST
                            SC(j).VAR = 9
                            MyNum = WINPARA_GetVAL(WC(i).UH_UndYoung, MyU, False)    'UH_undyoung
                            ' For example, a parsed 30 with ConvF = 2 and ConvL = 0.5 stores 30 ×
                            ' 8 = 240, and MyU = 1 leaves that value unchanged.
                            MyNum = MyNum * ConvFS2
                            SC(j).VAL = MyNum
                            SC(j).TYPE = 0
                        Else
                            j += 1
                            ReDim Preserve SC(j)
                            SC(j).IsAppliedToLayer = True
                            SC(j).nLayer = L
                            SC(j).Soil_Index = X
                            SC(j).VAR = 9
                            SC(j).nACT = WC(i).iSTEP
                            SC(j).nFIN = nST
                            MyNum = WINPARA_GetVAL(WC(i).UH_UndYoung, MyU, False)    'UH_undyoung
                            MyNum = MyNum * ConvFS2
                            SC(j).VAL = MyNum
                            SC(j).TYPE = -1

                            j += 1
                            ReDim Preserve SC(j)
                            SC(j).IsAppliedToLayer = True
                            SC(j).nLayer = L
                            SC(j).Soil_Index = X
                            SC(j).nACT = WC(i).iSTEP
                            SC(j).nFIN = nST
                            SC(j).VAR = 9
                            MyNum = WINPARA_GetVAL(WC(i).DH_UndYoung, MyU, False)    'DH_undyoung
                            MyNum = MyNum * ConvFS2
                            SC(j).VAL = MyNum
                            SC(j).TYPE = 1
                        End If
                    ElseIf (WC(i).UH_UndYoung <> "") And (WC(i).DH_UndYoung = "") Then
                        j += 1
                        ReDim Preserve SC(j)
                        SC(j).IsAppliedToLayer = True
                        SC(j).nLayer = L
                        SC(j).Soil_Index = X
                        SC(j).VAR = 9
                        SC(j).nACT = WC(i).iSTEP
                        SC(j).nFIN = nST
                        MyNum = WINPARA_GetVAL(WC(i).UH_UndYoung, MyU, False)    'UH_undyoung
                        MyNum = MyNum * ConvFS2
                        SC(j).VAL = MyNum
                        SC(j).TYPE = -1
                    ElseIf (WC(i).UH_UndYoung = "") And (WC(i).DH_UndYoung <> "") Then
                        j += 1
                        ReDim Preserve SC(j)
                        SC(j).IsAppliedToLayer = True
                        SC(j).nLayer = L
                        SC(j).Soil_Index = X
                        SC(j).nACT = WC(i).iSTEP
                        SC(j).nFIN = nST
                        SC(j).VAR = 9
                        MyNum = WINPARA_GetVAL(WC(i).DH_UndYoung, MyU, False)    'DH_undyoung
                        MyNum = MyNum * ConvFS2
                        SC(j).VAL = MyNum
                        SC(j).TYPE = 1
                    End If
                    'j.Layer(i).UH_UndWinkler | coefficient of subgrade reaction used in computing deformations
                    'j.Layer(i).DH_UndWinkler | coefficient of subgrade reaction used in computing deformations
                    If (WC(i).UH_UndWinkler <> "") And (WC(i).DH_UndWinkler <> "") Then
                        If (WC(i).UH_UndWinkler = WC(i).DH_UndWinkler) Then
                            j += 1
                            ReDim Preserve SC(j)
                            SC(j).IsAppliedToLayer = True
                            SC(j).nLayer = L
                            SC(j).Soil_Index = X
                            SC(j).nACT = WC(i).iSTEP
                            SC(j).nFIN = nST
                            SC(j).VAR = 10
                            MyNum = WINPARA_GetVAL(WC(i).UH_UndWinkler, MyU, False)    'UH_undwinkler
                            ' The subgrade reaction coefficient (VAR 10) uses ConvFS2 / ConvL,
                            ' which equals ConvF / ConvL^3. With ConvF = 2 and ConvL = 0.5 the
                            ' factor is 8 / 0.5 = 16, so a parsed 5 stores 80. Like VAR 9, it is
                            ' read with False and never gets the ×1000.
                            MyNum = MyNum * (ConvFS2 / ConvL)
                            SC(j).VAL = MyNum
                            SC(j).TYPE = 0
                        Else
                            j += 1
                            ReDim Preserve SC(j)
                            SC(j).IsAppliedToLayer = True
                            SC(j).nLayer = L
                            SC(j).Soil_Index = X
                            SC(j).VAR = 10
                            SC(j).nACT = WC(i).iSTEP
                            SC(j).nFIN = nST
                            MyNum = WINPARA_GetVAL(WC(i).UH_UndWinkler, MyU, False)    'UH_undwinkler
                            MyNum = MyNum * (ConvFS2 / ConvL)
                            SC(j).VAL = MyNum
                            SC(j).TYPE = -1

                            j += 1
                            ReDim Preserve SC(j)
                            SC(j).IsAppliedToLayer = True
                            SC(j).nLayer = L
                            SC(j).Soil_Index = X
                            SC(j).nACT = WC(i).iSTEP
                            SC(j).nFIN = nST
                            SC(j).VAR = 10
                            MyNum = WINPARA_GetVAL(WC(i).DH_UndWinkler, MyU, False)    'DH_undwinkler
                            MyNum = MyNum * (ConvFS2 / ConvL)
                            SC(j).VAL = MyNum
                            SC(j).TYPE = 1
                        End If
                    ElseIf (WC(i).UH_UndWinkler <> "") And (WC(i).DH_UndWinkler = "") Then
                        ' A UH-only subgrade reaction coefficient gives one TYPE -1 record. There
                        ' is no fallback parse, so unreadable text ends the loop through the outer
                        ' Catch.
                        j += 1
                        ReDim Preserve SC(j)
                        SC(j).IsAppliedToLayer = True
                        SC(j).nLayer = L
                        SC(j).Soil_Index = X
                        SC(j).VAR = 10
                        SC(j).nACT = WC(i).iSTEP
                        SC(j).nFIN = nST
                        MyNum = WINPARA_GetVAL(WC(i).UH_UndWinkler, MyU, False)    'UH_undwinkler
                        MyNum = MyNum * (ConvFS2 / ConvL)
                        SC(j).VAL = MyNum
                        SC(j).TYPE = -1

                    ElseIf (WC(i).UH_UndWinkler = "") And (WC(i).DH_UndWinkler <> "") Then
                        j += 1
                        ReDim Preserve SC(j)
                        SC(j).IsAppliedToLayer = True
                        SC(j).nLayer = L
                        SC(j).Soil_Index = X
                        SC(j).nACT = WC(i).iSTEP
                        SC(j).nFIN = nST
                        SC(j).VAR = 10
                        MyNum = WINPARA_GetVAL(WC(i).DH_UndWinkler, MyU, False)    'DH_undwinkler
                        MyNum = MyNum * (ConvFS2 / ConvL)
                        SC(j).VAL = MyNum
                        SC(j).TYPE = 1
                    End If

                End If
            Next i
        Catch ex As Exception
            ' After the message box, execution continues to the final step, so a failure midway
            ' still returns the records built so far to the caller.
            Try
                ' The error text is shown whether or not SC holds any record.
                MsgBox(ex.ToString, , "DEEP: Error Importing Data for mSOIL")
                ' Reading SC(j) throws when j = -1 or SC is Nothing; that is caught below.
                NewName = SC(j).VAR
            Catch ex2 As Exception
            End Try
        End Try


        Try
            ' If SC was passed in as Nothing and no record was ever written, GetUpperBound throws
            ' and Set_SoilChange_nFIN is skipped. A zero-length array left by a dropped first
            ' record does not throw and still reaches the call.
            k = SC.GetUpperBound(0)
            ' Set_SoilChange_nFIN receives the whole SC, including records that were there before
            ' this method ran, together with nST. Any exception it raises is discarded by the
            ' empty Catch.
            MOD_PARATIE.Set_SoilChange_nFIN(SC, nST)
        Catch ex As Exception
        End Try

    End Sub

End Module
