' Reads blocks of "Key value" text lines and turns them into wall model records: elastoplastic
' supports, strip surcharges, and wall loads that vary with depth. Each Set routine walks the
' lines of its block and appends a CRLF to each one. It asks the matching RET function to split
' the key from the first value token, then stores the value after applying the length and force
' conversion factors. WINPARA_SetELPL fills a PARATIE_ELPL record, which
' WINPARA_Set_SupportFromELPL then copies into a Support, looking up its material in the supplied
' tables for stiffness. Strip and depth loads write Surcharge records directly, and take their
' stage range from the LCActiveFromStep and LCActiveToStep keys.
Imports NORNETO.MOD_PARATIE
Imports NORNETO.Utility
Imports NORNETO.ModMain
Imports NORNETO.MOD_DesignSections

Partial Module MOD_ImportParatie
#Region "Import ELPL"
    ''' <summary>
    ''' Fills WR from one block of "Key value" lines in AO. Lengths are scaled by ConVL and forces
    ''' by ConvF/ConVL. A line that fails to parse is skipped, and the later lines are still read.
    ''' </summary>
    Public Sub WINPARA_SetELPL(ByRef AO As Object, ByRef WR As PARATIE_ELPL, ByRef W_INDEX As Integer, ByVal nST As Integer, ByVal MyUnitSystem As Integer, ByVal ConVL As Double, ByVal ConvF As Double)

        Dim i As Integer
        Dim k As Integer
        Dim T As String
        Dim tmpSTR As String
        Dim t2 As String
        Dim k1 As Integer
        Dim CHK As String = " "
        Dim VALUE As String
        Dim x1 As Double
        Dim idx As Integer
        Dim idx2 As Integer
        Dim tmpINT As Integer
        Dim idxf1 As Integer
        Dim idxf2 As Integer
        Dim idxL1 As Integer
        Dim idxL2 As Integer
        Dim tmpDBL As Double
        Dim CDnum As Double
        Dim tmpSTR2 As String
        Dim CDcnt As Integer
        Try
            ' AO is late-bound, and its upper bound gives the line count. An empty block gives -1,
            ' so no line is read, but WR.Windex is still set after the loop.
            k = AO.getUpperbound(0)
            For i = 0 To k
                ' Resetting the key means a line whose key cannot be split matches no Case,
                ' instead of reusing the previous line's key.
                CHK = " "
                T = AO(i).ToString
                ' The CRLF gives the last token on the line a terminator that
                ' WINPARA_RET_elplPARAM can find when no space follows it.
                T += vbCrLf
                Try
                VALUE = WINPARA_RET_elplPARAM(T, CHK)
                Select Case CHK
                    Case "Id"
                        VALUE = VALUE.Trim(Chr(34))
                        WR.ename = VALUE
                    Case "Elevation"
                        ' The text is converted to Double implicitly, so a non-numeric value
                        ' throws here and only this line is skipped.
                        WR.z = VALUE
                        ' Converted once, before the extra tokens are read, and rounded to 3
                        ' decimals.
                        WR.z = Math.Round(WR.z * ConVL, 3)
                        ' Skips "Key value " (key, space, value, space) to reach the tokens that
                        ' follow. Each token must end in a space, otherwise Substring throws and
                        ' the rest of this line is skipped.
                        idx = CHK.Length + VALUE.Length + 2
                        idx2 = T.IndexOf(" ", idx)
                        tmpSTR = T.Substring(idx, idx2 - idx)
                        CDnum = CInt(tmpSTR)
                        idx += tmpSTR.Length + 1

                        idx2 = T.IndexOf(" ", idx)
                        tmpSTR = T.Substring(idx, idx2 - idx)
                        idx += tmpSTR.Length + 1

                        idx2 = T.IndexOf(" ", idx)
                        tmpSTR = T.Substring(idx, idx2 - idx)
                        CDcnt = CInt(tmpSTR)
                    ' Angle, the step numbers and the rigidity multiplier are stored as read,
                    ' without unit conversion.
                    Case "Angle" : WR.alpha = VALUE
                    ' Any RigidityMultiplier line also clears kt and kr in the record.
                    Case "RigidityMultiplier" : WR.a_L = VALUE : WR.kt = 0.0 : WR.kr = 0.0
                    Case "Material" : WR.mat = VALUE : WR.mat = WR.mat.Trim(Chr(34))
                    Case "LCActiveFromStep" : WR.STEP1 = VALUE
                    Case "LCActiveToStep" : WR.STEP2 = VALUE

                    ' Forces are scaled per unit length. For example, InitForce 50 with ConvF = 2
                    ' and ConVL = 0.5 is stored as 50 × (2 / 0.5) = 200.
                    Case "InitForce" : WR.Pinit = VALUE : WR.Pinit *= (ConvF / ConVL)
                    Case "MinForce" : WR.Pminus = VALUE : WR.Pminus *= (ConvF / ConVL)
                    Case "MaxForce" : WR.Pplus = VALUE : WR.Pplus *= (ConvF / ConVL)
                End Select
                Catch ex As Exception
                End Try

            Next
            ' This is reached only if reading AO itself did not throw; otherwise the outer Catch
            ' leaves Windex as it was.
            WR.Windex = W_INDEX
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Splits a line into its key (the text before the first space) and the first value token after
    ''' it. For example, "Elevation 5.2 3 x 7 " plus CRLF gives INP = "Elevation" and returns "5.2".
    ''' "Angle 30" plus CRLF returns "30", ended by the CRLF. A line with no space throws at
    ''' Substring; the Catch then leaves INP unchanged and the function returns "~". A quoted value
    ''' that contains a space is cut at that space. Only Id and Material lose their surrounding
    ''' double quotes.
    ''' </summary>
    Function WINPARA_RET_elplPARAM(ByRef tempIN As String, ByRef INP As String) As String
        Dim VALUE As String = "~"
        Dim i As Integer
        Try
            i = tempIN.IndexOf(" ")
            Dim t As String
            Dim myLNTH2 As Integer
            t = tempIN.Substring(0, i)
            i += 1
            myLNTH2 = tempIN.IndexOf(" ", i)
            ' With no second space, the value runs up to the CRLF that the caller appended.
            If myLNTH2 = -1 Then
                myLNTH2 = tempIN.IndexOf(vbCrLf, i)
            End If
            VALUE = tempIN.Substring(i, myLNTH2 - i)
            Select Case t
                Case "Id" : VALUE = VALUE.Trim(Chr(34))
                Case "Elevation"
                Case "RigidityMultiplier"
                Case "Angle"
                Case "MinForce"
                Case "InitForce"
                Case "MaxForce"
                Case "Material" : VALUE = VALUE.Trim(Chr(34))
                Case "LCActiveFromStep"
                Case "LCActiveToStep"
            End Select

            INP = t
        Catch ex As Exception

        End Try
        Return VALUE
    End Function
    ''' <summary>
    ''' Copies an imported PARATIE_ELPL record into the support MySP. It sets the active and
    ''' prestressed stages, the geometry, and the elastoplastic flags. The stiffness kT is the
    ''' rigidity multiplier times the Young's modulus of the matching material, adjusted for the
    ''' unit system MyU. X1 gives the horizontal position and SPindex the support index.
    ''' </summary>
    Public Sub WINPARA_Set_SupportFromELPL(ByRef MySP As Support, ByRef WR As PARATIE_ELPL, ByVal SPindex As Integer, ByRef Windex As Integer, ByRef WindexEnd As Integer, ByRef X1 As Double, ByVal nST As Integer,
                                           ByRef MAT_NAME() As String, ByRef MAT_E() As Double, ByVal MyU As Integer, ByRef MAT_TYPEdeep() As Integer, ByRef MAT_IndexDeep() As Integer)
        Dim i As Integer
        Dim tmpDBL As Double
        Dim CNV As Double = 1.0
        ' Runs before any stage-indexed member of MySP is written below.
        Redim_Support_Nstages(MySP, nST, Windex)

        ' A non-negative Windex leaves WallIndex as it was; a negative one takes the wall index
        ' stored in WR.
        If Windex < 0 Then MySP.WallIndex = WR.Windex
        MySP.WallIndexEnd = -1

        ' Stages are active from STEP1 up to STEP2 clamped to nST. For example, STEP1 = 2, STEP2 =
        ' 9 and nST = 6 activates stages 2 to 6. The prestress is set only at STEP1.
        For i = WR.STEP1 To Math.Min(nST, WR.STEP2)
            MySP.IsActive(i) = True
        Next
        MySP.IsPrestressed(WR.STEP1) = True
        MySP.Prestress(WR.STEP1) = WR.Pinit

        Select Case MyU
            Case 1 : CNV = 12.0
            Case 2 : CNV = 100.0
        End Select
        MySP.Angle = WR.alpha
        MySP.Z = WR.z
        MySP.Type = 5
        MySP.X = X1
        MySP.Lfix = 1.0
        MySP.Lfree = 1.0
        MySP.S = 1.0
        MySP.Index = SPindex
        MySP.UseMaterialStiff = True
        MySP.UseElastoPlastic = True
        MySP.kROT = 0.0
        ' ELPL_stiff keeps the bare multiplier, while kT is multiplied by the material modulus
        ' below.
        MySP.kT = WR.a_L
        MySP.ELPL_stiff = WR.a_L

        ' The first material whose name equals WR.mat is used. If none matches, kT stays equal to
        ' the multiplier and MatType and MatIndex are not touched.
        For i = 0 To MAT_NAME.GetUpperBound(0)

            If WR.mat = MAT_NAME(i) Then
                MySP.kT *= MAT_E(i)

                ' For example, a_L = 0.5, E = 24000 and MyU = 2 give kT = 0.5 × 24000 × 10 =
                ' 120000. Any MyU other than 1 or 2 leaves kT unchanged.
                Select Case MyU
                    Case 1 : MySP.kT *= 1.0 / 12.0
                    Case 2 : MySP.kT *= 10.0
                End Select

                MySP.MatType = MAT_TYPEdeep(i)
                MySP.MatIndex = MAT_IndexDeep(i)
                Exit For
            End If
        Next

        ' The limits come from MaxForce and MinForce, already scaled per length in
        ' WINPARA_SetELPL.
        MySP.FSP_MAX = WR.Pplus
        MySP.FSP_MIN = WR.Pminus
    End Sub
