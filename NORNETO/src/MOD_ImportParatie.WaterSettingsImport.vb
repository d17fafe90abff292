' Turns a block of text lines, each a key and a value, into the groundwater settings of one wall
' and its two custom pressure envelopes. WINPARA_SetWater loops over the lines and hands each one
' to WINPARA_RET_waterPARAM. That function splits off the key and value, and maps the key to a
' side-neutral parameter name depending on which wall is being imported. WINPARA_SetWater then
' converts the value with the length and force factors and writes it into the GroundWater slot MyN
' or into the envelope chosen by DR_Side. After the loop, the point tables are reversed and can
' switch the water mode to a user distribution.
Imports DEEPEX
Imports NORNETO.ModMain
Imports NORNETO.ModEnums

Partial Module MOD_ImportParatie

#Region "             SUBPROCEDURE DECLARATION  "


    ''' <summary>
    ''' Returns a status code rather than a level; W, UtabL and UtabR are filled in place. ConvL
    ''' scales lengths, and ConvF / ConvL^2 scales pressures.
    ''' </summary>
    Public Function WINPARA_SetWater(ByRef AO As Object, ByRef W As GroundWater,
                                     ByRef DR_Side As Integer, ByVal MyN As Integer,
                                     ByRef UtabL As CustomPressureEnvelope,
                                     ByRef UtabR As CustomPressureEnvelope, ByVal IsLeftWallB As Boolean,
                                     ByVal ConvL As Double, ByVal ConvF As Double) As Double

        ' Ends at -2 if no active-wall level was read, -1 if only the water level was read, and 1
        ' if only the level difference was read. It ends at 0 when the difference followed the
        ' level, or when a user distribution was applied. An exception leaves whatever value had
        ' been reached.
        Dim DoNotCharge As Double = -2
        Try
            Dim i As Integer
            Dim TempStr As String
            Dim PARAM As String = " "
            Dim Unit As String
            Dim aa As Double
            Dim iLeftP As Integer = -1
            Dim iRightP As Integer = -1
            Dim jLeftP As Integer = -1
            Dim jRightP As Integer = -1
            Dim HaveP As Boolean = True
            Dim HaveU As Boolean = True
            Dim aH As Double

            Dim HavePL As Boolean = False
            Dim HavePR As Boolean = False

            Dim HaveZW As Boolean = True
            Dim HaveZWexc As Boolean = True

            'SET WATER
            Dim n As Integer = AO.getUpperbound(0)
            ' Every import starts from a piezometric, user-line state; only point pressures
            ' enabled for this wall can change the mode below.
            W.Mode(MyN) = enumWaterMode.Piezometric
            W.Type(MyN) = enumWaterType.UserDefinedLine

            For i = 0 To n
                ' Reset each pass, because WINPARA_RET_waterPARAM leaves it untouched for unknown
                ' keys or unparsable lines; without the reset the previous line's case would run
                ' again.
                PARAM = " "
                ' The appended line break lets WINPARA_RET_waterPARAM find the end of a value that
                ' has no trailing space.
                TempStr = AO(i).ToString & vbCrLf
                Unit = WINPARA_RET_waterPARAM(TempStr, PARAM, IsLeftWallB)

                Select Case PARAM


                    Case "ID"
                    ' DR_Side -1 stores the level as W.Z and DR_Side 1 as W.Zexc; any other
                    ' DR_Side stores nothing. CDbl parses with the current culture.
                    Case "ZWT"
                        DoNotCharge = -1
                        aa = CDbl(Unit)
                        aa = aa * ConvL
                        Select Case DR_Side
                            Case -1
                                W.Z(MyN) = aa
                            Case 1
                                W.Zexc(MyN) = aa
                        End Select
                        HaveZW = False

                    ' Values of the other wall are only parked in aH and go no further in this
                    ' function.
                    Case "ZWTtemp"
                        aa = CDbl(Unit)
                        aa = aa * ConvL
                        aH = aa
                        HaveZW = True
                    Case "ZWTexc"
                        aa = CDbl(Unit)
                        aa = aa * ConvL
                        ' Moves -2 to 1 and -1 to 0, so a 0 marks that both the level and its
                        ' difference were read in that order.
                        If DoNotCharge = -2 Then DoNotCharge = 1 Else If DoNotCharge = -1 Then DoNotCharge = 0

                        Select Case DR_Side
                            Case -1
                                ' The opposite level is derived from the one already stored, e.g.
                                ' W.Z = 10 and a difference of 3 give W.Zexc = 7. This relies on
                                ' the level line coming first in the text.
                                W.Zexc(MyN) = W.Z(MyN) - aa
                            Case 1
                                W.Z(MyN) = W.Zexc(MyN) - aa
                            Case Else
                        End Select
                        HaveZWexc = False
                    Case "ZWTexcTEMP"
                        aa = CDbl(Unit)
                        aa = aa * ConvL
                        aH = aa
                        HaveZWexc = True

                    Case "line_LW"
                        ' Only the exact text "1" turns lining on; any other value, including
                        ' "true", leaves it off.
                        W.UseLining(MyN) = False : If Unit = "1" Then W.UseLining(MyN) = True


                    Case "line_RW"
                        W.UseLining(MyN) = False : If Unit = "1" Then W.UseLining(MyN) = True


                    Case "UpdatePres_LW"
                        W.UpdatePressures(MyN) = False : If Unit = "1" Then W.UpdatePressures(MyN) = True
                    Case "UpdatePres_RW"
                        W.UpdatePressures(MyN) = False : If Unit = "1" Then W.UpdatePressures(MyN) = True

                    ' These flags decide after the loop whether the point tables replace the
                    ' default two-point tables.
                    Case "UsePointPres_LW"
                        If Unit = "1" Then HavePL = True
                    Case "UsePointPres_RW"
                        If Unit = "1" Then HavePR = True

                    Case "ZUpHill_LW"
                        If IsLeftWallB Then
                            ' Each elevation row grows both P and Y of the up-hill envelope, so
                            ' the elevation rows fix the table size that the pressure rows later
                            ' fill by position.
                            iLeftP += 1
                            aa = CDbl(Unit)
                            aa = aa * ConvL
                            Select Case DR_Side
                                Case -1
                                    ReDim Preserve UtabL.P(iLeftP), UtabL.Y(iLeftP)
                                    UtabL.Y(iLeftP) = aa
                                Case 1
                                    ReDim Preserve UtabR.P(iLeftP), UtabR.Y(iLeftP)
                                    UtabR.Y(iLeftP) = aa
                            End Select
                        End If
                    Case "UUpHill_LW"
                        If IsLeftWallB Then
                            ' The first pressure row rewinds the shared counter, so pressures pair
                            ' with elevations by order. More pressure rows than elevation rows
                            ' throw, and the outer Catch ends the import there.
                            If HaveP Then iLeftP = -1 : HaveP = False
                            aa = CDbl(Unit)
                            ' Converts to pressure units. For example, ConvF = 2 and ConvL = 0.5
                            ' give a factor of 2 / 0.25 = 8.
                            aa = aa * (ConvF / (ConvL) ^ 2)
                            iLeftP += 1
                            Select Case DR_Side
                                Case -1
                                    UtabL.P(iLeftP) = aa
                                Case 1
                                    UtabR.P(iLeftP) = aa
                            End Select
                        End If
                    Case "ZDownHill_LW"
                        If IsLeftWallB Then
                            ' Down-hill points go to the envelope opposite the up-hill one: UtabR
                            ' for DR_Side -1 and UtabL for DR_Side 1.
                            jLeftP += 1
                            aa = CDbl(Unit)
                            aa = aa * ConvL
                            Select Case DR_Side
                                Case -1
                                    ReDim Preserve UtabR.P(jLeftP), UtabR.Y(jLeftP)
                                    UtabR.Y(jLeftP) = aa
                                Case 1
                                    ReDim Preserve UtabL.P(jLeftP), UtabL.Y(jLeftP)
                                    UtabL.Y(jLeftP) = aa
                            End Select
                        End If
                    Case "UDownHill_LW"
                        If IsLeftWallB Then
                            If HaveU Then jLeftP = -1 : HaveU = False
                            jLeftP += 1
                            aa = CDbl(Unit)
                            aa = aa * (ConvF / (ConvL) ^ 2)
                            Select Case DR_Side
                                Case -1
                                    UtabR.P(jLeftP) = aa
                                Case 1
                                    UtabL.P(jLeftP) = aa
                            End Select
                        End If


                    Case "ZUpHill_RW"
                        ' Mirror of the left-wall branches, used when the right wall is imported;
                        ' the counters stay separate, but HaveP and HaveU are shared.
                        If Not IsLeftWallB Then
                            iRightP += 1
                            aa = CDbl(Unit)
                            aa = aa * ConvL
                            Select Case DR_Side
                                Case -1
                                    ReDim Preserve UtabL.P(iRightP), UtabL.Y(iRightP)
                                    UtabL.Y(iRightP) = aa
                                Case 1
                                    ReDim Preserve UtabR.P(iRightP), UtabR.Y(iRightP)
                                    UtabR.Y(iRightP) = aa
                            End Select
                        End If
                    Case "UUpHill_RW"
                        If Not IsLeftWallB Then
                            If HaveP Then iRightP = -1 : HaveP = False
                            iRightP += 1
                            aa = CDbl(Unit)
                            aa = aa * (ConvF / (ConvL) ^ 2)
                            Select Case DR_Side
                                Case -1
                                    UtabL.P(iRightP) = aa
                                Case 1
                                    UtabR.P(iRightP) = aa
                            End Select
                        End If
                    Case "ZDownHill_RW"
                        If Not IsLeftWallB Then
                            jRightP += 1
                            aa = CDbl(Unit)
                            aa = aa * ConvL
                            Select Case DR_Side
                                Case -1
                                    ReDim Preserve UtabR.P(jRightP), UtabR.Y(jRightP)
                                    UtabR.Y(jRightP) = aa
                                Case 1
                                    ReDim Preserve UtabL.P(jRightP), UtabL.Y(jRightP)
                                    UtabL.Y(jRightP) = aa

                            End Select
                        End If
                    Case "UDownHill_RW"
                        If Not IsLeftWallB Then
                            If HaveU Then jRightP = -1 : HaveU = False
                            jRightP += 1
                            aa = CDbl(Unit)
                            aa = aa * (ConvF / (ConvL) ^ 2)
                            Select Case DR_Side
                                Case -1
                                    UtabR.P(jRightP) = aa
                                Case 1
                                    UtabL.P(jRightP) = aa
                            End Select
                        End If

                End Select
            Next i
            ' After the loop, the counters hold the last written index, so a value above 0 means
            ' at least two points were read.
            If IsLeftWallB Then
                If iLeftP > 0 Then
                    ' some U points are defined
                    If HavePL Then W.Mode(MyN) = enumWaterMode.UserDefinedDistribution

                    Select Case DR_Side
                        Case -1
                            ' Reversing puts the last-read point first; the mode check below takes
                            ' element 0 as the water level.
                            Array.Reverse(UtabL.Y)
                            Array.Reverse(UtabL.P)
                        Case 1
                            Array.Reverse(UtabR.Y)
                            Array.Reverse(UtabR.P)
                    End Select

                End If

                If jLeftP > 0 Then
                    ' some U points are defined
                    If HavePL Then W.Mode(MyN) = enumWaterMode.UserDefinedDistribution
                    Select Case DR_Side
                        Case -1
                            Array.Reverse(UtabR.Y)
                            Array.Reverse(UtabR.P)
                        Case 1
                            Array.Reverse(UtabL.Y)
                            Array.Reverse(UtabL.P)
                    End Select
                End If


                ' Copies the first point of each envelope into the two levels. If a table was
                ' never sized, the inner Catch skips this and the code flag keeps its earlier
                ' value.
                Try
                    If W.Mode(MyN) = enumWaterMode.UserDefinedDistribution Then
                        W.Z(MyN) = UtabL.Y(0)
                        W.Zexc(MyN) = UtabR.Y(0)
                        DoNotCharge = 0
                    End If
                Catch ex As Exception

                End Try
            Else
                If iRightP > 0 Then
                    ' some U points are defined
                    If HavePR Then W.Mode(MyN) = enumWaterMode.UserDefinedDistribution

                    Select Case DR_Side
                        Case -1
                            Array.Reverse(UtabL.Y)
                            Array.Reverse(UtabL.P)
                        Case 1
                            Array.Reverse(UtabR.Y)
                            Array.Reverse(UtabR.P)
                    End Select

                End If

                If jRightP > 0 Then
                    ' some U points are defined
                    If HavePR Then W.Mode(MyN) = enumWaterMode.UserDefinedDistribution
                    Select Case DR_Side
                        Case -1
                            Array.Reverse(UtabR.Y)
                            Array.Reverse(UtabR.P)
                        Case 1
                            Array.Reverse(UtabL.Y)
                            Array.Reverse(UtabL.P)
                    End Select
                End If

                Try
                    If W.Mode(MyN) = enumWaterMode.UserDefinedDistribution Then
                        W.Z(MyN) = UtabL.Y(0)
                        W.Zexc(MyN) = UtabR.Y(0)
                        DoNotCharge = 0
                    End If
                Catch ex As Exception

                End Try
            End If

            Try
                ' HavePR can only be set for the right wall and HavePL only for the left, so this
                ' checks whether point pressures are on for the wall being imported. If they are
                ' not, any points read are discarded and replaced by the elevations 0 and -1 with
                ' zero pressures, since a ReDim without Preserve clears the arrays.
                If (Not HavePL And Not HavePR) Then
                    ReDim UtabL.Y(1), UtabL.P(1), UtabR.Y(1), UtabR.P(1)
                    UtabL.Y(0) = 0
                    UtabL.Y(1) = -1
                    UtabR.Y(0) = 0
                    UtabR.Y(1) = -1
                End If
            Catch ex As Exception

            End Try


        Catch ex As Exception

        End Try

        ' Returned even after a swallowed exception, so the caller sees the state reached before
        ' the failure.
        Return DoNotCharge
    End Function



    ''' <summary>
    ''' Splits a line into a key (text before the first space) and a value (text up to the next
    ''' space or line break). It writes the mapped parameter name into INP and returns the value.
    ''' For example, "ZWT_LW 5.2" plus a line break gives key ZWT_LW and value 5.2.
    ''' </summary>
    Public Function WINPARA_RET_waterPARAM(ByRef tempIN As String, ByRef INP As String, ByRef IsLeftWallB As Boolean) As String
        ' Returned unchanged when the line has no space, because Substring(0, -1) throws and the
        ' Catch skips both the mapping and the trimming.
        Dim KNOWN As String = "~"

        Try
            Dim i As Integer
            Dim AG As String

            i = tempIN.IndexOf(" ")
            AG = tempIN.Substring(0, i)    'FIRST PARAM
            i += 1

            Dim k As Integer
            k = tempIN.IndexOf(" ", i)
            ' A value containing spaces is cut at its first space, so only its first word is
            ' returned.
            If k = -1 Then k = tempIN.IndexOf(vbCrLf, i)
            KNOWN = tempIN.Substring(i, k - i)

            Select Case AG
                Case "IdxLC"
                    INP = "ID"
                Case "ZWT_LW"
                    ' The active wall's keys become "ZWT" and "ZWTexc". The other wall's keys
                    ' become the temporary names, so WINPARA_SetWater keeps them away from W.
                    If IsLeftWallB Then INP = "ZWT" Else INP = "ZWTtemp"
                Case "DZWT_LW"
                    If IsLeftWallB Then INP = "ZWTexc" Else INP = "ZWTexcTEMP"
                Case "ZWT_RW"
                    If Not IsLeftWallB Then INP = "ZWT" Else INP = "ZWTtemp"
                Case "DZWT_RW"
                    If Not IsLeftWallB Then INP = "ZWTexc" Else INP = "ZWTexcTEMP"

                Case "bLining_LW"
                    ' An empty name matches no Case in WINPARA_SetWater, so settings of the
                    ' inactive wall are ignored.
                    If IsLeftWallB Then INP = "line_LW" Else INP = ""
                Case "bLining_RW"
                    If Not IsLeftWallB Then INP = "line_RW" Else INP = ""
                Case "bUpdatePres_LW"
                    If IsLeftWallB Then INP = "UpdatePres_LW" Else INP = ""
                Case "bUpdatePres_RW"
                    If Not IsLeftWallB Then INP = "UpdatePres_RW" Else INP = ""
                Case "UsePointPressure_LW"
                    If IsLeftWallB Then INP = "UsePointPres_LW" Else INP = ""
                Case "UsePointPressure_RW"
                    If Not IsLeftWallB Then INP = "UsePointPres_RW" Else INP = ""
                Case "ZUpHill_LW"
                    If IsLeftWallB Then INP = AG Else INP = ""
                Case "UUpHill_LW"
                    If IsLeftWallB Then INP = AG Else INP = ""
                Case "ZDownHill_LW"
                    If IsLeftWallB Then INP = AG Else INP = ""
                Case "UDownHill_LW"
                    If IsLeftWallB Then INP = AG Else INP = ""
                Case "ZUpHill_RW"
                    If Not IsLeftWallB Then INP = AG Else INP = ""
                Case "UUpHill_RW"
                    If Not IsLeftWallB Then INP = AG Else INP = ""
                Case "ZDownHill_RW"
                    If Not IsLeftWallB Then INP = AG Else INP = ""
                Case "UDownHill_RW"
                    If Not IsLeftWallB Then INP = AG Else INP = ""


                ' "Name" has no Case in WINPARA_SetWater, so notes are read but not stored.
                Case "Note"
                    INP = "Name"
                Case Else
            End Select

            ' Strips double quotes from both ends, so a quoted value such as "1" compares equal to
            ' 1.
            KNOWN = KNOWN.Trim(Chr(34))

        Catch ex As Exception

        End Try
        Return KNOWN
    End Function
#End Region
End Module
