' Reads keyword-value text lines with a wall stage's seismic and solver settings and writes them
' into the Stage, Wall and DesignSection structures passed by reference. WINPARA_getEQK first
' resets the stage's earthquake flags. It then passes each line to WINPARA_RET_eqkPARAM, which
' splits off the keyword and its first value, and applies the value only when the keyword's left-
' or right-wall form matches IsLeftWallB. WINPARA_SetSOLVER reads lines the same way through
' WINPARA_RET_solverPARAM, scales the mesh density by the length factor, and derives the wall's
' node count once all lines are read.
Partial Module MOD_ImportParatie


    ''' <summary>
    ''' Getting the earthquake block
    ''' </summary>
    ''' <param name="AO">The string array to be analyzed</param>
    ''' <param name="MyU">Reference unti system</param>
    Public Sub WINPARA_getEQK(ByRef AO As Object, ByRef ST As ModMain.Stage, ByRef MyW As ModMain.Wall, ByVal DR_Side As Integer, ByRef IsLeftWallB As Boolean, ByRef MyU As Integer)

        Dim i As Integer
        Dim End_Riga As Integer
        Dim tempIN As String
        Dim myKeyWord As String = " "
        Dim myOutVal As String
        Dim RealNumber As Double
        ' A line that fails, including a value that will not convert to a number, is skipped, and
        ' the later lines are still applied.
        Try

            ' AO is late-bound, so an empty array gives -1 and the loop is skipped. Nothing throws
            ' here into the outer Catch before the defaults below are written.
            End_Riga = AO.getUpperbound(0)

            ' Defaults are set before parsing, so a stage that lists no earthquake keywords for
            ' this wall ends with seismic use off and EQ_B at 0.75.
            ST.EQ_Use = False
            ST.EQ_B = 0.75
            ST.EQ_UseCodeAx = False
            ST.EQ_UseCustomHwall = False
            ST.EQ_UseWallInertia = False
            ST.EQ_Hexc = False
            ST.EQ_WallIsRigid = False

            For i = 0 To End_Riga

                ' Reset on every pass because the helper leaves the keyword unchanged when it
                ' cannot split a line. " " then matches no case, so the previous line's keyword is
                ' not applied again.
                myKeyWord = " "

                ' The appended CRLF lets the helper find the end of a value that is the last token
                ' on the line.
                tempIN = (AO(i)).ToString & vbCrLf
                Try
                myOutVal = WINPARA_RET_eqkPARAM(tempIN, myKeyWord)

                Select Case myKeyWord

                    ' Keywords with empty branches are recognised and ignored.
                    Case "IdxLC"

                    ' Only "1" switches seismic use on; any other value leaves the false default
                    ' in place.
                    Case "SismaLW"
                        If IsLeftWallB Then
                            If myOutVal = "1" Then ST.EQ_Use = True
                        End If
                    Case "SismaRW"
                        If IsLeftWallB = False Then
                            If myOutVal = "1" Then ST.EQ_Use = True
                        End If
                    ' Values are assigned from text by implicit conversion, so a value that does
                    ' not fit the field's type throws and the line is skipped.
                    Case "KFlag"
                        If IsLeftWallB Then
                            ST.EQ_kFlag = myOutVal
                        End If
                    Case "KFlagRW"
                        If IsLeftWallB = False Then
                            ST.EQ_kFlag = myOutVal
                        End If
                    Case "Ru_LW"
                        If IsLeftWallB Then
                            ST.EQ_Ru = myOutVal
                        End If
                    Case "Ru_RW"
                        If IsLeftWallB = False Then
                            ST.EQ_Ru = myOutVal
                        End If
                    Case "ah"

                    Case "CatSoil"

                    Case "FactorR"

                    ' Math.Abs discards the sign, so DR_Side affects only the magnitude: Kh 0.15
                    ' with DR_Side 1 or -1 gives 0.15 either way. Reading Kh also selects method 6
                    ' and clears the rigid-wall flag.
                    Case "Kh"
                        ST.EQ_ax = myOutVal
                        ST.EQ_ax = Math.Abs(ST.EQ_ax * (-1 * DR_Side))
                        ST.EQ_Method = 6
                        ST.EQ_WallIsRigid = False

                    ' Kv has no wall-side test and applies to either wall.
                    Case "Kv"
                        ST.EQ_ay = myOutVal

                    Case "KvDH_LW"

                    Case "KvRW"

                    Case "KvDH_RW"

                    Case "ZS_LW"

                    Case "ZS_RW"

                    Case "BetaUH_LW"

                    Case "BetaDH_LW"

                    ' The friction value is stored as a percentage, so 0.5 becomes 50. A zero or
                    ' empty value leaves the wall unchanged, and a non-numeric one throws so the
                    ' line is skipped.
                    Case "DeltaUH_LW"
                        If myOutVal <> "" And IsLeftWallB = True Then
                            RealNumber = myOutVal
                            If RealNumber <> 0 Then
                                MyW.DFRP = Math.Abs(RealNumber * 100)
                                MyW.DFrictionType = 1
                                ST.UseWallFRA = True
                            End If
                        End If

                    ' Writes the same DFRP field as the DeltaUH case, so when both are non-zero
                    ' the later line's value is kept. This case sets UseWallFRP rather than
                    ' UseWallFRA.
                    Case "DeltaDH_LW"
                        If myOutVal <> "" And IsLeftWallB = True Then
                            RealNumber = myOutVal
                            If RealNumber <> 0 Then
                                MyW.DFRP = Math.Abs(RealNumber * 100)
                                MyW.DFrictionType = 1
                                ST.UseWallFRP = True
                            End If
                        End If
                    Case "BetaUH_RW"

                    Case "BetaDH_RW"

                    ' Right-wall counterparts of the two cases above, with the same percentage
                    ' conversion.
                    Case "DeltaUH_RW"
                        If myOutVal <> "" And IsLeftWallB = False Then
                            RealNumber = myOutVal
                            If RealNumber <> 0 Then
                                MyW.DFRP = Math.Abs(RealNumber * 100)
                                MyW.DFrictionType = 1
                                ST.UseWallFRA = True
                            End If
                        End If
                    Case "DeltaDH_RW"
                        If myOutVal <> "" And IsLeftWallB = False Then
                            RealNumber = myOutVal
                            If RealNumber <> 0 Then
                                MyW.DFRP = Math.Abs(RealNumber * 100)
                                MyW.DFrictionType = 1
                                ST.UseWallFRP = True
                            End If
                        End If

                    ' Bottom and top value-elevation pairs come from the LW keywords for the left
                    ' wall and from the RW keywords for the right wall.
                    Case "BottomValueLW"
                        If IsLeftWallB Then
                            ST.EQ_Ubot = myOutVal
                        End If
                    Case "BottomElevationLW"
                        If IsLeftWallB Then
                            ST.EQ_Zbot = myOutVal
                        End If
                    Case "TopValueLW"
                        If IsLeftWallB Then
                            ST.EQ_Utop = myOutVal
                        End If

                    Case "TopElevationLW"
                        If IsLeftWallB Then
                            ST.EQ_Ztop = myOutVal
                        End If

                    Case "BottomValueRW"
                        If IsLeftWallB = False Then
                            ST.EQ_Ubot = myOutVal
                        End If
                    Case "BottomElevationRW"
                        If IsLeftWallB = False Then
                            ST.EQ_Zbot = myOutVal
                        End If
                    Case "TopValueRW"
                        If IsLeftWallB = False Then
                            ST.EQ_Utop = myOutVal
                        End If
                    Case "TopElevationRW"
                        If IsLeftWallB = False Then
                            ST.EQ_Ztop = myOutVal
                        End If

                    Case "IDSoilBehavior"

                    Case "SoilBehavior"

                    Case "Gamma"


                End Select
                Catch ex As Exception
                End Try
            Next


        Catch ex As Exception

        End Try


    End Sub


    ''' <summary>
    ''' Splits one line into a keyword, returned through INP, and the text between the first and
    ''' second space, with surrounding double quotes removed. When there is no second space, the
    ''' value runs to the line break instead. For example, "Kh 0.15" plus CRLF gives INP "Kh" and
    ''' value "0.15", while "Kh " plus CRLF gives an empty value. A line with no space makes
    ''' Substring throw, so "~" is returned. The Select Case has only empty branches and changes
    ''' nothing.
    ''' </summary>
    Public Function WINPARA_RET_eqkPARAM(ByRef tempIN As String, ByRef INP As String) As String

        Dim STRING01 As String
        Dim j As Integer
        Dim indexIn As Integer, indexOut As Integer
        Dim TempOut As String = "~"
        Try

            indexIn = tempIN.IndexOf(" ")
            STRING01 = tempIN.Substring(0, indexIn)
            indexIn = indexIn + 1
            indexOut = tempIN.IndexOf(" ", indexIn)

            ' Without a second space, the value ends at the CRLF that the callers append to every
            ' line.
            If indexOut = -1 Then
                indexOut = tempIN.IndexOf(vbCrLf, indexIn)
            End If

            TempOut = tempIN.Substring(indexIn, (indexOut - indexIn))

            Select Case STRING01
                Case "IdxLC"

                Case "SismaLW"
                Case "SismaRW"

                Case "KFlag"
                Case "KFlagRW"

                Case "Ru_LW"

                Case "Ru_RW"

                Case "ah"

                Case "CatSoil"

                Case "FactorR"

                Case "Kh"

                Case "Kv"

                Case "KvDH_LW"

                Case "KvRW"

                Case "KvDH_RW"

                Case "ZS_LW"

                Case "ZS_RW"

                Case "BetaUH_LW"

                Case "BetaDH_LW"

                Case "DeltaUH_LW"

                Case "DeltaDH_LW"

                Case "BetaUH_RW"

                Case "BetaDH_RW"

                Case "DeltaUH_RW"

                Case "DeltaDH_RW"

                Case "BottomValueLW"

                Case "BottomElevationLW"

                Case "TopValueLW"

                Case "TopElevationLW"

                Case "BottomValueRW"

                Case "BottomElevationRW"

                Case "TopValueRW"

                Case "TopElevationRW"

                Case "IDSoilBehavior"
                Case "SoilBehavior"

                Case "Gamma"


            End Select

            ' INP is set only after both substrings succeed, so a failed parse leaves the caller's
            ' keyword as it was.
            INP = STRING01
            TempOut = TempOut.Trim(""""c)

        Catch ex As Exception

        End Try

        Return TempOut

    End Function

    ''' <summary>
    ''' Set Solver parameters ie:mesh
    ''' </summary>
    ''' <param name="AO">string array to be analyzed</param>
    ''' <param name="ConvF">convertion factor forces</param>
    ''' <param name="ConvL">convertion fiactor Lengths</param>
    Public Sub WINPARA_SetSOLVER(ByRef AO As Object, ByRef MyW As ModMain.Wall, ByRef MyUnitSystem As Integer, ByVal ConvF As Double, ByVal ConvL As Double, ByRef DS As MOD_DesignSections.DesignSection)
        Dim i As Integer, j As Integer, End_Riga As Integer, indexIn As Integer, indexOut As Integer, indexCurr As Integer
        Dim tempIN, tempOut, ParameterReference, Voce, Voce1, Voce2 As String
        Dim tempCat As String
        Dim myKeyWord As String = " "
        Dim myOutVal As String
        Dim RealNumber As Double
        Dim Zb_LW As Double, icol_translate As Integer, nNodes As Integer, typeCatalog As Integer, iridx As Integer, maxN As Integer
        Dim b_InCatalog As Boolean = False, isDataforSteel As Boolean = False

        ' campi solver
        Dim myConstrain As Double, myservProp As Double, mygamCls As Double
        Dim s2307, s2KhZ, meshDensity, myMax As Double
        Dim ik As Integer
        Dim k12, te1, te2, tclay As Double
        Dim nr1, nr2, ncol, IcolSkenk As Integer
        Dim stressCheck As Boolean

        Dim myDepth, UW As Double
        'dichiarazione per custom pressure envelope
        Dim EnvelopeOFP As ModMain.CustomPressureEnvelope
        Dim Layer As Integer, LayDiff As Integer, totnLayer As Integer

        ' Both envelope arrays have upper bound 1, giving two entries each.
        EnvelopeOFP.Y = New Double(1) {}
        EnvelopeOFP.P = New Double(1) {}

        ' A line that fails to parse is skipped, and the later lines are still read.
        Try

            End_Riga = AO.getUpperbound(0)

            For i = 0 To End_Riga
                myKeyWord = " "
                tempIN = (AO(i)).ToString & vbCrLf
                Try
                myOutVal = WINPARA_RET_solverPARAM(tempIN, myKeyWord)
                ' Only MeshDensity, MaxIterations and CheckESP change anything;
                ' CoupledStressApproach is read and ignored.
                Select Case myKeyWord
                    Case "MeshDensity"
                        ' Converted implicitly from text. If the conversion fails, the line is
                        ' skipped and meshDensity keeps any earlier value.
                        meshDensity = myOutVal
                        ' Scaled by the length conversion factor before the other tokens are read,
                        ' so both DELTA and Nd use the converted value.
                        meshDensity = meshDensity * ConvL
                        ' Skips "keyword value " on the assumption of exactly one space after
                        ' each, landing on the third token. For "MeshDensity 0.5 3 a 7 " that is
                        ' 11+3+2=16, the start of "3". The third token goes to icol_translate, the
                        ' fourth is skipped and the fifth goes to iridx. Each token must be
                        ' followed by a space; otherwise Substring gets a negative length and
                        ' throws, though meshDensity has already been set by then.
                        indexIn = myKeyWord.Length + myOutVal.Length + 2 ' 2 is from 2 spaces



                        indexOut = tempIN.IndexOf(" ", indexIn)

                        Voce = tempIN.Substring(indexIn, (indexOut - indexIn))
                        icol_translate = Voce

                        indexIn = indexIn + (Voce.Length + 1)
                        indexOut = tempIN.IndexOf(" ", indexIn)

                        Voce = tempIN.Substring(indexIn, (indexOut - indexIn))
                        indexIn = indexIn + (Voce.Length + 1)
                        indexOut = tempIN.IndexOf(" ", indexIn)

                        Voce = tempIN.Substring(indexIn, (indexOut - indexIn))
                        iridx = Voce

                    Case "MaxIterations"
                        ' Converted implicitly from text, so a non-numeric value throws and the
                        ' line is skipped.
                        DS.PARATIE_Iterations = myOutVal

                    Case "CoupledStressApproach"
                    Case "CheckESP"
                        ' A value of "1" turns ControlESP off; any other value, including an empty
                        ' one, turns it on.
                        stressCheck = False
                        If myOutVal = "1" Then stressCheck = True
                        If stressCheck = True Then
                            DS.ControlESP = False
                        Else
                            DS.ControlESP = True
                        End If

                End Select
                Catch ex As Exception
                End Try

            Next


            ' meshDensity stays 0 when no MeshDensity line was read, so DELTA becomes 0 and Nd is
            ' left unchanged. Otherwise Nd is the wall length divided by the spacing: L 20 with
            ' density 0.5 gives 40.
            MyW.DELTA = meshDensity

            'calculate the number of nodes for the mesh

            If meshDensity > 0 Then MyW.Nd = MyW.L / meshDensity

        Catch ex As Exception

        End Try


    End Sub

End Module
