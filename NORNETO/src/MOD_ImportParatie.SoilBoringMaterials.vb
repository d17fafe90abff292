' Reads material and soil-layer records from an object array of text lines, each line a name
' followed by its values, into a Boring or into output arguments. The three RET_*PARAM functions
' split a line into its leading name and the value after it. WINPARA_Soil_ToBoring and
' WINPARA_RETmaterial call them line by line and act on the name. Soil lines fill layer iLayer of
' the Boring and append ids to inNAME. Material lines yield a unit-converted Young's modulus and a
' classification code.
Imports System.Math

Partial Module MOD_ImportParatie
    ''' <summary>
    ''' Splits a line at its first space: the text before it becomes the name written to INP, and
    ''' the text from there to the next space is returned, or to the line break when no space
    ''' follows. For "TopElevation 12.5" plus vbCrLf, the space is at 12, no later space exists and
    ''' the break is at 17, so INP is "TopElevation" and "12.5" is returned. A line with no space,
    ''' or whose value has neither a space nor a break after it, throws inside the Try, so "~" is
    ''' returned and INP is unchanged.
    ''' </summary>
    Public Function WINPARA_RET_layerPARAM(ByRef tempIN As String, ByRef INP As String) As String
        Dim valore As String = "~"
        Try

            Dim i As Integer = tempIN.IndexOf(" ")
            Dim Param As String = tempIN.Substring(0, i)

            i += 1
            Dim j As Integer = tempIN.IndexOf(" ", i)
            If j = -1 Then
                j = tempIN.IndexOf(vbCrLf, i)
            End If
            valore = tempIN.Substring(i, j - i)
            Select Case Param
                Case "Id"
                Case "ForceUnit"
                Case "ForceExponent"
                Case "LengthUnit"
                Case "LengthExponent"
                Case "Description"
                Case "Compressibility"
                Case "Classification"

                Case "GammaD"
                Case "GammaP"
                Case "GammaW"

                Case "Cohesion"
                Case "Ka"
                Case "K0"
                Case "Friction"
                Case "Kp"
                Case "OCR"
                Case "Delta"
                Case "DeltaSuFi"
                Case "K0_nc"
                Case "Permeability"
                Case "n"
                Case "EVC"
                Case "EUR"
                Case "CoefV"
                Case "Rvc"
                Case "CoefH"
                Case "Rappur"
                Case "Exp"
                Case "Pa"
                Case "WinkVc"
                Case "WinkUr"
                Case "Note"

                Case "Khc"
                Case "Khd"
                Case "nu"
                Case "A"
                Case "Dr"
                Case "FiCv"
                Case "UndCohesion"
                Case "UndFriction"
                Case "UndYoung"
                Case "UndWinkler"
                Case "bYoungUndrained"
                Case "FrictionPeak"
                Case "bBehaviour"
                Case "bLike51"
                Case "Nspt"
                Case "N60"
                Case "Diam50"
                Case "Qc"
                Case "SigmaVPrimo"
                Case "SigmaV"
                Case "PI"
            End Select

            ' A line starting with a space gives an empty name, so INP keeps the caller's value;
            ' callers preset it to a single space, which matches none of their cases.
            If Not Param = "" Then
                INP = Param
            End If

        Catch ex As Exception 'succede alla fine
        End Try

        Return valore
    End Function

    ''' <summary>
    ''' Fills layer iLayer of B from the lines in AO, and ConvL scales the top elevation. SNAME,
    ''' SoilKO and SoilOCR share one index, so a matched layer name gives B that same index for its
    ''' layer, Ko and OCR.
    ''' </summary>
    Public Sub WINPARA_Soil_ToBoring(ByRef AO As Object, ByRef B As Boring, ByRef MyName As String, ByVal MyUnitSystem As Integer, ByVal SNAME() As String, ByRef inNAME() As String, ByRef SoilKO() As Double, ByRef SoilOCR() As Double, iLayer As Integer, ConvL As Double)

        Dim Nar As Integer
        Dim j As Integer
        Dim i As Integer
        Dim Jsoil As Integer

        B.Name = MyName
        Dim tempIN, token As String

        Dim Param As String
        Param = " "
        Dim temp As String
        Dim Z As Integer

        Dim jbreak As Integer

        Dim ele As Double = 0
        Dim Hfal As Double = 0
        Dim Angolo As Double = 0
        Dim ConvLO As Double = 1
        Dim ConvLP As Double = 1

        Dim T0 As Double = 0
        Try
            ' AO is late bound and must support GetUpperBound and indexing; otherwise this throws
            ' and the outer Catch skips every line, leaving only the name and the final elevation
            ' copy.
            Nar = AO.getUpperbound(0)

            For i = 0 To Nar
                tempIN = tempIN & AO(i).ToString & vbCrLf
            Next
            For i = 0 To Nar
                ' Each line has its own Try, so a bad line is skipped and the remaining lines are
                ' still read.
                Try
                ' Reset before each parse so that a line the parser rejects leaves a single space,
                ' which matches no case below.
                Param = " "
                tempIN = AO(i).ToString & vbCrLf
                temp = WINPARA_RET_soilPARAM(tempIN, Param)
                Select Case Param
                    Case "TopElevation"
                        Dim value As Double
                        ' The string-to-Double conversion follows the current culture. A
                        ' non-numeric value throws, and only this line is then skipped.
                        value = temp
                        value *= ConvL
                        B.EL(iLayer) = value
                    Case "iDx"
                    Case "Id"
                        Try
                            ' GetUpperBound throws when inNAME is Nothing; Jsoil then becomes -1,
                            ' and the first id goes to index 0.
                            Jsoil = inNAME.GetUpperBound(0)
                        Catch ex As Exception
                            Jsoil = -1
                        End Try

                        Jsoil += 1
                        ' The parser strips quotes only from LayerId values, so the quotes around
                        ' an id are removed here.
                        temp = temp.Trim(Chr(34))
                        ReDim Preserve inNAME(Jsoil)
                        inNAME(Jsoil) = temp
                    Case "LayerId"

                        ' Index 0 of SNAME is never compared. The loop does not stop on a match,
                        ' so if several names match without regard to case, the last one sets the
                        ' layer fields.
                        For j = 1 To SNAME.GetUpperBound(0)
                            If Not SNAME(j) = "" Then
                                If SNAME(j).ToUpper = temp.ToUpper Then
                                    B.LayerName(iLayer) = temp
                                    B.Layers(iLayer) = j
                                    B.Ko(iLayer) = SoilKO(j)
                                    B.OCR(iLayer) = SoilOCR(j)
                                End If
                            End If

                        Next


                End Select
                Catch ex As Exception
                End Try
            Next

        Catch ex As Exception

        End Try


        Try
            ' The first layer's top elevation becomes the boring's Z and is also copied to EL(0);
            ' if EL(1) cannot be read, the error is ignored.
            B.Z = B.EL(1)
            B.EL(0) = B.Z
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Splits like WINPARA_RET_layerPARAM, except that a LayerId value also loses its surrounding
    ''' double quotes, so a quoted name is returned bare.
    ''' </summary>
    Public Function WINPARA_RET_soilPARAM(ByRef tempIN As String, ByRef INP As String) As String
        Dim valore As String = "~"
        Try

            Dim i As Integer = tempIN.IndexOf(" ")
            Dim Param As String = tempIN.Substring(0, i)

            i += 1
            Dim j As Integer = tempIN.IndexOf(" ", i)
            If j = -1 Then
                j = tempIN.IndexOf(vbCrLf, i)
            End If
            valore = tempIN.Substring(i, j - i)
            Select Case Param
                Case "Idx"
                Case "Topelevation"
                Case "Id"
                Case "LayerId"
                    valore = valore.Trim(Chr(34))
            End Select

            If Not Param = "" Then
                INP = Param
            End If

        Catch ex As Exception 'succede alla fine
        End Try

        Return valore
    End Function

    ''' <summary>
    ''' Reads a modulus into MyE and a classification into MyType; each keeps its incoming value
    ''' when its line is absent. There is no per-line Try, so the first line that throws, a
    ''' non-numeric value included, ends the loop and later lines are not read.
    ''' </summary>
    Public Sub WINPARA_RETmaterial(ByRef AO As Object, ByVal MyName As String, ByRef MyE As Double, ByRef MyType As Integer, ByVal MyUnitSystem As Integer)

        Dim Nar As Integer
        Dim j As Integer
        Dim i As Integer
        Dim Jmat As Integer

        Dim tempIN, token As String

        Dim Param As String
        Param = " "
        Dim temp As String
        Dim Z As Integer

        Dim jbreak As Integer

        Dim ele As Double = 0
        Dim Hfal As Double = 0
        Dim Angolo As Double = 0
        Dim ConvLO As Double = 1
        Dim ConvLP As Double = 1
        Dim beta2 As Double = 0

        Dim FF As Double = 1
        Dim DXX As Double = 1

        Try
            Nar = AO.getUpperbound(0)

            For i = 0 To Nar
                tempIN = tempIN & AO(i).ToString & vbCrLf
            Next

            For i = 0 To Nar
                Param = " "
                tempIN = AO(i).ToString & vbCrLf

                temp = WINPARA_RET_matPARAM(tempIN, Param)
                Select Case Param
                    Case "Id"
                    Case "YoungModulus"
                        Dim TUNIT As Double
                        Dim LUNIT As Double

                        ' The tokens are: name, value, force code, an ignored token, and length
                        ' code. Each token before the length code needs a space after it; the
                        ' length code may also end at the line break. Otherwise Substring gets a
                        ' negative length, the outer Catch ends the routine, and MyE keeps its
                        ' incoming value.
                        j = tempIN.IndexOf(" ", 0)
                        Jmat = j + 1

                        j = tempIN.IndexOf(" ", Jmat)
                        Jmat = j + 1

                        j = tempIN.IndexOf(" ", Jmat)

                        ' Jmat now points just past the value token, so this reads the third
                        ' token, the force code.
                        token = tempIN.Substring(Jmat, j - Jmat)
                        Dim forceKIND As Integer = CType(token, Integer)

                        Jmat += (token.Length + 1)

                        j = tempIN.IndexOf(" ", Jmat)
                        ' The fourth token is read only to step past it.
                        token = tempIN.Substring(Jmat, j - Jmat)

                        Jmat += (token.Length + 1)
                        j = tempIN.IndexOf(" ", Jmat)
                        If j = -1 Then
                            j = tempIN.IndexOf(vbCrLf, Jmat)
                        End If
                        token = tempIN.Substring(Jmat, j - Jmat)
                        Dim lengthKIND As Integer = CType(token, Integer)

                        FF = WINPARA_CONV("F", forceKIND, MyUnitSystem)
                        DXX = WINPARA_CONV("DX", lengthKIND, MyUnitSystem)

                        ' Unit system 1 uses the WINPARA_CONV factors as they are; system 2
                        ' further scales force by 1/1000 and length by 1/100.
                        Select Case MyUnitSystem
                            Case 1
                                'Inglese
                                TUNIT = 1
                                LUNIT = 1
                            Case 2
                                'Sisitema internazionale
                                TUNIT = 1 / 1000
                                LUNIT = 1 / 100
                        End Select

                        FF *= TUNIT
                        MyE = temp
                        ' Force is divided by the squared length factor: with both WINPARA_CONV
                        ' factors equal to 1 in system 2, a value of 30000 becomes 30000 × 0.001 /
                        ' 0.01², which is 300000, rounded to three decimals.
                        MyE = Math.Round(((MyE * FF) / ((LUNIT * DXX) ^ 2)), 3)
                        MyE = MyE
                    Case "Classification"
                        ' Implicit conversion to Integer; a non-numeric value throws and ends the
                        ' reading of all remaining lines.
                        MyType = temp
                    Case Else
                End Select
            Next

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Splits like WINPARA_RET_layerPARAM. On a YoungModulus line only the first number after the
    ''' name is returned, which is why WINPARA_RETmaterial parses the unit codes itself.
    ''' </summary>
    Public Function WINPARA_RET_matPARAM(ByRef tempIN As String, ByRef INP As String) As String
        Dim valore As String = "~"
        Try

            Dim i As Integer = tempIN.IndexOf(" ")
            Dim Param As String = tempIN.Substring(0, i)

            i += 1
            Dim j As Integer = tempIN.IndexOf(" ", i)
            If j = -1 Then
                j = tempIN.IndexOf(vbCrLf, i)
            End If
            valore = tempIN.Substring(i, j - i)
            Select Case Param
                Case "Id"
                Case "YoungModulus"
                Case "Classification"
            End Select

            If Not Param = "" Then
                INP = Param
            End If

        Catch ex As Exception 'succede alla fine
        End Try

        Return valore
    End Function

End Module
