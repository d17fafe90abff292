' Converts element records from a Paratie import into this program's supports: a wire record
' becomes an anchor (Support plus Tieback), and a truss record becomes either a strut (Support
' plus Strut) or a tieback. WINPARA_SetTrus first fills a PARATIE_TRUS from "key value" text
' lines, using WINPARA_RET_trusPARAM to split each line and applying unit conversions; the Set
' routines then read that record. Each Set routine sizes the support's per-stage arrays, marks the
' active stage range, applies prestress at the first stage and looks up the record's material name
' in MAT_NAME. That lookup may append a copy of the material to the shared MREB or MSTL arrays.
' Section and capacity values then come from the record's length or area and from defaults chosen
' by the unit system MyU.
Partial Module MOD_ImportParatie
    'ANCHOR
    Public Sub WINPARA_Set_AnchorFromWire(ByRef MySP As Support, ByRef MyTB As Tieback, ByRef WR As PARATIE_WIRE, ByRef Windex As Integer, ByRef TBindex As Integer, ByRef X As Double, ByRef Zexc As Double, ByVal nST As Integer, ByRef MAT_NAME() As String, ByRef MAT_E() As Double, ByVal MyU As Integer, _
                                             ByRef MAT_TypeDeep() As Integer, ByRef MAT_IndexDeep() As Integer, ByRef MREB() As StructuralMaterial, ByRef MAT_PARR() As Integer)
        ' Builds an anchor from a wire record; a negative Windex means the wall index is taken
        ' from the record instead of the caller.
        Dim i As Integer, j As Integer, J2 As Integer, pinit As Double, Ltot As Double, E As Double, Freg As Double
        Dim Cl1 As Double, Cl2 As Double
        ' Minimum derived lengths are 15 by default; both statements after Then are conditional,
        ' so with MyU = 2 they become 5 (fixed) and 3 (free).
        Dim minLfix As Double = 15.0, minLfree As Double = 15.0
        If (MyU = 2) Then minLfix = 5.0 : minLfree = 3.0

        ' Must run before any stage-indexed array (IsActive, IsPrestressed, Prestress) is written
        ' below.
        Call Redim_Support_Nstages(MySP, nST, Windex)
        If (Windex < 0) Then
            MySP.WallIndex = WR.Windex
        End If
        ' A zero spacing is treated as 1 so the prestress and area scaling by S below do not
        ' collapse to zero.
        If WR.mySTEP = 0.0 Then
            MySP.S = 1.0
        Else
            MySP.S = WR.mySTEP
        End If
        MySP.Angle = WR.alpha
        MySP.Z = WR.Z
        If (Windex >= 0) Then MySP.WallIndex = Windex
        MySP.WallIndexEnd = -1
        MySP.Type = 0
        MySP.X = X

        ' With no length given, lengths come from the depth below excavation: Z - Zexc = 8 with
        ' MyU = 2 gives Lfree 6 and Lfix 4, which is raised to the minimum 5. The minima are not
        ' applied when WR.L is given.
        If (WR.L = 0) Then
            MySP.Lfree = Math.Round(0.75 * (MySP.Z - Zexc), 2)
            MySP.Lfix = Math.Round(0.5 * (MySP.Z - Zexc), 2)
            MySP.Lfix = Math.Max(MySP.Lfix, minLfix)
            MySP.Lfree = Math.Max(MySP.Lfree, minLfree)
        Else
            MySP.Lfree = Math.Round(0.75 * WR.L, 2)
            MySP.Lfix = Math.Round(0.5 * WR.L, 2)

        End If


        ' Stages STEP1 through STEP2 are active, capped at nST; if STEP1 exceeds the cap, no stage
        ' is activated.
        For j = WR.STEP1 To Math.Min(nST, WR.STEP2)
            MySP.IsActive(j) = True
        Next
        MySP.Index = TBindex


        ' Prestress is the per-width force times spacing, set only at the first active stage; any
        ' exception here leaves the support unprestressed.
        Try
            pinit = WR.pinit * MySP.S
            If (pinit <> 0.0) Then
                MySP.IsPrestressed(WR.STEP1) = True
                MySP.Prestress(WR.STEP1) = pinit
            End If
        Catch ex As Exception

        End Try


        ' Freg stays 1 if no material name matches; Exit For makes the first matching name win.
        Freg = 1.0
        For i = 0 To MAT_NAME.GetUpperBound(0)
            If MAT_NAME(i) = WR.mat Then
                j = i
                Freg = MAT_E(i)

                ' Materials whose deep type is not 2 get a new MREB entry with E from the import
                ' table and strengths copied from MREB(0). MAT_PARR records which import material
                ' the new entry came from. Type 2 reuses the mapped index MAT_IndexDeep(i). If
                ' appending fails, index 0 is used.
                If (MAT_TypeDeep(i) <> 2) Then
                    Try

                        j = MREB.GetUpperBound(0)
                        j += 1
                        ReDim Preserve MREB(j)

                        MREB(j).Name = j & " copy of " & MAT_NAME(i) & " " & j
                        MREB(j).E = Freg
                        ReDim Preserve MREB(j).Ft(0)
                        ReDim Preserve MREB(j).Fut(0)
                        ReDim Preserve MREB(j).Fta(0)
                        ReDim Preserve MREB(j).Fut(0)
                        ReDim Preserve MREB(j).TH(0)
                        MREB(j).Fb = MREB(0).Ft(0)
                        MREB(j).Ft(0) = MREB(0).Ft(0)
                        MREB(j).Fut(0) = MREB(0).Fut(0)
                        MREB(j).Fta(0) = MREB(0).Ft(0)

                        ReDim Preserve MAT_PARR(j)
                        MAT_PARR(j) = i

                    Catch ex As Exception
                        j = 0
                    End Try
                Else
                    j = MAT_IndexDeep(i)
                End If
                MyTB.RebarMatIndex = j
                MyTB.Fy = MREB(j).Ft(0)
                MyTB.ConcMatIndex = 0

                Exit For
            End If
        Next i

        ' pinit is reused here as a reference stress (12 or 100 by unit system) for the free-area
        ' estimate below.
        Select Case MyU
            Case 1
                pinit = 12.0
            Case 2
                pinit = 100.0
        End Select
        ' Effective length counts the whole free part and half the fixed part, e.g. Lfree 15 and
        ' Lfix 10 give 20.
        Ltot = MySP.Lfree + 0.5 * MySP.Lfix

        ' Area estimate: Ltot 20, S 1 and pinit 12 give 20 * 144 = 2880, then scaled by WR.a_L;
        ' the result is stored in Afree.
        E = Ltot * MySP.S * (pinit ^ 2)
        E = E * WR.a_L

        MySP.Rfix = 50.0

        MyTB.Afree = E
        MyTB.Nstrands = 1.0
        ' Diameter of one strand with area E, from A = pi d^2 / 4; the fixed zone is given five
        ' times that diameter.
        MyTB.Dstrand = Math.Round(Math.Sqrt(4.0 * E / Math.PI), 9)

        MyTB.Dfix = Math.Round(MyTB.Dstrand * 5.0, 3)
        MyTB.Afix = Math.PI * (MyTB.Dfix ^ 2) / 4.0

        MyTB.BarName = "From Paratie"

        ' The pinit values set here are replaced right after by the material strength; only Fc and
        ' the two limits carry forward.
        Select Case MyU
            Case 1
                pinit = 60.0
                MyTB.Fc = 4.0
                Cl1 = 2.0
                Cl2 = 4.0

            Case 2
                pinit = 515.0
                MyTB.Fc = 20.0
                Cl1 = 100.0
                Cl2 = 200.0


        End Select
        ' Yield comes from the matched material; with no match, RebarMatIndex keeps whatever the
        ' tieback already held.
        j = MyTB.RebarMatIndex
        pinit = MREB(j).Ft(0)
        MyTB.Fy = pinit
        MyTB.Clim1 = Cl1
        MyTB.Clim2 = Cl2
        MyTB.Cmult = 3.0
        MyTB.DFRmult = 3.0
        MyTB.UseC_mult = False
        MyTB.UseDFR_mult = False
        MyTB.UseHelical = False
        MyTB.Name = WR.ename

        MyTB.aC1 = 0.8
        MyTB.aC2 = 0.5
        MyTB.UseAdhesionFactors = False
        MyTB.UseDFR_mult = False
        MyTB.UserGeoCap = False
        MyTB.FixColor = Color.LightGray
        MyTB.StrandColor = Color.Black
        MyTB.AllSTR = 0.65

        ' Capacities chain from Fmax: with Fmax 1000, FallGEO = 1000 / 1.5 ≈ 666.7 and Fall = 0.65
        ' * 1000 = 650.
        MyTB.Fmax = Math.Round(pinit * MyTB.Afree, 0)
        MyTB.IsPressured = False
        MyTB.FSgeo = 1.5
        MyTB.FmaxGEO = MyTB.Fmax
        MyTB.FallGEO = MyTB.FmaxGEO / MyTB.FSgeo
        MyTB.Fall = MyTB.AllSTR * MyTB.Fmax

        MyTB.UseWire = True
        MyTB.Efree = Freg

        ' The fixed-zone modulus is one eighth of the material modulus used for the free length.
        MyTB.Efix = Math.Round(Freg / 8.0, 3)
    End Sub


    ''' <summary>
    ''' Reads each line of AO into WR by key. Any exception stops the loop, keeping the fields
    ''' already set.
    ''' </summary>
    Public Sub WINPARA_SetTrus(ByRef AO As Object, ByRef WR As PARATIE_TRUS, ByRef W_INDEX As Integer, ByVal nST As Integer, ByVal MyUnitSystem As Integer, ByVal ConvL As Double, ByVal ConvF As Double, ByVal ConvDX As Double)
        Dim k As Integer, J2 As Integer, kTmp As Double
        Dim KC As Integer, KS As Integer, KA As Integer, i As Integer, j As Integer
        Dim TMP As String = " "
        Dim TMP0 As String
        Dim TMPI As String, INDEX As Integer
        Dim INPUTSTR As String
        Dim stage1 As Integer, stage2 As Integer
        Try
            KA = AO.getUpperbound(0)
            For k = 0 To KA
                TMP = " "
                ' The appended CrLf gives the last token a terminator that WINPARA_RET_trusPARAM
                ' can search for.
                INPUTSTR = AO(k).ToString + vbCrLf
                TMP0 = WINPARA_RET_trusPARAM(INPUTSTR, TMP)
                ' TMP is reset to a blank before each line, so a line the splitter cannot parse
                ' matches no case and is skipped.
                Select Case TMP
                    Case "Id" : WR.ename = TMP0.Trim(Chr(34))
                    Case "Elevation"
                        WR.z = TMP0
                        ' KC skips the key, the value and their two separating spaces: in
                        ' "Elevation -3.5 2 ...", 9 + 4 + 2 = 15 points at "2". The next token
                        ' becomes stage1, the one after it is skipped, and the third becomes
                        ' stage2. Each token here must be followed by a space.
                        KC = TMP.Length + TMP0.Length + 2
                        j = INPUTSTR.IndexOf(" ", KC)
                        TMPI = INPUTSTR.Substring(KC, j - KC)
                        stage1 = CInt(TMPI)
                        KC = KC + (TMPI.Length + 1)
                        j = INPUTSTR.IndexOf(" ", KC)
                        TMPI = INPUTSTR.Substring(KC, j - KC)
                        KC = KC + (TMPI.Length + 1)
                        j = INPUTSTR.IndexOf(" ", KC)
                        TMPI = INPUTSTR.Substring(KC, j - KC)
                        stage2 = CInt(TMPI)

                        ' The elevation is converted by the length factor after the text value has
                        ' been assigned.
                        WR.z = Math.Round(WR.z * ConvL, 3)
                    Case "OnlyCompression"
                        WR.OnlyCompression = CBool(TMP0)
                    Case "InitForce"
                        WR.Pinit = TMP0
                        ' The initial force is a force per length, so it is scaled by ConvF /
                        ' ConvL.
                        WR.Pinit = WR.Pinit * ConvF / ConvL
                    Case "Material"
                        WR.mat = TMP0
                        WR.mat = WR.mat.Trim(Chr(34))
                    Case "LCActiveFromStep" : WR.STEP1 = CInt(TMP0)
                    Case "LCActiveToStep" : WR.STEP2 = CInt(TMP0)
                    Case "Area"
                        WR.th = CDbl(TMP0)
                        ' Area is divided by the square of the section-dimension factor ConvDX.
                        WR.th = WR.th / (ConvDX) ^ 2.0
                End Select
            Next k
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Returns the value token of a "key value ..." line and passes the key back through INP. The
    ''' value ends at the next space or else at CrLf. A line without a space, or a value with no
    ''' terminator, returns "~" and leaves INP unchanged.
    ''' </summary>
    Public Function WINPARA_RET_trusPARAM(ByRef tempIN As String, ByRef INP As String) As String
        Dim K As Integer, i As Integer

        Dim tempstr As String = ""
        Dim temp As String = "~"
        Try
            K = tempIN.IndexOf(" ")
            tempstr = tempIN.Substring(0, K) : K = K + 1
            i = tempIN.IndexOf(" ", K)
            If (i = -1) Then i = tempIN.IndexOf(vbCrLf, K)

            temp = tempIN.Substring(K, i - K)

            ' Only Id and Material have their surrounding double quotes stripped; other values are
            ' returned as found.
            Select Case tempstr
                Case "Id" : temp = temp.Trim(Chr(34))
                Case "Elevation"
                Case "OnlyCompression"
                Case "InitForce"
                Case "Material" : temp = temp.Trim(Chr(34))
                Case "LCActiveFromStep"
                Case "LCActiveToStep"
                Case "Area"

            End Select

            INP = tempstr
        Catch ex As Exception

        End Try
        Return temp
    End Function

    ''' <summary>
    ''' Builds a strut between two walls: it sits at the smaller X, and its free length is the
    ''' horizontal distance between X1 and X2, with no fixed length.
    ''' </summary>
    Public Sub WINPARA_Set_StrutFromTrus(ByRef MySP As Support, ByRef MySTR As Strut, ByRef WR As PARATIE_TRUS, ByVal SPindex As Integer, _
                                         ByRef Windex As Integer, ByRef WindexEnd As Integer, _
                                         ByRef X1 As Double, ByRef X2 As Double, ByRef Zexc As Double, _
                                         ByVal nST As Integer, ByRef MAT_NAME() As String, ByRef MAT_E() As Double, ByVal MyU As Integer, _
                                         ByRef MAT_TypeDeep() As Integer, ByRef MAT_IndexDeep() As Integer, ByRef MSTL() As StructuralMaterial, ByRef MAT_PARS() As Integer)
        Dim i As Integer, j As Integer, pinit As Double, Freg As Double, E As Double, Tpipe As Double
        Call Redim_Support_Nstages(MySP, nST, Windex)
        MySP.WallIndexEnd = WindexEnd
        MySP.Angle = 180
        MySP.Z = WR.z
        MySP.WallIndex = Windex
        MySP.Type = 1
        MySP.X = Math.Min(X1, X2)
        MySP.Lfix = 0.0
        MySP.Lfree = Math.Abs(X2 - X1)
        ' Tension is allowed unless the record is flagged compression-only.
        If (WR.OnlyCompression = True) Then
            MySP.AllowTension = False
        Else
            MySP.AllowTension = True
        End If

        For j = WR.STEP1 To Math.Min(nST, WR.STEP2)
            MySP.IsActive(j) = True
        Next
        MySP.S = 1.0
        MySP.Index = SPindex

        Try
            pinit = WR.Pinit * MySP.S
            If (pinit <> 0.0) Then
                MySP.IsPrestressed(WR.STEP1) = True
                MySP.Prestress(WR.STEP1) = pinit
            End If
        Catch ex As Exception

        End Try

        E = 1.0
        MySTR.Name = WR.ename
        For i = 0 To MAT_NAME.GetUpperBound(0)
            If (MAT_NAME(i) = WR.mat) Then
                E = MAT_E(i)
                ' Unlike the anchor rebar case, a copy is appended to MSTL whenever the deep type
                ' is not 0, with strengths from MSTL(0) and MAT_PARS mapping it back to import
                ' material i.
                If (MAT_TypeDeep(i) <> 0) Then
                    Try
                        j = MSTL.GetUpperBound(0)
                        j += 1
                        ReDim Preserve MSTL(j)
                        ReDim Preserve MSTL(j).Ft(0)

                        ReDim Preserve MSTL(j).Fta(0)
                        ReDim Preserve MSTL(j).Fut(0)
                        ReDim Preserve MSTL(j).TH(0)

                        MSTL(j).Name = j & " copy of " & MAT_NAME(i)
                        MSTL(j).E = E
                        MSTL(j).Fb = MSTL(0).Ft(0)
                        MSTL(j).Ft(0) = MSTL(0).Ft(0)
                        MSTL(j).Fut(0) = MSTL(0).Fut(0)
                        MSTL(j).Fta(0) = MSTL(0).Ft(0)

                        ReDim Preserve MAT_PARS(j)
                        MAT_PARS(j) = i

                    Catch ex As Exception
                        j = 0
                    End Try
                Else
                    j = MAT_IndexDeep(i)
                End If
                MySTR.ConcMatIndex = 0
                MySTR.SteelMatIndex = j
                Exit For
            End If
        Next i
        MySTR.E = E
        MySTR.IsPipe = True
        MySTR.IsBeam = False
        MySTR.IsComposite = False
        MySTR.IsCustom = False
        MySTR.IsFlat = False
        Freg = 1.0
        ' S is fixed to 1 above, so the strut area equals the converted record area rounded to 3
        ' decimals.
        MySTR.A = Math.Round(WR.th * MySP.S * Freg, 3)
        Select Case MyU
            Case 1
                pinit = 60.0
                Tpipe = 0.75
            Case 2
                pinit = 275.0
                Tpipe = 2.0
                ' In unit system 2, large areas get a thicker wall: A = 1000 gives sqrt(4000 /
                ' 21.991...) ≈ 13.487.
                If (MySTR.A > 500.0) Then
                    Tpipe = Math.Round(Math.Sqrt(4.0 * MySTR.A / 21.991148575128552), 3)
                End If
        End Select

        MySTR.Fy = pinit
        MySTR.tP = Tpipe
        ' Solves A = pi t (D - t) for D: A = 100, t = 2 gives 100 / 6.283 + 2 ≈ 17.915, and T = D
        ' - 2t ≈ 13.915.
        MySTR.D = Math.Round(MySTR.A / (Math.PI * Tpipe) + Tpipe, 3)
        MySTR.T = MySTR.D - 2.0 * Tpipe
        ' A pipe is symmetric, so each x property is copied to its y counterpart.
        MySTR.Ixx = PipeI(MySTR.D, Tpipe, 2 * 3)
        MySTR.Iyy = MySTR.Ixx
        MySTR.Sxx = PipeSxx(MySTR.D, Tpipe, 2 * 3)
        MySTR.Syy = MySTR.Sxx
        MySTR.Zxx = PipeZ(MySTR.D, Tpipe, 2 * 3)
        MySTR.Zyy = MySTR.Zxx
        MySTR.J = PipeJ(MySTR.D, Tpipe, 2 * 3)
        MySTR.W = MySTR.A * 1.0
        MySTR.ModelAsElastic = True

    End Sub

    'TIE-BACK
    Public Sub WINPARA_Set_TiebackFromTrus(ByRef MySP As Support, ByRef MyTB As Tieback, ByRef WR As PARATIE_TRUS, ByVal SPindex As Integer, _
                                           ByRef Windex As Integer, ByRef WindexEnd As Integer, _
                                           ByRef X1 As Double, ByRef X2 As Double, ByRef Zexc As Double, _
                                           ByVal nST As Integer, ByRef MAT_NAME() As String, ByRef MAT_E() As Double, ByVal MyU As Integer, _
                                           ByRef MAT_TypeDeep() As Integer, ByRef MAT_IndexDeep() As Integer, ByRef MREB() As StructuralMaterial)
        ' Builds a tieback between two walls, with the same geometry, stage activation and
        ' prestress rules as the strut but support type 0.
        Dim i As Integer, j As Integer, pinit As Double, Freg As Double, E As Double
        Dim Ltot As Double, Afree As Double, Afx As Double, Fk As Double, Tk As Double, Cl1 As Double
        Call Redim_Support_Nstages(MySP, nST, Windex)
        MySP.WallIndex = Windex
        MySP.WallIndexEnd = WindexEnd
        MySP.Angle = 180.0
        MySP.Z = WR.z
        MySP.Type = 0
        MySP.X = Math.Min(X1, X2)
        MySP.Lfix = 0.0
        MySP.Lfree = Math.Max(X1, X2) - Math.Min(X1, X2)

        For i = WR.STEP1 To Math.Min(nST, WR.STEP2)
            MySP.IsActive(i) = True
        Next
        MySP.S = 1.0
        MySP.Index = SPindex

        Try
            pinit = WR.Pinit * MySP.S
            If (pinit <> 0.0) Then
                MySP.IsPrestressed(WR.STEP1) = True
                MySP.Prestress(WR.STEP1) = pinit
            End If
        Catch ex As Exception

        End Try

        MyTB.Name = WR.ename
        Freg = 1.0
        For i = 0 To MAT_NAME.GetUpperBound(0)
            If (MAT_NAME(i) = WR.mat) Then
                Freg = MAT_E(i)
                ' Non-type-2 materials get a copy appended to MREB with Ft and Fut from MREB(0);
                ' no back-mapping array is updated here.
                If (MAT_TypeDeep(i) <> 2) Then
                    Try

                        j = MREB.GetUpperBound(0)
                        j += 1
                        ReDim Preserve MREB(j)
                        MREB(j).Name = j & " copy of " & MAT_NAME(i)
                        MREB(j).E = Freg
                        ReDim Preserve MREB(j).Ft(0)
                        ReDim Preserve MREB(j).Fut(0)
                        MREB(j).Fb = MREB(0).Ft(0)
                        MREB(j).Ft(0) = MREB(0).Ft(0)
                        MREB(j).Fut(0) = MREB(0).Fut(0)

                    Catch ex As Exception
                        j = 0
                    End Try
                Else
                    j = MAT_IndexDeep(i)
                End If
                MyTB.ConcMatIndex = 0
                MyTB.RebarMatIndex = j
                Exit For
            End If
        Next i

        MyTB.StrandColor = Color.Black
        MyTB.FixColor = Color.LightGray
        Fk = 1.0
        ' Free area is the converted record area times spacing, which is 1 here.
        Afree = Math.Round(WR.th * MySP.S * Fk, 3)
        Select Case MyU
            Case 1
                pinit = 60.0
                Tk = 0.75
            Case 2
                pinit = 275.0
                Tk = 2.0

        End Select
        MyTB.Afree = Afree
        MyTB.Nstrands = 1.0
        ' Diameter from A = pi d^2 / 4, rounded to 3 decimals here rather than the 9 used for wire
        ' anchors.
        MyTB.Dstrand = Math.Round(Math.Sqrt(4.0 * Afree / Math.PI), 3)
        MyTB.Dfix = Math.Round(MyTB.Dstrand * 5.0, 3)
        MyTB.Afix = Math.PI * (MyTB.Dfix ^ 2) / 4.0

        MyTB.BarName = "From Paratie"

        ' In this block E holds the second limit value (4 or 200), which is assigned to Clim2
        ' below.
        Select Case MyU
            Case 1
                pinit = 60.0
                MyTB.Fc = 4.0
                Cl1 = 2.0
                E = 4.0

            Case 2
                pinit = 515.0
                MyTB.Fc = 20.0
                Cl1 = 100.0
                E = 200.0

        End Select

        ' Yield is taken from Fb of the selected entry; with no name match j is still 0, so
        ' MREB(0) supplies it.
        pinit = MREB(j).Fb
        MyTB.Fy = pinit
        MyTB.Clim1 = Cl1
        MyTB.Clim2 = E
        MyTB.Cmult = 3.0
        MyTB.DFRmult = 3.0
        MyTB.UseC_mult = False
        MyTB.UseDFR_mult = False
        MyTB.UseHelical = False
        MyTB.Name = WR.ename

        MyTB.aC1 = 0.8
        MyTB.aC2 = 0.5
        MyTB.UseAdhesionFactors = False
        MyTB.UseDFR_mult = False
        MyTB.UserGeoCap = False
        MyTB.FixColor = Color.LightGray
        MyTB.StrandColor = Color.Black
        MyTB.AllSTR = 0.65

        ' Capacities follow the same chain as for wire anchors: FallGEO is Fmax / 1.5 and Fall is
        ' 0.65 * Fmax.
        MyTB.Fmax = Math.Round(pinit * MyTB.Afree, 0)
        MyTB.IsPressured = False


        MyTB.FSgeo = 1.5
        MyTB.FmaxGEO = MyTB.Fmax
        MyTB.FallGEO = MyTB.FmaxGEO / MyTB.FSgeo
        MyTB.Fall = MyTB.AllSTR * MyTB.Fmax


        MyTB.UseWire = True

        MyTB.Efree = Freg

        ' As with wire anchors, the fixed zone uses one eighth of the free-length modulus.
        MyTB.Efix = Math.Round(Freg / 8.0, 3)
    End Sub

End Module
