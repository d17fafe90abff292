' Reads settings given as lines of "Key value" text and applies them to design data. Each element
' of the object array is turned into a string with a CRLF appended. A parser splits it into a key,
' returned through the ByRef argument, and a value, returned as the result, and the caller
' branches on the key. The envelope routine reduces History/Factor pairs to one factor, and the
' surcharge routine converts values into the current unit system. A separate routine turns
' matching prescribed loads of a design section into supports.
Imports System.Management
Imports NORNETO.ModMain

Partial Module MOD_ImportParatie

    ''' <summary>
    ''' Splits "MaxIterations 200" plus CRLF into key "MaxIterations" (put in INP) and value "200".
    ''' The Select Case branches do nothing, so every key is parsed alike. A line with no space
    ''' makes Substring throw, so "~" is returned and INP is not touched.
    ''' </summary>
    Public Function WINPARA_RET_solverPARAM(ByRef tempIN As String, ByRef INP As String) As String

        Dim tempOUT As String = "~"
        Try

            Dim starts, ends, revs2 As Integer

            'Get starting space...
            starts = tempIN.IndexOf(" ")
            Dim tempINP As String = tempIN.Substring(0, starts)
            starts = starts + 1

            'get ending position...
            ends = tempIN.IndexOf(" ", starts)
            If (ends = -1) Then '..there's no space, must be a word. Get carriage return
                ends = tempIN.IndexOf(vbCrLf, starts)

            End If
            ' The value stops at the first space after the key, so a quoted value containing
            ' spaces is cut short.
            tempOUT = tempIN.Substring(starts, ends - starts)
            Select Case tempINP

                Case "MeshDensity"
                Case "MaxIterations"

                Case "CoupledStressApproach"

                Case "CheckESP"
                Case Else

            End Select

            ' Only quotes at the two ends are removed, so "4" in quotes becomes 4 and inner quotes
            ' stay.
            tempOUT = tempOUT.Trim(CType(Microsoft.VisualBasic.ControlChars.Quote, Char))
            INP = tempINP

        Catch ex As Exception

        End Try

        Return tempOUT
    End Function
#Region "WINPARA_SetEnvelope"

    ''' <summary>
    ''' Returns the largest Factor that directly follows a History line equal to nDS. Example: with
    ''' nDS = 2 and lines History 2, Factor 1.4, History 3, Factor 2.0, the result is 1.4. DSH
    ''' starts at 1, so a matching Factor of 0.8 still yields 1.
    ''' </summary>
    Public Function WINPARA_SetEnvelope(ByRef AO As Object, ByRef nDS As Integer) As Double
        Dim tempEP_NEG As CustomPressureEnvelope
        Dim k As Integer
        Dim i As Integer
        Dim Spt As Integer
        Dim Spu As Integer
        Dim tempSTR As String
        Dim SR As String = " "
        Dim SRV As String
        Dim tempID As Integer, tempIDO As Integer
        Dim OutVal As Double

        Dim LS_scale As Double = 1
        Dim UL_scale As Double = 1
        Dim fileDATA As Boolean
        Dim tempDbl As Double
        Dim NumberERROR As Boolean
        fileDATA = False
        ReDim tempEP_NEG.Y(1)
        ReDim tempEP_NEG.P(1)

        Dim DSH As Double = 1

        Try
            ' AO is late bound; if it is Nothing or not an array, the call throws and 1 is
            ' returned.
            k = AO.getUpperbound(0)

            For i = 0 To k

                ' The parser leaves SR unchanged on a malformed line, so without this reset the
                ' previous line's key would be handled again.
                SR = " "
                tempSTR = AO(i).ToString & vbCrLf
                SRV = WINPARA_RET_envelopePARAM(tempSTR, SR)

                Select Case SR
                    Case "History"
                        If SRV = nDS.ToString Then fileDATA = True
                    Case "Factor"
                        ' A non-numeric Factor makes CDbl throw, which ends the loop and returns
                        ' the maximum found so far.
                        tempDbl = CDbl(SRV)
                        If fileDATA = True Then
                            DSH = Math.Max(tempDbl, DSH)
                        End If
                        ' Cleared after every Factor, matching or not, so each History line
                        ' enables at most the next Factor.
                        fileDATA = False
                End Select

            Next i
        Catch ex As Exception

        End Try
        Return DSH
    End Function

    ''' <summary>
    ''' Same split as the solver parser, here for History and Factor lines.
    ''' </summary>
    Public Function WINPARA_RET_envelopePARAM(ByRef tempIN As String, ByRef INP As String) As String

        Dim tempOUT As String = "~"
        Try

            Dim starts, ends, revs2 As Integer

            'Get starting space...
            starts = tempIN.IndexOf(" ")
            Dim tempINP As String = tempIN.Substring(0, starts)
            starts = starts + 1

            'get ending position...
            ends = tempIN.IndexOf(" ", starts)
            If (ends = -1) Then '..there's no space, must be a word. Get carriage return
                ends = tempIN.IndexOf(vbCrLf, starts)

            End If
            tempOUT = tempIN.Substring(starts, ends - starts)
            Select Case tempINP

                Case "History"
                Case "Factor"

            End Select

            tempOUT = tempOUT.Trim(CType(Microsoft.VisualBasic.ControlChars.Quote, Char))
            INP = tempINP

        Catch ex As Exception

        End Try

        Return tempOUT
    End Function
#End Region 
#Region "WINPARA_PrescribedToSupports"
    ''' <summary>
    ''' Each prescribed load with iDIR 1, Type 0 and VAL 0 becomes a support at its X and Z, taking
    ''' its wall index and stage activity, and is then removed. Other prescribed loads stay.
    ''' </summary>
    Public Sub WINPARA_PrescribedToSupports(ByRef DS As MOD_DesignSections.DesignSection, nSectionCur As Integer)
        Dim a As Integer
        Dim nSup As Integer
        Dim nPres As Integer
        Dim nstg As Integer
        Dim iss As Integer
        Dim number_PLtoDEL As Integer = -1
        Dim addFX As Boolean
        Dim PL_toDEL() As Integer

        Try
            ' The bound read throws when the array is Nothing, and -1 then means none.
            nSup = DS.Supports.GetUpperBound(0)
        Catch ex As Exception
            nSup = -1
        End Try

        Try
            nPres = DS.PrescribedLoads.GetUpperBound(0)
        Catch ex As Exception
            nPres = -1

        End Try


        If nPres >= 0 Then
            'Add prescribed fixity/removal if consistent....
            Try
                nstg = DS.Stages.GetUpperBound(0)
                For i = 0 To nPres 'All prescribed in vector loads
                    'If removed, add to supports
                    If DS.PrescribedLoads(i).iDIR = 1 And DS.PrescribedLoads(i).Type = 0 And DS.PrescribedLoads(i).VAL = 0 Then
                        number_PLtoDEL = number_PLtoDEL + 1
                        ReDim Preserve PL_toDEL(number_PLtoDEL)
                        PL_toDEL(number_PLtoDEL) = i

                        ' addFX is True only when Supports cannot be read, meaning the section has
                        ' no support array yet.
                        Try
                            nSup = DS.Supports.GetUpperBound(0)
                            addFX = False
                        Catch ex As Exception
                            nSup = -1
                            addFX = True
                        End Try

                        'Support added
                        AddNewFixity(DS.Supports, addFX, DS.PrescribedLoads(i).X, DS.PrescribedLoads(i).Z, nSectionCur, 0)
                        ' The new support is taken to be the last element of Supports after
                        ' AddNewFixity returns.
                        nSup = DS.Supports.GetUpperBound(0)

                        DS.Supports(nSup).WallIndex = DS.PrescribedLoads(i).WallIndex
                        DS.Supports(nSup).WallIndexEnd = -1

                        ' IsActive arrays need at least nstg + 1 entries; otherwise the exception
                        ' skips the remaining conversions and all deletions, leaving supports
                        ' already added.
                        For iss = 0 To nstg
                            DS.Supports(nSup).IsActive(iss) = DS.PrescribedLoads(i).IsActive(iss)
                        Next


                    End If

                Next
                'Delete Removed prescribed 
                If number_PLtoDEL >= 0 Then
                    ' Deleting from the highest recorded index down keeps the lower indices still
                    ' to be deleted valid if a deletion shifts later entries; recorded 1 and 4 are
                    ' deleted as 4, then 1.
                    For i = number_PLtoDEL To 0 Step -1
                        Delete_PrescribedLoad(DS.PrescribedLoads, PL_toDEL(i))
                    Next
                End If
            Catch ex As Exception

            End Try


        End If

    End Sub
#End Region
#Region " WINPARAM_SetSURCH_LOADS"
    ''' <summary>
    ''' Fills WSUR with left and right wall surcharges and elevations. tempLW or tempRW comes back
    ''' True when no value for that side was found.
    ''' </summary>
    Public Sub WINPARA_SetSURCH(ByRef AO As Object, ByRef WSUR As WINPARA_SURCH, ByRef MyUnitSystem As Integer, ByRef tempLW As Boolean, ByRef tempRW As Boolean, UnitFF As Integer, UnitLL As Integer)
        'Gets parameters for surcharge loading to add / redefine horizontal surface loads..
        Dim i As Integer
        Dim k As Integer
        Dim Spt As Integer
        Dim Spu As Integer
        Dim tempSTR As String
        Dim SR As String = " "
        Dim SRV As String
        Dim tempID As Integer, tempIDO As Integer
        Dim OutVal As Double
        Dim Unitconv As Double
        Dim LS_scale As Double = 1
        Dim UL_scale As Double = 1
        Dim fileDATA As Boolean = True
        Dim tempDbl As Double
        Dim NumberERROR As Boolean
        Dim create_surchLW As Boolean = True
        Dim create_surchRW As Boolean = True
        Dim UnitSTR As String


        ' Factors from the file's force and length units (UnitFF, UnitLL) to MyUnitSystem.
        UnitSTR = "F" : LS_scale = WINPARA_CONV(UnitSTR, UnitFF, MyUnitSystem)

        UnitSTR = "L" : UL_scale = WINPARA_CONV(UnitSTR, UnitLL, MyUnitSystem)

        Dim datastr As String

        Try
            k = AO.getUpperbound(0)

            For i = 0 To k

                SR = " "
                tempSTR = AO(i).ToString & vbCrLf
                SRV = WINPARA_RET_surPARAM(tempSTR, SR)
                datastr = SRV

                Select Case SR
                    ' IdxLC is recognised but its value is not used.
                    Case "IdxLC"
                    Case "DH_Surch_LW"
                        tempDbl = CDbl(SRV)
                        ' Surcharge is force per area: with LS_scale 2 and UL_scale 0.5, an input
                        ' of 10 becomes 10 * 2 / 0.25 = 80. Elevations use UL_scale alone.
                        WSUR.DH_Surch_LW = tempDbl * LS_scale / (UL_scale ^ 2)
                        datastr = datastr
                        create_surchLW = False
                    Case "DH_Elev_LW"
                        tempDbl = CDbl(SRV)
                        WSUR.DH_Elev_LW = tempDbl * UL_scale
                        create_surchLW = False
                    Case "UH_Surch_LW"
                        tempDbl = CDbl(SRV)
                        WSUR.UH_Surch_LW = tempDbl * LS_scale / (UL_scale ^ 2)
                        create_surchLW = False
                    Case "UH_Elev_LW"
                        tempDbl = CDbl(SRV)
                        WSUR.UH_Elev_LW = tempDbl * UL_scale
                        create_surchLW = False
                    Case "DH_Surch_RW"
                        tempDbl = CDbl(SRV)
                        WSUR.DH_Surch_RW = tempDbl * LS_scale / (UL_scale ^ 2)
                        create_surchRW = False
                    Case "DH_Elev_RW"
                        tempDbl = CDbl(SRV)
                        WSUR.DH_Elev_RW = tempDbl * UL_scale
                        create_surchRW = False
                    Case "UH_Surch_RW"
                        tempDbl = CDbl(SRV)
                        WSUR.UH_Surch_RW = tempDbl * LS_scale / (UL_scale ^ 2)
                        create_surchRW = False
                    Case "UH_Elev_RW"
                        tempDbl = CDbl(SRV)
                        WSUR.UH_Elev_RW = tempDbl * UL_scale
                        create_surchRW = False
                End Select

            Next i

            ' Written only after every line is parsed; an exception leaves tempLW and tempRW as
            ' the caller set them, while WSUR keeps the fields set before it.
            tempLW = create_surchLW
            tempRW = create_surchRW

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same split as the other parsers; the listed keys get no special handling.
    ''' </summary>
    Public Function WINPARA_RET_surPARAM(ByRef tempIN As String, ByRef INP As String) As String

        Dim tempOUT As String = "~"
        Try

            Dim starts, ends, revs2 As Integer

            'Get starting space...
            starts = tempIN.IndexOf(" ")
            Dim tempINP As String = tempIN.Substring(0, starts)
            starts = starts + 1

            'get ending position...
            ends = tempIN.IndexOf(" ", starts)
            If (ends = -1) Then '..there's no space, must be a word. Get carriage return
                ends = tempIN.IndexOf(vbCrLf, starts)
            End If
            ' The value runs to the next space, or else to the CRLF. If neither follows, "~" is
            ' returned and INP is left unchanged, so no case matches.
            tempOUT = tempIN.Substring(starts, ends - starts)

            Select Case tempINP
                Case "IdxLC"
                Case "DH_Surch_LW"
                Case "DH_Elev_LW"

                Case "UH_Surch_LW"
                Case "UH_Elev_LW"
                Case "DH_Surch_RW"
                Case "DH_Elev_RW"
                Case "UH_Surch_RW"
                Case "UH_Elev_RW"
            End Select

            tempOUT = tempOUT.Trim(CType(Microsoft.VisualBasic.ControlChars.Quote, Char))
            INP = tempINP

        Catch ex As Exception

        End Try

        Return tempOUT
    End Function
#End Region

End Module