#End Region
#Region "STRIP LOAD"
    ''' <summary>
    ''' Builds one strip surcharge PR from a block of lines. Its arrays are sized for stages 0 to
    ''' nST, and index 0 and 1 hold the two ends of the strip. Its horizontal ends are placed from
    ''' the wall position Xw, or from the first right-surface point in DS, depending on W_INDEX and
    ''' DR_Side. A line that fails is skipped. A Beta line writes to DS rather than to PR.
    ''' </summary>
    Public Sub WINPARA_SetSTRIP(ByRef AO As Object, ByRef PR As Surcharge, ByRef W_INDEX As Integer, ByRef Xw As Double, ByVal nST As Integer, ByRef DR_Side As Integer, ByRef MyUnitSystem As Integer,
                                ByVal ConvL As Double, ByVal ConvF As Double, ByRef DS As DesignSection)
        Dim i As Integer
        Dim k As Integer
        Dim T As String
        Dim tmpSTR As String
        Dim t2 As String
        Dim k1 As Integer
        Dim CHK As String = " "
        Dim VALUE As String
        Dim idx As Integer
        Dim idx2 As Integer
        Dim tmpINT As Integer
        Dim idxf1 As Integer
        Dim idxf2 As Integer
        Dim idxL1 As Integer
        Dim idxL2 As Integer
        Dim tmpDBL As Double
        Dim FirstStep As Integer
        Dim LastStep As Integer
        Dim LBm As Double
        Dim LB As Double
        Dim xPR1 As Double
        Dim xPR2 As Double
        Dim PB As Double
        Try
            k = AO.getUpperbound(0)
            ' Fresh arrays discard any values left in PR from an earlier use. qX is never filled,
            ' so it stays zero.
            PR.IsActive = New Boolean(nST) {}
            PR.Z = New Double(1, nST) {}
            PR.X = New Double(1) {}
            PR.qX = New Double(1, nST) {}
            PR.qZ = New Double(1, nST) {}
            PR.IsElastic = True
            PR.IsOnWall = False
            PR.IsSurface = False
            ' Without step keys, the strip is active from stage 0 (FirstStep's default) to nST.
            LastStep = nST

            PR.WallIndex = W_INDEX
            For i = 0 To k
                CHK = " "
                T = AO(i).ToString
                T += vbCrLf
                Try
                VALUE = WINPARA_RET_stripPARAM(T, CHK)
                Select Case CHK

                    Case "Distance"
                        VALUE = VALUE.Trim(Chr(34))
                        LBm = VALUE
                        LBm *= ConvL
                        ' Same token layout as the support elevation line; a token without a
                        ' trailing space skips the rest of this line.
                        idx = CHK.Length + VALUE.Length + 2
                        idx2 = T.IndexOf(" ", idx)
                        tmpSTR = T.Substring(idx, idx2 - idx)
                        idxf1 = CInt(tmpSTR)
                        idx += tmpSTR.Length + 1
                        idx2 = T.IndexOf(" ", idx)
                        tmpSTR = T.Substring(idx, idx2 - idx)
                        idx += tmpSTR.Length + 1
                        idx2 = T.IndexOf(" ", idx)
                        tmpSTR = T.Substring(idx, idx2 - idx)
                        idxf2 = CInt(tmpSTR)
                    ' Width uses the Distance already read, so a Distance line must come before
                    ' the Width line, or LBm is still 0. For example, with DR_Side -1, Xw = 10,
                    ' LBm = 2 and LB = 3, the strip spans X = 5 to 8. With DR_Side 1 and a surface
                    ' X of 10, it spans 12 to 15. Other W_INDEX or DR_Side values leave X at 0.
                    Case "Width" : LB = VALUE : LB *= ConvL
                        Select Case W_INDEX
                            Case 0
                                Select Case DR_Side
                                    Case -1
                                        PR.X(0) = Xw - LB - LBm
                                        PR.X(1) = Xw - LBm
                                    Case 1
                                        PR.X(1) = DS.Stages(0).SurfaceR(0).X + LB + LBm
                                        PR.X(0) = DS.Stages(0).SurfaceR(0).X + LBm
                                End Select
                            Case 1
                                Select Case DR_Side
                                    Case -1
                                        PR.X(1) = Xw - LBm
                                        PR.X(0) = Xw - LBm - LB
                                    Case 1
                                        PR.X(0) = DS.StagesR(0).SurfaceR(0).X + LBm
                                        PR.X(1) = DS.StagesR(0).SurfaceR(0).X + LBm + LB
                                End Select
                        End Select
                    Case "Height"
                        ' Height reuses LB after the Width positions are computed, and gives both
                        ' ends the same elevation at every stage.
                        LB = VALUE : LB *= ConvL
                        For k1 = 0 To nST
                            PR.Z(0, k1) = LB
                            PR.Z(1, k1) = LB
                        Next
                    Case "Pressure"
                        ' For example, Pressure 10 with ConvF = 2 and ConvL = 0.5 gives 10 × 2 /
                        ' 0.25 = 80.
                        PB = VALUE : PB = PB * ConvF / ConvL ^ 2

                    Case "LCActiveFromStep" : FirstStep = VALUE
                    Case "LCActiveToStep" : LastStep = VALUE
                        LastStep = Math.Min(LastStep, nST)
                    Case "Beta"
                        ' Beta is written to every stage of DS, and to the right-wall stage with
                        ' the same index when UseRightWall is set.
                        For k1 = 0 To DS.Stages.GetUpperBound(0)
                            DS.Stages(k1).STRIP_BETA = VALUE
                            If DS.UseRightWall = True Then
                                DS.StagesR(k1).STRIP_BETA = VALUE
                            End If
                        Next
                End Select
                Catch ex As Exception
                End Try
            Next
            ' qX is left at zero.
            For k1 = 0 To nST
                ' The pressure is written for every stage, whether or not the strip is active;
                ' IsActive gates which stages count. Without a Pressure line, PB stays 0.
                PR.qZ(0, k1) = PB
                PR.qZ(1, k1) = PB
            Next
            ' If FirstStep is greater than LastStep, no stage is activated.
            For k1 = FirstStep To LastStep
                PR.IsActive(k1) = True
            Next
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Splits a line into key and first value token in the same way as WINPARA_RET_elplPARAM, but
    ''' trims no quotes; the caller trims the Distance value itself.
    ''' </summary>
    Function WINPARA_RET_stripPARAM(ByRef tempIN As String, ByRef INP As String) As String
        Dim VALUE As String = "~"
        Dim i As Integer
        Try
            i = tempIN.IndexOf(" ")
            Dim t As String
            Dim myLNTH2 As Integer
            t = tempIN.Substring(0, i)
            i += 1
            myLNTH2 = tempIN.IndexOf(" ", i)
            If myLNTH2 = -1 Then
                myLNTH2 = tempIN.IndexOf(vbCrLf, i)
            End If
            VALUE = tempIN.Substring(i, myLNTH2 - i)
            Select Case t
                Case "Distance"
                Case "Width"
                Case "Height"
                Case "Pressure"
                Case "LCActiveFromStep"
                Case "LCActiveToStep"
                Case "Beta"
            End Select

            INP = t
        Catch ex As Exception

        End Try
        Return VALUE
    End Function
