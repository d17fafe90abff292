' Reads keyword-value text lines for slabs, slab loads and spring cells ("CELLE"), converts their
' numbers with the caller's length and force factors, and turns them into Support and Slab
' objects. Each WINPARA_Set* reader walks an array of lines. It hands each line to a matching
' WINPARA_RET_* tokenizer, which splits off the keyword and first value, and then stores that
' value in a PARATIE_* record according to the keyword. The WINPARA_Set_*From* builders then map
' those records onto supports, stage activity flags and slab section data. Slab supports have to
' be built before slab loads are applied, because the load step finds its targets by support Type
' 3 and Index, and the slab builder resets every per-stage wL to zero.
Partial Module MOD_ImportParatie
    ''' <summary>
    ''' Fills WR from the lines in AO, one keyword per line. A line with an unknown keyword or a
    ''' failed parse leaves WR untouched, and a later line with the same keyword overwrites an
    ''' earlier one. Unit factors are applied as each value is read, so WR already holds converted
    ''' values when WINPARA_Set_SlabFromWslabs uses it.
    ''' </summary>
    Sub WINPARA_SetSLAB(ByRef AO As Object, ByRef WR As PARATIE_SLAB, ByRef W_INDEX As Integer, ByVal nST As Integer, ByVal MyUnitSystem As Integer, ByVal ConvL As Double, ByVal ConvF As Double, ByVal ConvDX As Double)
        Dim ix2, ix As Integer
        Dim IP1, IP2 As Integer
        Dim tempIN As String
        Dim Uperbound As Integer
        Dim INP As String = " "
        Dim p As String
        Dim tix1, tix2 As Integer
        Dim tempOUT As String
        Try

            Uperbound = AO.getUpperbound(0)
            For ix = 0 To Uperbound
                INP = " "
                ' The appended line break lets the tokenizer end the value at vbCrLf when the
                ' value is the last token on the line.
                tempIN = (AO(ix)).ToString + vbCrLf
                '==========================================================
                Try
                ' If the tokenizer cannot split the line, INP stays " " from above, so no Case
                ' matches and the line is ignored.
                p = WINPARA_RET_slabPARAM(tempIN, INP)
                Select Case INP
                    Case "Id"
                        p = p.Trim(Chr(34))
                        WR.ename = p
                    Case "Elevation"
                        ' The string is converted implicitly; for example "3.5" with ConvL 0.3048
                        ' gives Round(1.0668, 3) = 1.067.
                        WR.Z = p
                        WR.Z = Math.Round(WR.Z * ConvL, 3)
                        ' IP1 points just past "Elevation <value> ". p was not trimmed for this
                        ' keyword, so it keeps the raw token length; for "Elevation 3.5 7 x 9 ",
                        ' IP1 = 9 + 3 + 2 = 14, the start of "7".
                        IP1 = INP.Length + p.Length + 2
                        ix2 = tempIN.IndexOf(" ", IP1)
                        tempOUT = tempIN.Substring(IP1, ix2 - IP1)
                        ' A missing or non-integer token throws, and the Catch then skips the
                        ' rest of this line. Other lines are still read.
                        tix1 = tempOUT
                        IP1 = IP1 + tempOUT.Length + 1
                        ix2 = tempIN.IndexOf(" ", IP1)
                        tempOUT = tempIN.Substring(IP1, ix2 - IP1)
                        ' The middle extra token is skipped, so in the example above tix1 gets 7
                        ' and tix2 gets 9.
                        IP1 = IP1 + tempOUT.Length + 1
                        ix2 = tempIN.IndexOf(" ", IP1)
                        tempOUT = tempIN.Substring(IP1, ix2 - IP1)
                        tix2 = tempOUT
                    Case "OnlyCompression"

                    Case "InitForce"

                    Case "Material"
                        WR.mat = p
                        WR.mat = WR.mat.Trim(Chr(34))
                    Case "LCActiveFromStep"
                        WR.STEP1 = p
                    Case "LCActiveToStep"
                        WR.STEP2 = p
                    Case "Load" 'PARATIM is in ton/m
                        WR.load = p
                        ' Load is divided by length squared, e.g. 2 with ConvF 10 and ConvL 2
                        ' gives 2 × 10 / 4 = 5.
                        WR.load = WR.load * (ConvF / (ConvL ^ 2))
                    Case "Inertia" 'PARATIM is in m^4/m
                        WR.inertia = p
                        ' Inertia is divided by ConvDX to the fourth and by ConvL; ConvDX 0.1 with
                        ' ConvL 1 multiplies it by 10000.
                        WR.inertia = WR.inertia * (1 / (ConvDX ^ 4) / ConvL)
                        WR.inertia = WR.inertia
                    Case "Area"
                        WR.area = p
                        ' Area is divided by ConvDX squared and ConvL; ConvDX 0.1 with ConvL 1
                        ' multiplies it by 100.
                        WR.area = WR.area * 1 / (ConvDX ^ 2) / ConvL
                        WR.area = WR.area

                End Select
                Catch ex As Exception
                End Try

            Next

            For ix = IP2 To IP1
            Next

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Splits one line into a keyword, the text before the first space, returned through INP, and a
    ''' value, the text after that space up to the next space or to vbCrLf. If the line has no
    ''' space, Substring throws, INP keeps the caller's value and "~" is returned. Keywords not
    ''' listed are still returned in INP; the Select only trims double quotes for Id and Material.
    ''' </summary>
    Function WINPARA_RET_slabPARAM(ByRef tempIN As String, ByRef INP As String) As String
        Dim p As String = "~"
        Dim tIN1, tipos As String
        Dim ix2 As Integer
        Dim myIndexPOS2 As Integer
        Try
            ix2 = tempIN.IndexOf(" ")
            tIN1 = tempIN.Substring(0, ix2)
            ix2 = ix2 + 1
            myIndexPOS2 = tempIN.IndexOf(" ", ix2)
            If myIndexPOS2 = -1 Then
                ' This relies on the caller having appended vbCrLf; without it IndexOf returns -1,
                ' Substring throws and "~" comes back.
                myIndexPOS2 = tempIN.IndexOf(vbCrLf, ix2)
            End If
            p = tempIN.Substring(ix2, myIndexPOS2 - ix2)
            Select Case tIN1
                Case "Id"
                    p = p.Trim(Chr(34))

                Case "Elevation"

                Case "OnlyCompression"

                Case "InitForce"

                Case "Material"
                    p = p.Trim(Chr(34))
                Case "Load"

                Case "Inertia"

                Case "Area"

            End Select
            ' INP is set only after the value has been cut out, so a failed parse never pairs a
            ' keyword with "~".
            INP = tIN1
        Catch ex As Exception
        End Try
        Return p
    End Function

    '=========================================================
    Sub WINPARA_Set_SlabFromWslabs(ByRef MySP As Support, ByRef MySTR As Slab, ByRef WR As PARATIE_SLAB, ByVal SPindex As Integer, ByRef Windex As Integer, ByRef WindexEnd As Integer, ByRef X1 As Double, ByRef X2 As Double, ByRef Zexc As Double, ByVal nST As Integer, ByRef MAT_NAME() As String, ByRef MAT_E() As Double, ByVal MyU As Integer, ByRef MAT_TypeDeep() As Integer, ByRef MAT_IndexDeep() As Integer, ByRef MCONC() As StructuralMaterial, ByVal ConvL As Double)
        Dim mycoord As Integer
        Dim Actual_NconcMat As Integer
        Dim conv As Double = 1
        Redim_Support_Nstages(MySP, nST, Windex)
        MySP.WallIndexEnd = WindexEnd
        MySP.WallIndex = Windex
        ' Stages STEP1 to nST are switched on, and the next block switches off those after STEP2.
        ' STEP1 2, STEP2 4 and nST 6 leave stages 2–4 active and 5–6 inactive; if STEP2 is below
        ' STEP1, such as 0, the slab stays active to nST.
        For mycoord = WR.STEP1 To nST
            MySP.IsActive(mycoord) = True
        Next

        If WR.STEP2 + 1 > WR.STEP1 Then
            For mycoord = WR.STEP2 + 1 To nST
                MySP.IsActive(mycoord) = False
            Next
        End If

        ' conv turns the unit width S into section units: 12 for MyU 1, 100 for MyU 2 and 1 for
        ' any other value.
        Select Case MyU
            Case 1
                conv = 12
            Case 2
                conv = 100
        End Select

        With MySP
            .Angle = 180
            .Z = WR.Z
            .Type = 3 'slab type
            ' The support sits at the smaller X and Lfree is the span, whichever order X1 and X2
            ' come in.
            .X = Math.Min(X1, X2)

            .Lfix = 0
            .Lfree = Math.Abs(X2 - X1)

            .MomentEffective = 100
            .S = 1
            .Index = SPindex
            ' If the prestress arrays hold fewer than nST + 1 entries, the exception stops the
            ' reset part-way without failing the import.
            Try
                For mycoord = 0 To nST
                    .IsPrestressed(mycoord) = False
                    .Prestress(mycoord) = 0
                Next
            Catch ex As Exception
            End Try


        End With


        With MySTR
            .Name = WR.ename
            .nLbot = 0
            .nLtop = 0
            .UseMultipleLayers = False
            SlabResetReinforcementLayers(MySTR, 0, 0)
        End With

        Dim K As Double = 1.0#

        ' Only the first material whose name equals WR.mat is used; K stays 1 if none matches.
        For mycoord = 0 To MAT_NAME.GetUpperBound(0)
            If MAT_NAME(mycoord) = WR.mat Then
                K = MAT_E(mycoord)
                ' When MAT_TypeDeep is not 1, a new MCONC entry is appended and named by its
                ' index, e.g. "3 copy of " plus the name when MCONC held indices 0–2. Otherwise
                ' MAT_IndexDeep gives the existing index.
                If MAT_TypeDeep(mycoord) <> 1 Then 'new material
                    Try
                        Actual_NconcMat = MCONC.GetUpperBound(0)
                        Actual_NconcMat = Actual_NconcMat + 1
                        ReDim Preserve MCONC(Actual_NconcMat)
                        MCONC(Actual_NconcMat).Name = CStr(Actual_NconcMat) + " copy of " + MAT_NAME(mycoord)
                        MCONC(Actual_NconcMat).E = K
                        ReDim Preserve MCONC(Actual_NconcMat).Ft(0)
                        ReDim Preserve MCONC(Actual_NconcMat).Fta(0)
                        ReDim Preserve MCONC(Actual_NconcMat).Fut(0)
                        ReDim Preserve MCONC(Actual_NconcMat).TH(0)
                    Catch ex As Exception
                        ' If the append throws, the section falls back to concrete index 0.
                        Actual_NconcMat = 0
                    End Try
                Else
                    Actual_NconcMat = MAT_IndexDeep(mycoord)
                End If
                MySTR.ConcMatIndex = Actual_NconcMat
                MySTR.RebarMatIndex = 0
                Exit For
            End If
        Next mycoord

        With MySTR
            .E = K
            If MyU = 2 Then
                ' Fc is derived from E. For MyU 2, E is scaled by 0.145 before the division by 57,
                ' and the square is divided by 0.145 before the division by 1000.
                .Fc = Math.Round(((0.145 * .E / 57) ^ 2) / 0.145, 1) / 1000
                .Fy = 515
            ElseIf MyU = 1 Then
                ' For example, E = 3605 gives (3605 / 57)² ≈ 4000, which is rounded to one decimal
                ' and divided by 1000 to give about 4.0.
                .Fc = Math.Round(((.E) / 57) ^ 2, 1) / 1000
                .Fy = 60

            End If
            ' With no name match above, K stays 1 and no concrete material receives this Fc.
            If mycoord <= MAT_NAME.GetUpperBound(0) Then
                MCONC(Actual_NconcMat).Fc = .Fc
                MCONC(Actual_NconcMat).g = 0
                MCONC(Actual_NconcMat).FcTP = 10
            End If


            .IsRect = True
            .IsSpiral = False
            .IsCustom = False
            .IsTbeam = False

            ' With S = 1, A is the converted area rounded to 3 decimals. D multiplies the area by
            ' ConvL again and divides it by conv, so area 0.25 with ConvL 1 and MyU 2 gives D
            ' 0.0025 and Bf = Bw = 100.
            .A = Math.Round(WR.area * MySP.S, 3)
            .D = WR.area * ConvL / conv
            .Bf = MySP.S * conv
            .Bw = MySP.S * conv
            .Tw = 0
            .Tf = 0


            .NRbot(0) = 8
            .NRtop(0) = 8
            ' Cover is D / 4 capped at 4; a D of 10 gives 2.5.
            .Cbot(0) = Math.Min(4, .D / 4)
            .Ctop(0) = .Cbot(0)
            .Ixx = WR.inertia
            ' Iyy uses the rectangle formula D·Bf³/12, while Ixx takes the converted inertia from
            ' WR instead of deriving it from D.
            .Iyy = (0.08333333333333333 * .D * (.Bf ^ 3))
            .W = WR.load * ConvL

            .MyColor = Color.LightGray

            .RBot(0).D = 1
            .RBot(0).Name = "D10"
            ' Each bar area is π/4, the area of a bar whose diameter D is 1.
            .RBot(0).Ast = (0.7853981633974483)
            .RTop(0).Name = "D10"
            .RTop(0).D = 1
            .RTop(0).Ast = (0.7853981633974483)

            .Rv.Ast = 0
            .Rv.D = 0
            .Rv.Name = " "

            .Sh = 5
            .Sv = 5

            ' With 8 bars, AsBot = AsTop = 8 × 0.785 = 6.28.
            .AsBot(0) = .RBot(0).Ast * .NRbot(0)
            .AsTop(0) = .RTop(0).Ast * .NRtop(0)

        End With

        ' Per-stage loads start at zero. WINPARA_Set_SlabLoadFromWslabload fills this array later,
        ' so any values it wrote before this call would be wiped.
        For mycoord = 0 To nST
            MySP.wL(mycoord) = 0
        Next

    End Sub
    '========================================================
    Function WINPARA_RET_slabLOAD(ByRef tempIN As String, ByRef INP As String) As String
        Dim p As String = "~"
        Dim tIN1 As String
        Dim ix2 As Integer
        Dim myIndexPOS2 As Integer
        Try
            ix2 = tempIN.IndexOf(" ")
            tIN1 = tempIN.Substring(0, ix2)
            ix2 = ix2 + 1
            myIndexPOS2 = tempIN.IndexOf(" ", ix2)
            If myIndexPOS2 = -1 Then
                myIndexPOS2 = tempIN.IndexOf(vbCrLf, ix2)
            End If
            p = tempIN.Substring(ix2, myIndexPOS2 - ix2)
            Select Case tIN1
                Case "IdLCX"

                Case "SlabID"
                    p = p.Trim(Chr(34))
                Case "Value"

                Case "LCActiveFromStep"

                Case "LCActiveToSTEP"
            End Select
            INP = tIN1
        Catch ex As Exception
        End Try
        Return p
    End Function

    ''' <summary>
    ''' Fills a slab load record WR from the lines in AO in the same way as WINPARA_SetSLAB,
    ''' converting Value to force per length squared.
    ''' </summary>
    Sub WINPARA_SetSLABload(ByRef AO As Object, ByRef WR As PARATIE_SlabLoad, ByRef W_INDEX As Integer, ByVal nST As Integer, ByVal MyUnitSystem As Integer, ByVal ConvL As Double, ByVal ConvF As Double, ByVal ConvDX As Double)
        Dim ix2, ix As Integer
        Dim IP1, IP2 As Integer
        Dim tempIN As String
        Dim Uperbound As Integer
        Dim INP As String = " "
        Dim p As String
        Dim tix1, tix2 As Integer
        Dim tempOUT As String
        Try

            Uperbound = AO.getUpperbound(0)
            For ix = 0 To Uperbound
                INP = " "
                tempIN = (AO(ix)).ToString + vbCrLf
                '==========================================================
                Try
                p = WINPARA_RET_slabLOAD(tempIN, INP)
                Select Case INP
                    Case "IdxLC"
                        ' The tokenizer trims quotes only for SlabID, so IdxLC quotes are removed
                        ' here.
                        p = p.Trim(Chr(34))
                        WR.idxLC = p
                    Case "SlabID"
                        WR.SlabID = p
                    Case "Value"
                        WR.Value = p
                        ' ^ binds before /, so Value 3 with ConvF 10 and ConvL 2 gives Round(3 ×
                        ' 10 / 4, 4) = 7.5.
                        WR.Value = Math.Round(WR.Value * ConvF / ConvL ^ 2, 4)
                        IP1 = INP.Length + p.Length + 2
                        ix2 = tempIN.IndexOf(" ", IP1)
                        tempOUT = tempIN.Substring(IP1, ix2 - IP1)
                        tix1 = tempOUT
                        IP1 = IP1 + tempOUT.Length + 1
                        ix2 = tempIN.IndexOf(" ", IP1)
                        tempOUT = tempIN.Substring(IP1, ix2 - IP1)
                        IP1 = IP1 + tempOUT.Length + 1
                        ix2 = tempIN.IndexOf(" ", IP1)
                        tempOUT = tempIN.Substring(IP1, ix2 - IP1)
                        tix2 = tempOUT
                    Case "LCActiveFromStep"
                        WR.LCActiveFromStep = p
                    Case "LCActiveToStep"
                        WR.LCActiveToStep = p
                End Select
                Catch ex As Exception
                End Try

            Next

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Writes WR.Value into the per-stage loads wL of every slab support tied to the slab named
    ''' WR.SlabID. The slab's position in WSLB selects its support Index from WIN_SlabIndex, which
    ''' must match the SPindex that was given to WINPARA_Set_SlabFromWslabs for that slab.
    ''' </summary>
    Sub WINPARA_Set_SlabLoadFromWslabload(ByRef MySP() As Support, ByRef WR As PARATIE_SlabLoad, ByRef WSLB() As PARATIE_SLAB, ByVal SPindex As Integer, ByRef Windex As Integer, ByRef WindexEnd As Integer, ByRef X1 As Double, ByRef X2 As Double, ByRef Zexc As Double, ByVal nST As Integer, ByVal MyU As Integer, ByVal ConvF As Double, ByVal WIN_SlabIndex() As Integer)
        Dim mycoord As Integer
        Dim conv As Double = 1
        Try
            For mycoord = 0 To WSLB.GetUpperBound(0)
                ' Every slab record with that name is processed, not only the first one.
                If WR.SlabID = WSLB(mycoord).ename Then
                    Dim WallIndex As Integer = WIN_SlabIndex(mycoord)
                    Dim i1 As Integer = WR.LCActiveFromStep
                    ' Stages past nST are dropped, so From 2, To 10 and nST 6 write stages 2 to 6;
                    ' if From is above the clipped To, nothing is written.
                    Dim i2 As Integer = Math.Min(WR.LCActiveToStep, nST)
                    Dim iLC, ix As Integer
                    For iLC = 0 To MySP.GetUpperBound(0)
                        ' Type and Index must both match, so a support of another type with the
                        ' same Index is left alone.
                        If MySP(iLC).Type = 3 And MySP(iLC).Index = WallIndex Then '3 slab
                            ' Stages outside this record's range keep the loads that earlier
                            ' records for the same slab set.
                            ReDim Preserve MySP(iLC).wL(nST)
                            For ix = i1 To i2
                                MySP(iLC).wL(ix) = WR.Value
                            Next
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
        End Try


    End Sub

#Region "CELLE"
    ''' <summary>
    ''' Reads a spring cell record. Rigidity is held in a local until every line is read, so it and
    ''' TranslationSpring may come in either order, and TranslationSpring then decides whether that
    ''' value becomes a rotational or a translational stiffness.
    ''' </summary>
    Sub WINPARA_SetCELA(ByRef AO As Object, ByRef WR As PPARATIE_CELA, ByRef W_INDEX As Integer, ByVal nST As Integer, ByVal MyUnitSystem As Integer, ByVal ConvL As Double, ByVal ConvF As Double)
        Dim ix2, ix As Integer
        Dim IP1, IP2 As Integer
        Dim tempIN As String
        Dim Uperbound As Integer
        Dim INP As String = " "
        Dim p As String
        Dim tix1, tix2 As Integer
        Dim tempOUT As String
        Dim kr, kt As Double
        Dim krt As Integer

        Try


            Uperbound = AO.getUpperbound(0)
            For ix = 0 To Uperbound
                tempIN = (AO(ix)).ToString + vbCrLf
                INP = " "
                '==========================================================
                Try
                p = WINPARA_RET_celaPARAM(tempIN, INP)
                Select Case INP

                    Case "Id"
                        p = p.Trim(Chr(34))
                        WR.ename = p
                    Case "Elevation"
                        WR.z = p
                        WR.z = Math.Round(WR.z * ConvL, 3)
                        ' This is the same token walk as the Elevation case in WINPARA_SetSLAB,
                        ' starting just past the raw value.
                        IP1 = INP.Length + p.Length + 2
                        ix2 = tempIN.IndexOf(" ", IP1)
                        tempOUT = tempIN.Substring(IP1, ix2 - IP1)
                        tix1 = tempOUT
                        IP1 = IP1 + tempOUT.Length + 1
                        ix2 = tempIN.IndexOf(" ", IP1)
                        tempOUT = tempIN.Substring(IP1, ix2 - IP1)
                        IP1 = IP1 + tempOUT.Length + 1
                        ix2 = tempIN.IndexOf(" ", IP1)
                        tempOUT = tempIN.Substring(IP1, ix2 - IP1)
                    Case "Rigidity"
                        kr = p
                    Case "TranslationSpring"
                        ' TranslationSpring must be an integer. A non-integer value throws and
                        ' leaves krt as it was, which is 0 if it was never set.
                        krt = p

                    Case "Material"
                        WR.mat = p
                        WR.mat = WR.mat.Trim(Chr(34))
                    Case "LCActiveFromStep"
                        WR.STEP1 = p
                    Case "LCActiveToStep"
                        WR.STEP2 = p

                End Select
                Catch ex As Exception
                End Try
            Next


            ' krt 0 makes Rigidity rotational, scaled by ConvF/ConvL, and krt 1 makes it
            ' translational, scaled by ConvF/ConvL². Rigidity 50 with ConvF 10 and ConvL 2 gives
            ' kr 250 or kt 125. Any other krt leaves WR.kr and WR.kt unchanged.
            Select Case krt
                Case 0
                    WR.kr = kr
                    WR.kr = WR.kr * (ConvF / ConvL)
                    WR.kt = 0
                Case 1
                    WR.kt = kr
                    WR.kt = WR.kt * (ConvF / (ConvL ^ 2))
                    WR.kr = 0
            End Select

            ' The stored index is what WINPARA_Set_SupportFromCELA falls back to when it is given
            ' a negative Windex.
            WR.Windex = W_INDEX

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Uses the same splitting as the other tokenizers, but only Id has its quotes trimmed here, so
    ''' the caller removes the quotes from Material.
    ''' </summary>
    Function WINPARA_RET_celaPARAM(ByRef tempIN As String, ByRef INP As String) As String
        Dim p As String = "~"
        Dim tIN1, tipos As String
        Dim ix2 As Integer
        Dim myIndexPOS2 As Integer
        Try
            ix2 = tempIN.IndexOf(" ")
            tIN1 = tempIN.Substring(0, ix2)
            ix2 = ix2 + 1
            myIndexPOS2 = tempIN.IndexOf(" ", ix2)
            If myIndexPOS2 = -1 Then
                myIndexPOS2 = tempIN.IndexOf(vbCrLf, ix2)
            End If
            p = tempIN.Substring(ix2, myIndexPOS2 - ix2)
            Select Case tIN1
                Case "Id"
                    p = p.Trim(Chr(34))
                Case "Elevation"

                Case "Rigidity"

                Case "TranslationSpring"

                Case "LCActiveFromStep"

                Case "LCActiveToStep"

            End Select
            INP = tIN1
        Catch ex As Exception
        End Try
        Return p
    End Function

    ''' <summary>
    ''' Builds a cell support from WR, setting its stage flags, position and the stiffnesses kROT
    ''' and kT.
    ''' </summary>
    Sub WINPARA_Set_SupportFromCELA(ByRef MySP As Support, ByRef WR As PPARATIE_CELA, ByVal SPindex As Integer, ByRef Windex As Integer, ByRef WindexEnd As Integer, ByRef X1 As Double, ByVal nST As Integer, ByVal MyU As Integer)
        Dim mycoord As Integer

        Dim conv As Double = 1
        Redim_Support_Nstages(MySP, nST, Windex)
        ' Only a negative Windex falls back to the wall index saved in the record.
        If Windex < 0 Then
            MySP.WallIndex = WR.Windex
        End If

        MySP.WallIndexEnd = -1
        ' Only stages STEP1 to min(nST, STEP2) are set active here; STEP1 1, STEP2 9 and nST 5
        ' give stages 1–5.
        For mycoord = WR.STEP1 To Math.Min(nST, WR.STEP2)
            MySP.IsActive(mycoord) = True
        Next

        Select Case MyU
            Case 1
                conv = 12
            Case 2
                conv = 100
        End Select

        With MySP
            .Angle = 0
            .Z = WR.z
            .Type = 5 'CELLE
            .X = X1

            .Lfix = 1
            .Lfree = 1
            .S = 1
            .Index = SPindex


            .UseElastoPlastic = False


            .kROT = WR.kr
            .kT = WR.kt

            ' kT is divided by the width factor, so for MyU 1 a kt of 1200 becomes 100; kROT is
            ' not scaled.
            Select Case MyU
                Case 1
                    .kT = .kT * (1 / 12)
                Case 2
                    .kT = .kT * (1 / 100)
            End Select

        End With


    End Sub
#End Region

End Module
