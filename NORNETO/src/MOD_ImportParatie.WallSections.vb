' Reads one wall section from an array of text lines, each holding a property name, a space and a
' value, into a WINPARA_WallProp structure, then scales its dimensions into the requested unit
' system. WINPARA_RET_WALLSECTION passes each line to WINPARA_RET_propWALLSECTION, which returns
' the value text and hands the property name back through its ByRef argument. Unit factors are
' stored while lines are read and applied only once, after the loop. This means ForceUnit and
' LengthUnit lines may appear anywhere in the record. If no unit line is present, the factors stay
' at 1.0.
Imports CBIOS4NET
Imports System.Math

Partial Module MOD_ImportParatie
#Region "IL"
    ''' <summary>
    ''' WIN_W is filled in place, so any field with no matching line keeps its incoming value, and
    ''' the length fields are still scaled afterwards.
    ''' </summary>
    Sub WINPARA_RET_WALLSECTION(ByRef AO As Object, ByVal MyName As String, ByRef WIN_W As WINPARA_WallProp, ByVal MyUnitSystem As Integer)
        Dim I As Integer
        Dim ik As Integer
        Dim N As Integer
        Dim tempIN As String
        Dim propname As String = " "
        Dim propVal As String
        Dim FU As Integer
        Dim LU As Integer
        Dim Maxima As Double = 0.0
        Dim Minima As Double = 0.0
        Dim Mean As Double = 0.0
        Dim Step1 As Double = 1.0
        Dim StepF As Double = 1.0
        Dim CONV_FL As Double = 0.0 'ex. 3 = milimetrii la N/cm2
        Dim FconvDX As Double = 1.0
        Dim FconvF As Double = 1.0
        Dim FconvQ As Double = 1.0
        Dim FconvL As Double = 1.0
        ' A line whose value fails to convert is skipped, and the other lines are still read,
        ' converted and rounded.
        Try

            ' AO is late bound, so only its run-time type decides whether this call works. An
            ' empty array gives -1, and both loops are skipped.
            N = AO.getUpperbound(0)

            For I = 0 To N
                tempIN = tempIN + AO(I).ToString + vbCrLf
            Next I

            'determine individual functions
            For I = 0 To N
                ' Resetting the name to a value that matches no Case stops a line that fails to
                ' parse from reusing the previous line's property name.
                propname = " "
                ' The appended line break lets the parser find the end of a value that has no
                ' trailing space.
                tempIN = AO(I).ToString + vbCrLf
                propVal = WINPARA_RET_propWALLSECTION(tempIN, propname)

                Try
                Select Case propname

                    Case "Id"
                        WIN_W.Id = propVal
                    Case "ForceUnit"
                        WIN_W.ForceUnit = CInt(propVal)
                        FU = CInt(propVal)
                        FconvF = WINPARA_CONV("F", FU, MyUnitSystem)
                        FconvQ = WINPARA_CONV("GF", FU, MyUnitSystem) 'q
                    Case "ForceExponent"
                        WIN_W.ForceExponent = CInt(propVal)
                    Case "LengthUnit"
                        WIN_W.LengthUnit = CInt(propVal)
                        LU = CInt(propVal)
                        FconvDX = WINPARA_CONV("DX", LU, MyUnitSystem)
                        FconvL = WINPARA_CONV("L", LU, MyUnitSystem)
                    Case "LengthExponent"
                        WIN_W.LengthExponent = CInt(propVal)
                    Case "Type"
                        WIN_W.Type = CInt(propVal)
                    Case "Thickness" 'Double
                        WIN_W.Thickness = Double.Parse(propVal, Globalization.CultureInfo.InvariantCulture)
                    Case "PileDiameter"
                        WIN_W.PileDiameter = Double.Parse(propVal, Globalization.CultureInfo.InvariantCulture)
                    Case "PileStep" 'Double
                        WIN_W.PileStep = Double.Parse(propVal, Globalization.CultureInfo.InvariantCulture)
                    Case "Inertia" 'Double
                        WIN_W.Inertia = Double.Parse(propVal, Globalization.CultureInfo.InvariantCulture)
                    Case "Diameter" 'Double
                        WIN_W.Diameter = Double.Parse(propVal, Globalization.CultureInfo.InvariantCulture)
                    Case "MaterialName" 'String
                        WIN_W.MaterialName = propVal
                    Case "MaterialOuterPileName" 'String
                        WIN_W.MaterialOuterPileName = propVal
                    Case "HomegeneizeToOuterPileMaterial" 'Integer
                        WIN_W.HomegeneizeToOuterPileMaterial = CInt(propVal)
                    Case "Description"
                        WIN_W.Description = propVal
                End Select
                Catch ex As Exception
                End Try
            Next I

            ' In Visual Basic, a Nothing string also compares equal to "", so a record with no
            ' Description line also gets "None".
            If WIN_W.Description = "" Then
                WIN_W.Description = "None"
            End If

            ' Thickness keeps 7 decimals, while the other lengths keep 3. For example, a Thickness
            ' of 0.6 with FconvL = 100 becomes 60.
            WIN_W.Thickness = Round(WIN_W.Thickness * FconvL, 7)
            WIN_W.PileDiameter = Round(WIN_W.PileDiameter * FconvL, 3)
            WIN_W.Diameter = Round(WIN_W.Diameter * FconvL, 3)
            WIN_W.PileStep = Round(WIN_W.PileStep * FconvL, 3)
            ' Inertia has length to the fourth power, so its factor is raised to 4. For example,
            ' FconvDX = 10 multiplies it by 10000 before rounding to 4 decimals.
            WIN_W.Inertia = Round(WIN_W.Inertia * FconvDX ^ 4, 4)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' If anything fails, the function returns "~" and leaves INP unchanged. For example,
    ''' "Thickness 0.6" followed by a line break gives the name "Thickness" and the value "0.6".
    ''' </summary>
    Function WINPARA_RET_propWALLSECTION(ByRef tempIN As String, ByRef INP As String) As String
        WINPARA_RET_propWALLSECTION = "~"

        Try

            Dim IdexNP As Integer
            Dim indexSP As Integer
            Dim propname As String
            Dim propVal As String

            ' A line with no space makes Substring(0, -1) throw, and the outer Catch ends the
            ' parse.
            IdexNP = tempIN.IndexOf(" ")
            propname = tempIN.Substring(0, IdexNP)

            indexSP = IdexNP + 1
            IdexNP = tempIN.IndexOf(" ", indexSP)
            ' When the value is the last token, the line break marks where it ends.
            If IdexNP = -1 Then IdexNP = tempIN.IndexOf(vbCrLf, indexSP)
            propVal = tempIN.Substring(indexSP, IdexNP - indexSP)
            WINPARA_RET_propWALLSECTION = propVal

            Select Case propname

                Case "Id"
                    ' Id, MaterialName, MaterialOuterPileName and Description have their
                    ' surrounding double quotes trimmed. The other properties are returned as raw
                    ' text.
                    WINPARA_RET_propWALLSECTION = propVal.Trim(Chr(34)) '8letters
                Case "ForceUnit"
                Case "ForceExponent"
                Case "LengthUnit"
                Case "LengthExponent"
                Case "Type"
                Case "Thickness" 'Double
                Case "PileDiameter"
                Case "PileStep" 'Double
                Case "Inertia" 'Double
                Case "Diameter" 'Double
                Case "MaterialName" 'String
                    WINPARA_RET_propWALLSECTION = propVal.Trim(Chr(34)) '8letters
                Case "MaterialOuterPileName" 'String
                    WINPARA_RET_propWALLSECTION = propVal.Trim(Chr(34)) '8letters
                Case "HomegeneizeToOuterPileMaterial" 'Integer
                Case "Description"
                    ' Description is read again, this time up to the line break, so that spaces
                    ' inside it are kept. For example, the value "Sheet pile wall" in quotes gives
                    ' Sheet pile wall.
                    IdexNP = tempIN.IndexOf(vbCrLf, indexSP)
                    propVal = tempIN.Substring(indexSP, IdexNP - indexSP)
                    WINPARA_RET_propWALLSECTION = propVal.Trim(Chr(34)) '8letters
            End Select


            ' A line starting with a space yields an empty name, so INP keeps whatever the caller
            ' passed in.
            If propname <> "" Then INP = propname


        Catch ex As Exception

        End Try

    End Function
#End Region
End Module