#End Region
#Region "Import Functional Load"
    ''' <summary>
    ''' Turns depth and pressure pairs into wall surcharges, one per consecutive pair, appended to
    ''' SUR at position Xw. There is no per-line Try here, so a single failing line ends the whole
    ''' block through the outer Catch, and nothing is added to SUR.
    ''' </summary>
    Public Sub WINPARA_SetFuncLoad(ByRef AO As Object, ByRef SUR() As Surcharge, ByRef W_INDEX As Integer, ByRef Xw As Double, ByVal nST As Integer, ByRef MyUnitSystem As Integer,
                                   ByVal ConvL As Double, ByVal ConvF As Double)
        Dim i As Integer
        Dim ii As Integer
        Dim k As Integer
        Dim T As String
        Dim tmpSTR As String
        Dim t2 As String
        Dim k1 As Integer
        Dim CHK As String = " "
        Dim VALUE As String
        Dim idx As Integer
        Dim idx2 As Integer
        Dim tmpINT As Integer
        Dim idxf1 As Integer
        Dim idxf2 As Integer
        Dim idxL1 As Integer
        Dim idxL2 As Integer
        Dim tmpDBL As Double
        Dim ekst1 As Integer
        Dim ekst2 As Integer
        Dim FUNLOAD As CustomPressureEnvelope
        Dim FirstStep As Integer
        Dim LastStep As Integer
        Dim DZ As Double
        Dim QZ As Double
        ekst1 = -1
        ekst2 = -1
        Try
            k = AO.getUpperbound(0)
            LastStep = nST
            For i = 0 To k
                CHK = " "
                T = AO(i).ToString
                T += vbCrLf
                VALUE = WINPARA_RET_funcloadPARAM(T, CHK)
                Select Case CHK

                    ' Depths and pressures are collected in separate lists, and the nth ZLoad is
                    ' paired with the nth ZLoadValue in order of appearance.
                    Case "ZLoad"
                        VALUE = VALUE.Trim(Chr(34))
                        DZ = VALUE
                        DZ *= ConvL
                        ekst1 += 1
                        ReDim Preserve FUNLOAD.Y(0 To ekst1)
                        FUNLOAD.Y(ekst1) = DZ
                    Case "ZLoadValue"
                        VALUE = VALUE.Trim(Chr(34))
                        QZ = VALUE : QZ *= ConvF / ConvL ^ 2
                        ekst2 += 1
                        ReDim Preserve FUNLOAD.P(0 To ekst2)
                        FUNLOAD.P(ekst2) = QZ
                    Case "LCActiveFromStep"
                        FirstStep = VALUE
                    Case "LCActiveToStep"
                        LastStep = VALUE
                        LastStep = Math.Min(LastStep, nST)
                End Select
            Next
            Dim DIMM As Integer = -1
            ' If no ZLoadValue line was read, FUNLOAD.P holds no array and this throws, so the
            ' block adds no surcharge.
            Dim IDX1 As Integer = FUNLOAD.P.GetUpperBound(0) - 1
            ' A depth without its pressure forms no segment.
            ekst1 = Math.Min(ekst1, ekst2)
            ' At least two paired points are needed, and n points give n - 1 segments.
            If ekst1 > 0 Then
                Try
                    ' A SUR with no array throws here and is treated as empty.
                    DIMM = SUR.GetUpperBound(0)
                Catch ex As Exception
                    DIMM = -1
                End Try
                ' The new entries are appended after the existing ones.
                IDX1 = DIMM + 1
                DIMM = DIMM + ekst1
                ReDim Preserve SUR(0 To DIMM)
                For ii = IDX1 To DIMM
                    ReDim SUR(ii).qX(0 To 1, 0 To nST), SUR(ii).qZ(0 To 1, 0 To nST), SUR(ii).X(0 To 1)
                    ReDim SUR(ii).Z(0 To 1, 0 To nST), SUR(ii).IsActive(0 To nST)
                    SUR(ii).IsOnWall = True
                    SUR(ii).WallIndex = W_INDEX
                    SUR(ii).X(0) = Xw
                    SUR(ii).X(1) = Xw
                    ' The first new entry gets idx2 = 1 and the last gets idx2 = ekst1. For
                    ' example, Y = 0, 2, 5 and P = 10, 20, 30 into an empty SUR give two entries:
                    ' depths 2 to 0 with pressures 20 to 10, then 5 to 2 with 30 to 20.
                    idx2 = ekst1 - (DIMM - ii)
                    For i = 0 To nST
                        SUR(ii).Z(0, i) = FUNLOAD.Y(idx2)
                        SUR(ii).Z(1, i) = FUNLOAD.Y(idx2 - 1)
                        ' The pressures go into qX; qZ stays at the zeros left by ReDim.
                        SUR(ii).qX(0, i) = FUNLOAD.P(idx2)
                        SUR(ii).qX(1, i) = FUNLOAD.P(idx2 - 1)
                    Next
                    For i = FirstStep To LastStep
                        SUR(ii).IsActive(i) = True
                    Next
                Next

            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Splits a line into key and first value token like the other RET functions, and trims double
    ''' quotes from both ZLoad and ZLoadValue.
    ''' </summary>
    Function WINPARA_RET_funcloadPARAM(ByRef tempIN As String, ByRef INP As String) As String
        Dim VALUE As String = "~"
        Dim i As Integer
        Try
            i = tempIN.IndexOf(" ")
            Dim t As String
            Dim myLNTH2 As Integer
            t = tempIN.Substring(0, i)
            i += 1
            myLNTH2 = tempIN.IndexOf(" ", i)
            If myLNTH2 = -1 Then
                myLNTH2 = tempIN.IndexOf(vbCrLf, i)
            End If
            VALUE = tempIN.Substring(i, myLNTH2 - i)
            Select Case t
                Case "ZLoad" : VALUE = VALUE.Trim(Chr(34))
                Case "ZLoadValue" : VALUE = VALUE.Trim(Chr(34))
                Case "LCActiveFromStep"
                Case "LCActiveToStep"
            End Select

            INP = t
        Catch ex As Exception

        End Try
        Return VALUE
    End Function
#End Region
End Module
