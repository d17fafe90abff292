' Computes a Morgenstern–Price factor of safety for a sliding surface cut into slices, with a
' constant interslice function for the Spencer case, and runs the slope analysis for one stage of
' a design section. CalculateForOneStage picks the driving side, soils and soil code for a stage
' and hands them to AnalyzeSlopeStability. Slope_MorgensternPrice calls the helpers in a fixed
' order: PHI and PSI transfer factors from λ and FS, then FS from a product-weighted sum of Ri and
' Ti, then interslice forces EiL/EiR marched slice by slice, then a new λ from those forces. This
' repeats until λ and FS settle, and a per-slice vertical balance check follows. The helpers share
' state only through the slice fields of the surface. DR_Side ≤ 0 marches from slice 0 toward the
' last slice, and a positive value marches the other way.
Imports CBIOS4NET
Imports deepEXcloud
Imports System.Drawing.Drawing2D
Imports ZedGraph
Partial Module MOD_SlopeStabl

    Partial Class SlidingSurface
        ''' <summary>
        ''' Holds the factor of safety that Slope_MorgensternPrice writes when its iteration
        ''' converges, the same value it stores in FSrot.
        ''' </summary>
        Public FSx As Double
        ''' <summary>
        ''' Runs the slope analysis for stage i only when both the stage flag and EnableSlopeItems
        ''' allow it, and otherwise shows a not-activated message. For that stage it writes
        ''' SlopeSur, FSslopeMinSuggested and, on failure, SlopeStabIsCalculated.
        ''' </summary>
        Public Sub CalculateForOneStage(ByRef i As Integer, ByRef DS As DesignSection, ByRef TXT_UP As TextBox)
            Dim N As Integer
            Dim W As System.String
            Dim tempSurface As New SlidingSurface
            Dim UseCustomLineMode As Boolean = False

            Dim tempUserCode As New General_SoilCode
            ' A one-element S array is created and reset, so tempUserCode is usable even when no
            ' multiple-code entry is loaded into it below.
            ReDim tempUserCode.S(0)
            Reset_SoilCode(tempUserCode)
            UseCustomLineMode = DS.SlopeSR(0).UseCustomSoilCode

            If DS.Stages(i).AnalyzeSlopeStability Then
                If EnableSlopeItems Then
                    Dim iCloneOfSoils() As Soil
                    ' The analysis works on its own array filled from the global Soils entries,
                    ' and that array is passed to both DrivingSide and AnalyzeSlopeStability.
                    N = Soils.GetUpperBound(0)
                    ReDim iCloneOfSoils(N)
                    Dim iC As Integer
                    For iC = 0 To N
                        iCloneOfSoils(iC) = Soils(iC)
                    Next
                    UseCustomLineMode = DS.SlopeSR(0).UseCustomSoilCode
                    Dim L1 As Integer
                    L1 = i
                    If DS.Stages(i).AnalyzeSlopeStability Then
                        If EnableSlopeItems Then


                            ' The main wall is asked first. This call sits outside the Try, so an
                            ' exception here leaves the sub without clearing
                            ' SlopeStabIsCalculated.
                            DR_Side = DrivingSide(L1, DS.MyWall(0), DS.Stages(i), DS.Stages(i), DS.Water(0), Borings(DS.BoringIndex), DS.ProjectInfo.UnitSystem, iCloneOfSoils, tempUserCode, DS, 0, DS.UseCustomLineMode)
                            Try
                                ' A result of 0 from the main wall falls back to the right wall
                                ' when one is used; index 1 selects the second MyWall and Water
                                ' entries and the StagesR data.
                                If DR_Side = 0 And DS.UseRightWall Then DR_Side = DrivingSide(L1, DS.MyWall(1), DS.StagesR(i), DS.StagesR(i), DS.Water(1), Borings(DS.BoringIndex), DS.ProjectInfo.UnitSystem, iCloneOfSoils, tempUserCode, DS, 1, DS.UseCustomLineMode)
                                ' Each run replaces the stage's SlidingSurface and resets
                                ' FSslopeMinSuggested to -1 before the analysis fills them.
                                DS.Stages(i).SlopeSur = New SlidingSurface
                                DS.Stages(i).FSslopeMinSuggested = -1
                                ' Mult_Codes is always read from stage 0. Only the first True flag
                                ' is loaded into tempUserCode, so flags False, True, True load
                                ' index 1.
                                If DS.Stages(0).UseMultipleCodes Then
                                    N = 0
                                    Dim NN As Integer
                                    NN = DS.Stages(0).Mult_Codes.GetUpperBound(0)
                                    Dim J As Integer
                                    For J = 0 To NN
                                        If DS.Stages(0).Mult_Codes(J) Then N = J : Return_TempUserCode(i, DS, N, tempUserCode) : Exit For
                                    Next
                                End If

                                ' tempSurface only drives the analysis. The stage's SLP and
                                ' SlopeSur are passed by reference, so the analysis can write its
                                ' results into them.
                                tempSurface.AnalyzeSlopeStability(i, DS, tempUserCode, DR_Side, Borings(DS.BoringIndex), iCloneOfSoils, DS.SlopeSR(0), 0, DS.Stages(i).SLP, DS.Stages(i).SlopeSur, TXT_UP, 0, DS.UseCustomLineMode, UseCustomLineMode)

                            Catch ex As Exception
                                ' A failure in the fallback driving-side call, the code selection
                                ' or the analysis marks the stage as not calculated instead of
                                ' propagating.
                                DS.Stages(i).SlopeStabIsCalculated = False
                            End Try
                        Else
                            ' LangNumber 1 gives the Italian text and any other value gives the
                            ' English text.
                            If LangNumber = 1 Then
                                W = "Modulo VSP non attivo"
                                MsgBox(W, MsgBoxStyle.OkOnly, "ParatiePlus: Modulo non attivo.")
                            Else
                                W = "Slope stability module not activated"
                                MsgBox(W, MsgBoxStyle.OkOnly, "DeepXcav: Feature not activated.")
                            End If
                        End If
                    End If
                Else
                    If LangNumber = 1 Then
                        W = "Modulo VSP non attivo"
                        MsgBox(W, MsgBoxStyle.OkOnly, "ParatiePlus: Modulo non attivo.")
                    Else
                        W = "Slope stability module not activated"
                        MsgBox(W, MsgBoxStyle.OkOnly, "DeepXcav: Feature not activated.")
                    End If
                End If
            End If
        End Sub


        ''' <summary>
        ''' Iterates FS and the interslice scale λ on surface S until both settle, using the slice
        ''' fields as working state. UseSpencer sets f(x) to 1. On success, FS is stored in S.FSrot
        ''' and S.FSx, and FSrotExists is set.
        ''' </summary>
        Public Sub Slope_MorgensternPrice(ByRef MyN As Integer, ByRef DS As DesignSection, ByRef S As SlidingSurface, ByRef SL As SlopeSearch, ByRef MyB As Boring, ByRef DR_Side As Integer, ByRef SLP As SlopePoint, ByRef y3D1 As Double, ByRef y3D2 As Double, ByRef MyU As Integer, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, ByRef UseSpencer As Boolean)
            Dim J1 As Integer, NConcs As Integer

            ' The starting FS and λ come from the search settings; FS is raised below to at least
            ' the slice-based minimum.
            Dim FSolTemp As Double = SL.MP_FSinitial 'JULY 2009
            Dim FSnewTemp As Double = 1.0
            Dim LamdaNewTemp As Double

            Dim GoOn As Boolean  'WHEN ERROR IS NOT <TOL SEARCH BETTER N, SWITCH GOON TO TRUE
            ' This is a relative tolerance on each slice's vertical balance, checked in
            ' MP_CalculateN_Tbase against 0.025 times that slice's vertical load sum.
            Dim TOL_SFY As Object = 0.025
            ' Despite its name, TOL_FS is the absolute tolerance on the change of λ between
            ' passes; FS is compared relatively through SL.TOL.
            Dim TOL_FS As Double = 0.0001

            Dim OK_SlidingSurface As Boolean = False

            Dim LamdaStart As Double = SL.MP_LamdaZero

            Dim ERROR_SFY() As Double
            Dim NEW_FS() As Double
            Dim FStemp As Double

            NConcs = S.Slices.GetUpperBound(0)  'JULY 2009
            ReDim ERROR_SFY(NConcs)
            ReDim NEW_FS(NConcs)

            Dim XL As Double

            Dim XR As Double

            ' XL and XR are the outer x limits of the slice set, used by MP_SetFiX to scale the
            ' interslice function.
            XL = S.Slices(0).Xs1
            XR = S.Slices(NConcs).Xs2

            Dim Ri(NConcs) As Double
            Dim Ti(NConcs) As Double
            Dim tempSFY(NConcs) As Double
            Dim tempUBfY(NConcs) As Double
            Dim tempUBfX() As Double
            ReDim tempUBfX(NConcs)

            Dim FyZero As Double = tempUserCode.S(0).F_LV

            Dim ii As Integer
            Dim cosT(NConcs) As Double
            Dim sinT(NConcs) As Double
            For ii = 0 To NConcs
                cosT(ii) = Math.Cos(S.Slices(ii).an)
                sinT(ii) = Math.Sin(S.Slices(ii).an)
                ' Each slice prepares its vertical sum and its Ri and Ti once here; these stay
                ' fixed while λ and FS are iterated.
                S.Slices(ii).SetSumFy()
                S.Slices(ii).MP_SetRiTi()
                Ri(ii) = S.Slices(ii).MP_Ri
                Ti(ii) = S.Slices(ii).MP_Ti
                ' Morgenstern–Price takes f(x) from the exponents MP_mEXP and MP_vEXP, with the x
                ' limits swapped for a positive driving side. The Spencer branch puts f = 1 on
                ' both faces, so every interslice shear TL or TR becomes λ times the normal force.
                If Not UseSpencer Then
                    If Not DR_Side > 0 Then
                        S.Slices(ii).MP_SetFiX(SL.MP_mEXP, SL.MP_vEXP, XL, XR)
                    Else
                        S.Slices(ii).MP_SetFiX(SL.MP_mEXP, SL.MP_vEXP, XR, XL)
                    End If

                Else
                    S.Slices(ii).MP_F_xL = 1.0
                    S.Slices(ii).MP_F_xR = 1.0
                End If
            Next
            '-----------------
            Dim DeltaFS As Double = 1
            Dim deltaLamda As Double = 0.05
            Dim FSmin As Double = 1.0
            Dim FS_old As Double
            Dim NIter As Integer = 1
            ' FS is first lifted above the slices' minimum. For example, FSmin 1.2 and
            ' MP_FSinitial 1.0 give 1.25, and Math.Max keeps 1.25.
            MP_SetSlicePHI(S, LamdaStart, FSolTemp)
            FSmin = MP_FsMIN(S, LamdaStart)
            If FSolTemp < FSmin Then FSolTemp = FSmin + 0.05
            FSolTemp = Math.Max(FSmin, FSolTemp)
            FS_old = -1.0
            ' There are at most SL.nIter + 1 passes. NIter is 2 on the first pass, so a too-small
            ' FS is bumped to FSmin + 0.1, then FSmin + 0.15, growing with each pass.
            For J1 = 0 To SL.nIter  'dipende da Deep ex cc cmax
                NIter = NIter + 1
                MP_SetSlicePHI(S, LamdaStart, FSolTemp)
                FSmin = MP_FsMIN(S, LamdaStart)
                If FSolTemp < FSmin Then FSolTemp = FSmin + deltaLamda * NIter
                ' PHI must be set before PSI because MP_SetSlicePSI passes each slice's MP_PHi to
                ' its neighbour.
                MP_SetSlicePSI(S, LamdaStart, FSolTemp, DR_Side)


                ' FS is evaluated twice per pass, the second time with PHI and PSI rebuilt from
                ' the first estimate, and each result is kept at or above FSmin.
                FSnewTemp = MP_FSequation6(S, DR_Side)
                If FSnewTemp < FSmin Then FSnewTemp = FSmin + deltaLamda * NIter

                MP_SetSlicePHI(S, LamdaStart, FSnewTemp)
                FSmin = MP_FsMIN(S, LamdaStart)
                If FSnewTemp < FSmin Then FSnewTemp = FSmin + deltaLamda * NIter
                MP_SetSlicePSI(S, LamdaStart, FSnewTemp, DR_Side)
                FSnewTemp = MP_FSequation6(S, DR_Side)
                If FSnewTemp < FSmin Then FSnewTemp = FSmin + deltaLamda * NIter

                ' Interslice forces are marched with the refined FS and then give the new λ. The
                ' order matters because MP_Lamda_EQ10 reads the EiL/EiR just written.
                MP_CalculateEI(S, FSnewTemp, DR_Side)
                LamdaNewTemp = MP_Lamda_EQ10(S, DR_Side)

                ' Convergence needs at least the second pass, a change in λ of no more than
                ' 0.0001, and an FS within SL.TOL of the previous FS. For example, with SL.TOL
                ' 0.01 and a previous FS of 1.50, anything from 1.485 to 1.515 passes.
                If (Math.Abs(LamdaStart - LamdaNewTemp) <= TOL_FS) And J1 >= 1 Then

                    If (FSnewTemp >= FSolTemp * (1 - SL.TOL) And FSnewTemp <= FSolTemp * (1 + SL.TOL)) Then
                        GoOn = False
                        ' Vertical equilibrium is then checked slice by slice; GoOn coming back
                        ' False accepts FS and stores it on S.
                        MP_CalculateN_Tbase(S, DR_Side, LamdaNewTemp, FSnewTemp, TOL_SFY, ERROR_SFY, NEW_FS, GoOn, FStemp)
                        If GoOn Then
                            ' If a correction is requested after the pass limit, the user is told
                            ' and the sub returns without storing FS; otherwise FStemp replaces FS
                            ' and the iteration goes on.
                            If NIter > SL.nIter Then MsgBox("Tolerance not met, corrections failed", MsgBoxStyle.OkOnly, "Slope stability analysis did not converge") : Return
                            FSnewTemp = FStemp
                        Else
                            S.FSrot = FSnewTemp
                            S.FSrotExists = True
                            S.FSx = FSnewTemp
                            OK_SlidingSurface = True
                            Exit For
                        End If
                    End If
                End If
                ' The new λ and FS seed the next pass. If no pass converges, S.FSrot, FSrotExists
                ' and FSx keep their previous values.
                LamdaStart = LamdaNewTemp
                FSolTemp = FSnewTemp
            Next

        End Sub


        ''' <summary>
        ''' Sets every slice's MP_PHi from the current λ and FS; MP_FsMIN, MP_SetSlicePSI and the Ei
        ''' equations all read these values afterwards.
        ''' </summary>
        Public Sub MP_SetSlicePHI(ByRef S As SlidingSurface, ByRef LAMDA As Double, ByRef FStemp As Double)
            Dim NConcs As Integer
            Dim I As Integer
            Dim MyIndex As Integer = 0
            NConcs = S.Slices.GetUpperBound(0)
            For I = 0 To NConcs
                S.Slices(I).MP_SetPHI(LAMDA, FStemp)
                ' A negative MP_PHi becomes 0.00001, so the divisions by MP_PHi in the Ei
                ' equations keep their sign; a value of exactly zero is left unchanged.
                If S.Slices(I).MP_PHi < 0.0 Then S.Slices(I).MP_PHi = 0.00001
            Next
        End Sub

        ''' <summary>
        ''' Sets the PSi factors that carry force across each interslice face in marching direction;
        ''' MP_FSequation6 multiplies these into its weights.
        ''' </summary>
        Public Sub MP_SetSlicePSI(ByRef S As SlidingSurface, ByRef LAMDA As Double, ByRef FStemp As Double, ByRef DR_SIDE As Integer)
            Dim NConcs As Integer
            Dim I As Integer


            NConcs = S.Slices.GetUpperBound(0)
            Dim ValuesPSI(NConcs) As Double


            If DR_SIDE <= 0 Then
                'USE ITERATION ON ALL VALUES
                For I = 1 To NConcs

                    S.Slices(I - 1).MP_PSi = S.Slices(I).MP_SetPSIminus1(LAMDA, FStemp, S.Slices(I - 1).MP_PHi)
                    ValuesPSI(I - 1) = S.Slices(I).MP_PSi

                Next
            Else
                'USE ITERATION ON ALL VALUES
                For I = NConcs - 1 To 0 Step -1

                    S.Slices(I + 1).MP_PSi = S.Slices(I).MP_SetPSIminus1(LAMDA, FStemp, S.Slices(I + 1).MP_PHi)
                    ValuesPSI(I + 1) = S.Slices(I).MP_PSi

                Next
            End If

        End Sub

        ''' <summary>
        ''' Finds the first slice, in marching direction, with a positive outgoing interslice force,
        ''' so leading unloaded slices drop out of the FS and λ sums. On the left side, EiR values
        ''' 0, 0, 3.2, 5 with NConcs = 3 return 2, and 0 is returned if none is positive. The right
        ''' side mirrors this on EiL and falls back to NConcs. It reads Ei from the latest
        ''' MP_CalculateEI run, or the slices' initial values on the first pass.
        ''' </summary>
        Public Function MP_StartNonZeroEi(ByRef S As SlidingSurface, ByRef DR_Side As Integer) As Integer
            Dim NConcs As Integer
            Dim I As Integer
            NConcs = S.Slices.GetUpperBound(0)
            Dim iStart As Integer
            Dim iStartL As Integer

            If DR_Side <= 0 Then
                iStart = 0
                If S.Slices(iStart).EiR = 0.0 Then
                    For I = 1 To NConcs - 1
                        If S.Slices(I).EiR > 0.0 Then iStart = I : Exit For
                    Next
                End If
            Else
                iStart = NConcs
                If S.Slices(iStart).EiL = 0.0 Then
                    iStartL = -1
                    For I = NConcs To 1 Step -1
                        If S.Slices(I).EiL > 0.0 Then iStart = I : Exit For
                    Next
                End If
            End If
            Return iStart
        End Function

        Public Function MP_FSequation6(ByRef S As SlidingSurface, ByRef DR_Side As Integer) As Double
            Dim SumNum As Double
            Dim SumDen As Double
            Dim Prodict As Double
            Dim FS As Double
            Dim I, IniziStart As Integer
            Dim J As Integer
            Dim NConcs As Integer
            Dim IStep As Integer
            Dim SL As Integer
            Dim RINDEX As Integer
            NConcs = S.Slices.GetUpperBound(0)
            If DR_Side <= 0 Then
                IniziStart = 0                                       'dal primo conc a dx
                IStep = 1                                            'incrementa inizio a 1 e sommatorie
                ' SL is the last slice included in the products; slice RINDEX enters only as an
                ' unweighted term.
                SL = NConcs - 1                                      'sulle prime concs a dx(ei=0)
                RINDEX = NConcs                                      'ultima conci
                IniziStart = MP_StartNonZeroEi(S, DR_Side)
            Else
                IniziStart = NConcs                                  'dall'ultimo conc a sx
                IStep = -1                                           'decrementa l'ultima conci
                SL = 1
                RINDEX = 0                                           'prima conci a dx
                IniziStart = MP_StartNonZeroEi(S, DR_Side)
            End If
            '------------------------------------------------------------------
            '#####SOMMATRIA A NUMERATORE S Ri*prodict(Psi)
            For I = IniziStart To SL Step IStep
                Prodict = 1.0
                For J = I To SL Step IStep
                    Prodict = Prodict * S.Slices(J).MP_PSi
                Next
                SumNum += S.Slices(I).MP_Ri * Prodict
            Next
            '------------------------------------------------------------------
            '#####SOMMATRIA A DENUMERATORE S Ti*prodict(Psi)
            Dim SSs As Double
            ' The denominator repeats the same PSi products, with Ti in place of Ri.
            For I = IniziStart To SL Step IStep
                SSs = 1.0
                For J = I To SL Step IStep
                    SSs = SSs * S.Slices(J).MP_PSi
                Next
                SumDen += S.Slices(I).MP_Ti * SSs
            Next
            ' With a single slice both sums are empty, and FS is just that slice's Ri divided by
            ' its Ti.
            FS = (SumNum + S.Slices(RINDEX).MP_Ri) / (SumDen + S.Slices(RINDEX).MP_Ti)
            If FS < 0.0 Then
            End If
            Return FS

        End Function

        ''' <summary>
        ''' Gives slice i's outgoing interslice force from the force its neighbour iMinus1 carries
        ''' in: (neighbour PSi·E·PHi + FS·Ti − Ri) / PHi of slice i, floored at 0. For example, PSi
        ''' 0.9, E 50, neighbour PHi 0.8, FS 1.4, Ti 15, Ri 20 and PHi 0.85 give (36 + 21 − 20)/0.85
        ''' ≈ 43.53.
        ''' </summary>
        Public Function MP_Ei_Equation4(ByRef S As SlidingSurface, ByRef i As Integer, ByRef iMinus1 As Integer, ByRef FS As Double, ByRef DR_Side As Integer) As Double
            Dim Ei As Double
            If DR_Side <= 0 Then

                Ei = (S.Slices(iMinus1).MP_PSi * S.Slices(iMinus1).EiR * S.Slices(iMinus1).MP_PHi + FS * S.Slices(i).MP_Ti - S.Slices(i).MP_Ri) / S.Slices(i).MP_PHi
                Ei = Math.Max(Ei, 0.0)
            Else
                Ei = (S.Slices(iMinus1).MP_PSi * S.Slices(iMinus1).EiL * S.Slices(iMinus1).MP_PHi + FS * S.Slices(i).MP_Ti - S.Slices(i).MP_Ri) / S.Slices(i).MP_PHi
                Ei = Math.Max(Ei, 0.0)
            End If
            Return Ei
        End Function

        ''' <summary>
        ''' Marches interslice forces across the surface. Each later slice takes its incoming face
        ''' value from the previous slice's outgoing one, so a shared face carries one value.
        ''' Negative results become 0, which MP_StartNonZeroEi relies on to skip unloaded leading
        ''' slices.
        ''' </summary>
        Public Sub MP_CalculateEI(ByRef S As SlidingSurface, ByRef FS As Double, ByRef DR_Side As Integer)
            Dim I, NConcs As Integer
            NConcs = S.Slices.GetUpperBound(0)
            If DR_Side <= 0 Then
                I = 0
                ' The first slice's EiL is the boundary force; it is read here but not changed.
                S.Slices(I).EiR = (S.Slices(0).EiL + FS * S.Slices(I).MP_Ti - S.Slices(I).MP_Ri) / S.Slices(I).MP_PHi
                S.Slices(I).EiR = Math.Max(S.Slices(I).EiR, 0.0)
                For I = 1 To NConcs
                    S.Slices(I).EiR = MP_Ei_Equation4(S, I, I - 1, FS, DR_Side)
                    S.Slices(I).EiL = S.Slices(I - 1).EiR
                Next
            Else
                I = NConcs
                S.Slices(I).EiL = (S.Slices(I).EiR + FS * S.Slices(I).MP_Ti - S.Slices(I).MP_Ri) / S.Slices(I).MP_PHi
                S.Slices(I).EiL = Math.Max(S.Slices(I).EiL, 0.0)
                For I = NConcs - 1 To 0 Step -1
                    S.Slices(I).EiL = MP_Ei_Equation4(S, I, I + 1, FS, DR_Side)
                    S.Slices(I).EiR = S.Slices(I + 1).EiL
                Next
            End If
        End Sub

        ''' <summary>
        ''' Computes λ = ΣDFX / ΣΔx·(f_L·E_L + f_R·E_R) from the first loaded slice to the far end.
        ''' DFX adds Δx·(E_L + E_R)·tan(anDIR), Ax·Wn·2·(Zcw − mid base height), 2·UtF·sin(aTdir)·Hi
        ''' and 2·MFX. If every E in range is zero, the denominator is 0 and Double division gives
        ''' Infinity or NaN instead of throwing.
        ''' </summary>
        Public Function MP_Lamda_EQ10(ByRef S As SlidingSurface, ByVal DR_Side As Integer) As Double
            Dim I As Integer
            Dim NConcs As Integer
            NConcs = S.Slices.GetUpperBound(0)
            Dim SumNum As Double = 0  ' = SUM (fx,d - fx,w + fx,v) DeltaX(i) 
            Dim SumDen As Double = 0  'SUM (Ei,d + Ei,w) DeltaX(i)
            Dim iStart As Integer
            iStart = MP_StartNonZeroEi(S, DR_Side)
            Dim DFX As Double
            Dim DEN As Double
            Dim LamdaEq10 As Double
            If DR_Side <= 0 Then
                For I = iStart To NConcs Step 1
                    DFX = S.Slices(I).DX * (S.Slices(I).EiR + S.Slices(I).EiL) * Math.Tan(S.Slices(I).anDIR)
                    DFX += S.Slices(I).Ax * S.Slices(I).Wn * 2.0 * (S.Slices(I).Zcw - 0.5 * (S.Slices(I).Zs1 + S.Slices(I).Zs2))
                    DFX += 2.0 * S.Slices(I).UtF * Math.Sin(S.Slices(I).aTdir) * S.Slices(I).Hi
                    DFX += 2.0 * S.Slices(I).MFX
                    SumNum += DFX
                    DEN = S.Slices(I).DX * (S.Slices(I).MP_F_xL * S.Slices(I).EiL + S.Slices(I).MP_F_xR * S.Slices(I).EiR)
                    SumDen += DEN
                Next
            Else
                For I = iStart To 0 Step -1
                    DFX = S.Slices(I).DX * (S.Slices(I).EiR + S.Slices(I).EiL) * Math.Tan(S.Slices(I).anDIR)
                    ' On a positive driving side, Ax enters by its absolute value.
                    DFX += Math.Abs(S.Slices(I).Ax) * S.Slices(I).Wn * 2.0 * (S.Slices(I).Zcw - 0.5 * (S.Slices(I).Zs1 + S.Slices(I).Zs2))
                    DFX += 2.0 * S.Slices(I).UtF * Math.Sin(S.Slices(I).aTdir) * S.Slices(I).Hi
                    DFX += 2.0 * S.Slices(I).MFX
                    SumNum += DFX
                    DEN = S.Slices(I).DX * (S.Slices(I).MP_F_xL * S.Slices(I).EiL + S.Slices(I).MP_F_xR * S.Slices(I).EiR)
                    SumDen += DEN
                Next
            End If
            LamdaEq10 = SumNum / SumDen
            Return LamdaEq10
        End Function

        ''' <summary>
        ''' For each slice, recovers the interslice shears TL and TR as λ·f·E, the base normal N,
        ''' and the mobilised base shear tB = (N·tan(FR) + c·L)/FS. It then compares the slice's
        ''' vertical load sum with the vertical part of N and tB. The imbalance goes to ERROR_SFY
        ''' and the trial FS to NEW_FS, both indexed by slice.
        ''' </summary>
        Public Sub MP_CalculateN_Tbase(ByRef S As SlidingSurface, ByRef DR_Side As Integer, ByRef LAMDA As Double, ByRef FS As Double, ByVal TOL_SFY As Double, ByRef ERROR_SFY() As Double, ByRef NEW_FS() As Double, ByRef FLAG_RecalculateFS As Boolean, ByRef TryNewFSvalue As Double)
            Dim NConcs As Integer
            Dim I As Integer
            NConcs = S.Slices.GetUpperBound(0)

            FLAG_RecalculateFS = False
            TryNewFSvalue = FS

            Dim SFYL As Double
            Dim SFYR As Double
            Dim SFYB As Double

            Dim ERROR_SFY0_S As Double

            Dim MyIStop As Integer = NConcs
            Dim MyIStart As Integer = 0
            Dim SUMNEW_FS As Double



            For I = 0 To NConcs
                S.Slices(I).TL = LAMDA * S.Slices(I).MP_F_xL * S.Slices(I).EiL
                S.Slices(I).TR = LAMDA * S.Slices(I).MP_F_xR * S.Slices(I).EiR
                S.Slices(I).N = S.Slices(I).MP_CalculateN(S.Slices(I), LAMDA, FS)
                S.Slices(I).tB = (S.Slices(I).N * Math.Tan(S.Slices(I).FR) + S.Slices(I).c * S.Slices(I).L) / FS
                SFYL = Sum_SFY(S.Slices(I), DR_Side)
                SFYB = SUM_BaseFY(S.Slices(I).N, S.Slices(I).tB, S.Slices(I).anDIR)
                ERROR_SFY0_S = SFYL - SFYB
                ERROR_SFY(I) = ERROR_SFY0_S
                NEW_FS(I) = FS
                ' The tolerance is relative to the slice's vertical sum: with TOL_SFY 0.025 and
                ' SFYL 200, an imbalance above 5 counts. A negative SFYL makes the limit negative,
                ' so any imbalance counts.
                If Math.Abs(ERROR_SFY0_S) > TOL_SFY * SFYL Then ''''tolleranza in SFY
                    SFYR = S.Slices(I).EiL - S.Slices(I).EiR + S.Slices(I).SFX
                    If Not DR_Side > 0 Then
                        ' On a left driving side, a slice with zero outgoing force moves MyIStart
                        ' to the slice after it.
                        If S.Slices(I).EiR = 0.0 And I < NConcs Then
                            MyIStart = I + 1
                        Else
                        End If

                    Else
                    End If
                End If
            Next

            If FLAG_RecalculateFS Then
                For I = MyIStart To MyIStop
                    SUMNEW_FS = SUMNEW_FS + NEW_FS(I)
                Next
                TryNewFSvalue = SUMNEW_FS / (MyIStop - MyIStart + 1)
            End If

        End Sub


        ''' <summary>
        ''' The result is compared in MP_CalculateN_Tbase with Sum_SFY to give each slice's vertical
        ''' imbalance.
        ''' </summary>
        Public Function SUM_BaseFY(ByRef N As Double, ByRef TB As Double, ByRef Ang As Double) As Double
            Return N * Math.Sin(Ang) + TB * Math.Cos(Ang)
        End Function

        ''' <summary>
        ''' Sums the vertical loads on a slice: UtF·cos(aT), weight scaled by (1 − Az), QsurY,
        ''' FsupY, the interslice shears, and minus UbF·cos(anDIR). The shears are weighted by the
        ''' slice's own DR_Side field, so 1 adds TR − TL and 0 drops both.
        ''' </summary>
        Public Function Sum_SFY(ByRef S As SlopeSlice, ByRef DR_Side As Integer) As Double
            Return S.UtF * Math.Cos(S.aT) + S.Wn * (1 - S.Az) + S.QsurY + S.FsupY - S.DR_Side * S.TL + S.DR_Side * S.TR - S.UbF * Math.Cos(S.anDIR)
        End Function

        ''' <summary>
        ''' Solves the base normal N and base shear tB from the given vertical and horizontal sums
        ''' and writes both onto S. It returns the available strength N·tan(FR) + c·L divided by
        ''' |tB|.
        ''' </summary>
        Public Function Slice_GenNormalAndBase(ByRef S As SlopeSlice, ByRef SUM_FY1 As Double, ByRef SUM_FX1 As Double) As Double
            Dim oldN As Double
            Dim oldTb As Double

            oldN = S.N
            oldTb = S.tB

            S.N = (SUM_FY1 - Math.Tan(S.anDIR) * SUM_FX1) / (Math.Cos(S.anDIR) + Math.Tan(S.anDIR) * Math.Sin(S.anDIR))
            S.tB = S.N * Math.Tan(S.anDIR) + SUM_FX1 / Math.Cos(S.anDIR)
            Dim FSTEMPANG As Double = (S.N * Math.Tan(S.FR) + S.c * S.L) / Math.Abs(S.tB)
            Return FSTEMPANG
        End Function

        ''' <summary>
        ''' Gives the lower bound for FS at a given λ: the largest slice MP_FSmin value, so 0.8, 1.1
        ''' and 0.95 give 1.1. FSstart starts at 0, so the result is never negative.
        ''' </summary>
        Public Function MP_FsMIN(ByRef S As SlidingSurface, ByRef LAMDA As Double) As Double
            Dim NConcs As Integer
            Dim I As Integer
            Dim FSstart As Double
            Dim FStemp As Double
            NConcs = S.Slices.GetUpperBound(0)
            For I = 0 To NConcs
                FStemp = S.Slices(I).MP_FSmin(LAMDA)
                FSstart = Math.Max(FSstart, FStemp)
            Next
            Return FSstart
        End Function

        ''' <summary>
        ''' Adds each slice's MP_CalculateMXslice result to its MFX, which MP_Lamda_EQ10 uses as
        ''' 2·MFX. The value accumulates, so a second call adds the term again.
        ''' </summary>
        Public Sub MP_CalculateMXwater(ByRef S As SlidingSurface)
            Dim I As Integer
            Dim NConcs As Integer
            NConcs = S.Slices.GetUpperBound(0)
            For I = 0 To NConcs
                Dim KK = S.Slices(I).MP_CalculateMXslice(S.Slices(I))
                S.Slices(I).MFX += KK
            Next
        End Sub

    End Class


End Module
