' Converts one soil layer, given as a list of text lines, into a Soil record, then rescales its
' values into the target unit system. WINPARA_Layer_ToSoil walks the lines in order and lets
' WINPARA_RET_layerPARAM split each one into a key and a value. It stores each value in S, in
' local conversion factors or in the caller's ByRef outputs. Several keys read fields that earlier
' keys set, so the line order in AO changes the result. After the loop, the factors from the
' ForceUnit and LengthUnit lines are applied, and missing earth-pressure coefficients are filled
' from Rankine formulas.
Partial Module MOD_ImportParatie

    ''' <summary>
    ''' Fills S from the lines in AO and also returns SoilKO, SoilOCR1 and gammaW through ByRef
    ''' parameters. The unit factors start at 1.0, so a layer with no unit lines is only rounded,
    ''' not rescaled.
    ''' </summary>
    Public Sub WINPARA_Layer_ToSoil(ByRef AO As Object, ByRef S As Soil, ByRef MyName As String, ByVal MyUnitSystem As Integer, ByRef SoilKO As Double, ByRef SoilOCR1 As Double, ByRef gammaW As Double)

        Dim sParam As String = " ", lcUnit As Integer, fcUnit As Integer
        Dim i As Integer, sComment As String, VV As String
        Dim KoForeign As Double, EuForeign As Double
        Dim fcExponent As Double = 0.0, lcExponent As Double = 0.0, OCRForeign As Double = 1.0, gForeign As Double = 1.0
        Dim FiCvForeign As Double = 0.0, nForeign As Double = 0.0, FGKp As Double = 1.0, FGKa As Double = 1.0
        Dim KhForeign As Double = 1.0, KvForeign As Double = 1.0

        Dim FlagEP As Boolean = False, FlagES As Boolean = False

        S.Name = MyName

        ResetSoilTestParameters(S)


        ' A line whose value fails to convert is skipped, and the other lines are still read and
        ' converted.
        Try

            ' AO is late-bound and is indexed from 0 up to its first-dimension upper bound.
            Dim i1 As Integer = AO.getUpperbound(0)
            For i = 0 To i1
                sComment = sComment & AO(i).ToString & Chr(13) & Chr(10)
            Next

            ' Kwu is cleared and Kx gets a small default here, so a layer with no Permeability
            ' line still passes a nonzero Kx through the scaling at the end.
            S.Kwu = 0.0
            S.Kx = 0.0000001

            For i = 0 To i1

                sParam = " "
                ' Only the current line is passed to the parser, so the text built by the previous
                ' loop does not reach it.
                sComment = AO(i).ToString & Chr(13) & Chr(10)
                ' sParam is reset to a blank before each call, and the key it holds afterwards
                ' selects the Case below.
                VV = WINPARA_RET_layerPARAM(sComment, sParam)

                ' If a value fails to convert, only the rest of that Case is skipped. For Ka and
                ' Kp the flag is set before the conversion, so it stays set even when the
                ' conversion fails.
                Try
                Select Case sParam


                    Case "Id"
                        S.Name = MyName
                        Dim rc1 As Integer
                        Dim rc2 As Integer
                        Dim rc3 As Integer

                        ' Random.Next excludes its upper bound, so red falls in 100 to 224, green
                        ' in 75 to 199 and blue in 50 to 99.
                        rc1 = oRand.Next(100, 225)
                        rc2 = oRand.Next(75, 200)
                        rc3 = oRand.Next(50, 100)

                        S.Color = System.Drawing.Color.FromArgb(&HFF, rc1, rc2, rc3)

                    Case "ForceUnit"
                        fcUnit = CInt(VV)
                        ' The factors are only stored here. They are applied after the loop, and
                        ' also by UndYoung if that line comes after this one.
                        FGKp = WINPARA_CONV("F", fcUnit, MyUnitSystem)
                        FGKa = WINPARA_CONV("GF", fcUnit, MyUnitSystem)

                    Case "ForceExponent"

                        fcExponent = CDbl(VV)

                    Case "LengthUnit"

                        lcUnit = CInt(VV)
                        KhForeign = WINPARA_CONV("L", lcUnit, MyUnitSystem)
                        KvForeign = WINPARA_CONV("DX", lcUnit, MyUnitSystem)

                    Case "LengthExponent"

                        lcExponent = CDbl(VV)

                    Case "Description"


                    Case "Compressibility"

                        ' S.Model set here decides whether the later EVC, EUR, Rvc and Rappur
                        ' lines are kept, so Compressibility must come before them.
                        Select Case VV
                            Case "0"
                                S.Model = SModel.solo_coesivo
                                S.SpringType = SprType.solo_coesivo
                            Case "1"
                                S.Model = SModel.solo_incoerente
                                S.SpringType = SprType.solo_incoerente
                            Case "2"
                                S.Model = SModel.Thrust
                                S.SpringType = SprType.Thrust
                        End Select

                    Case "Classification"

                        ' All type flags are cleared first, so only the branch taken below decides
                        ' the layer type.
                        S.IsSand = False
                        S.IsClay = False
                        S.IsRock = False
                        S.IsSilt = False
                        S.IsDrained = True
                        S.IsUndrained = False

                        Select Case VV
                            Case "3"
                                S.IsClay = True


                                ' Clay defaults to undrained here. A later bBehaviour line can
                                ' switch it back to drained.
                                S.IsDrained = False
                                S.IsUndrained = True


                            Case "11"
                                S.IsSilt = True
                                S.IsDrained = True

                            Case "2" Or "1"

                                S.IsSand = True
                                S.IsDrained = True
                            Case Else
                                S.IsSand = True
                                S.IsDrained = True

                        End Select


                    Case "GammaD"

                        S.gd = CDbl(VV)

                    Case "GammaP"

                        S.gt = CDbl(VV)

                    Case "GammaW"

                        gammaW = CDbl(VV)

                        ' gammaW is added to whatever S.gt holds at this point. GammaP must
                        ' therefore come first, or its own assignment replaces the sum.
                        S.gt = S.gt + gammaW

                    Case "Cohesion"

                        S.c = CDbl(VV)

                    Case "Ka"
                        FlagEP = True
                        S.KaCV = CDbl(VV)
                        S.KaP = CDbl(VV)

                    Case "Kap"

                        S.KaP = CDbl(VV)

                    Case "K0"

                        ' An empty K0 leaves KoForeign at zero, which triggers the fallback to
                        ' S.KoNC after the loop.
                        If VV <> "" Then
                            KoForeign = CDbl(VV)
                            S.KoNC = CDbl(VV)
                            SoilKO = CDbl(VV)
                        End If

                    Case "Friction"

                        S.FR = CDbl(VV)
                        S.FRcv = S.FR
                        S.FRpeak = S.FR
                        nForeign = S.FR

                    Case "Kp"
                        FlagES = True
                        S.KpCV = CDbl(VV)
                        S.KpP = CDbl(VV)

                    Case "Kpp"

                        S.KpP = CDbl(VV)


                    Case "OCR"

                        OCRForeign = CDbl(VV)
                        SoilOCR1 = OCRForeign
                        ' OCR values below 1 are raised to 1 for S only. For example, 0.8 gives
                        ' S.OCR = 1.0 while SoilOCR1 keeps 0.8.
                        S.OCR = Math.Max(1.0, SoilOCR1)

                    Case "Delta"


                    Case "DeltaSuFi"


                    Case "K0_nc"


                        ' SoilKO takes this value only when S.KoNC is already nonzero. S.KoNC
                        ' itself is replaced unless the value is empty or "0".
                        If Not S.KoNC = 0.0 AndAlso VV <> "" Then
                            SoilKO = CDbl(VV)
                        End If
                        If VV <> "" And VV <> "0" Then
                            S.KoNC = CDbl(VV)
                        End If


                    Case "Permeability"

                        S.Kx = CDbl(VV)
                        S.Kz = CDbl(VV)

                    Case "n"
                        S.nOCR = CDbl(VV)

                    Case "EVC"

                        If S.Model = SModel.solo_coesivo Then
                            S.E = CDbl(VV)
                        End If

                    Case "EUR"

                        If S.Model = SModel.solo_coesivo Then
                            S.Eur = CDbl(VV)
                        End If

                    Case "CoefV"


                        S.Coefv = CDbl(VV)

                    Case "Rvc"

                        If S.Model = SModel.solo_incoerente Then
                            S.E = CDbl(VV)
                        End If

                    Case "CoefH"

                        S.Coefh = CDbl(VV)

                    Case "Rappur"

                        gForeign = CDbl(VV)

                        If S.Model = SModel.solo_incoerente Then
                            ' Eur is derived from the E already read through Rvc, so Rvc must come
                            ' before Rappur. gForeign is also used later by UndWinkler.
                            S.Eur = S.E * gForeign
                        End If

                    Case "Exp"

                        S.m = CDbl(VV)

                    Case "Pa"

                        S.Pref = CDbl(VV)

                    Case "WinkVc"

                        S.f = CDbl(VV)

                    Case "WinkUr"

                        S.kur = CDbl(VV)

                    Case "Note"


                    Case "Khc"


                    Case "Khd"


                    Case "nu"


                    Case "A"


                    Case "Dr"
                        Try
                            S.DR = CDbl(VV)


                        Catch ex As Exception
                            ' A Dr value that cannot be converted is stored as -1 instead of
                            ' leaving the previous value.
                            S.DR = -1
                        End Try


                    Case "FiCv"

                        FiCvForeign = CDbl(VV)

                        If S.IsClay = False Then
                            S.FRcv = CDbl(VV)
                            ' yAngle is the gap between the FiCv value and the Friction already
                            ' read. For example, FiCv 30 after Friction 34 gives -4.
                            S.yAngle = CDbl(VV) - S.FR
                        End If


                    Case "UndCohesion"

                        S.Su = CDbl(VV)

                    Case "UndFriction"

                        If S.IsClay = True Then
                            S.FR = CDbl(VV)
                        End If


                    Case "UndYoung"

                        If S.IsClay = True Then
                            EuForeign = CDbl(VV)
                            ' The factors in effect at this moment are used, so ForceUnit and
                            ' LengthUnit must come before UndYoung. The result is later copied to
                            ' S.Eu without further scaling or rounding.
                            EuForeign = EuForeign * FGKp / (KhForeign ^ 2)
                        End If


                    Case "Kwu"

                        S.Kwu = CDbl(VV)

                    Case "UndWinkler"

                        If S.IsClay = True Then
                            S.f = CDbl(VV)
                            S.kur = CDbl(VV) * gForeign
                        End If

                    Case "bYoungUndrained"
                        If S.IsClay = True Then
                            VV = VV
                        End If

                    Case "FrictionPeak"
                        VV = VV

                        If S.IsClay = True Then
                            S.FRpeak = CDbl(VV)
                            S.yAngle = S.FRpeak - S.FR
                        End If

                    Case "bBehaviour"
                        ' For non-clay layers the value is ignored and the layer is always marked
                        ' drained.
                        If S.IsClay = True Then
                            Select Case VV
                                Case "0"
                                    S.IsDrained = True
                                    S.IsUndrained = False
                                Case "1"
                                    S.IsDrained = False
                                    S.IsUndrained = True
                            End Select
                        Else
                            S.IsDrained = True
                            S.IsUndrained = False
                        End If

                    Case "bLike51"


                    Case "Nspt"

                        S.nSPT = CDbl(VV)

                    Case "N60"

                        S.N60 = CDbl(VV)

                    Case "Diam50"

                        S.D50 = CDbl(VV)

                    Case "Qc"

                        S.qC = CDbl(VV)

                    Case "SigmaVPrimo"

                        S.SVeff = CDbl(VV)

                    Case "SigmaV"

                        S.SVtot = CDbl(VV)

                    Case "PI"

                        S.PIindex = CDbl(VV)

                End Select
                Catch ex As Exception
                End Try

                ' These fixed values are rewritten after every line, so the layer always ends with
                ' them, whatever the input holds.
                S.UseInVariation = True
                S.v = 0.35
                S.vur = 0.15


                VV = VV
            Next

            ' When no K0 value was read, the caller receives the normal-consolidation coefficient
            ' instead.
            If KoForeign = 0.0 Then SoilKO = S.KoNC

            S.Eu = EuForeign
            ' Unit weights are scaled by FGKa / KhForeign^3 and rounded to 3 decimals. With both
            ' factors equal to 1, 17.6543 becomes 17.654.
            S.gd = Math.Round(S.gd * FGKa / KhForeign ^ 3, 3)
            S.gt = Math.Round(S.gt * FGKa / KhForeign ^ 3, 3)
            gammaW = Math.Round(gammaW * FGKa / KhForeign ^ 3, 3)
            S.Kx = Math.Round(S.Kx * KhForeign, 12)
            ' Kz is copied from the already converted Kx, so both permeabilities end up equal.
            S.Kz = Math.Round(S.Kx, 12)
            S.Su = Math.Round(S.Su * FGKa / KhForeign ^ 2, 3)
            S.c = Math.Round(S.c * FGKa / KhForeign ^ 2, 3)
            S.E = Math.Round(S.E * FGKp / KhForeign ^ 2, 3)
            S.Eur = Math.Round(S.Eur * FGKp / KhForeign ^ 2, 3)
            S.f = Math.Round(S.f * FGKp / KhForeign ^ 3, 3)
            S.kur = Math.Round(S.kur * FGKp / KhForeign ^ 3, 3)
            S.Kwu = Math.Round(S.Kwu * FGKp / KhForeign ^ 3, 3)

            ' Rankine Ka from the friction angle is used only when no Ka line was read and both
            ' coefficients are still zero.
            If FlagEP = False Then
                If S.KaP = 0.0 And S.KaCV = 0.0 Then
                    S.KaP = Rankine_Ka(S.FR)
                    S.KaCV = S.KaP
                End If
                S.UseParatieResistance = True
            Else
                S.UseParatieResistance = False
            End If

            ' For non-clay layers the peak coefficients are replaced by the constant-volume ones,
            ' so Kap and Kpp lines only survive for clay.
            If S.IsClay = False Then
                S.KpP = S.KpCV
                S.KaP = S.KaCV
            End If

            ' This block runs after the Ka block, so the UseParatieResistance value it sets is the
            ' one kept.
            If FlagES = False Then
                If S.KpP = 0.0 And S.KpCV = 0.0 Then
                    S.KpP = Rankine_Kp(S.FR)
                    S.KpCV = S.KpP
                End If
                S.UseParatieResistance = True
            Else
                S.UseParatieResistance = False
            End If

            ' Pref is scaled by the same factor as the moduli but is not rounded.
            S.Pref *= (FGKp / KhForeign ^ 2)

        Catch ex As Exception



        End Try


    End Sub

End Module
