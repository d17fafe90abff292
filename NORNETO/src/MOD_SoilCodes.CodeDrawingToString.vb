' Builds neutral soil-code factor sets, fills one design case from a single safety factor, draws
' factor tables onto a Graphics surface, and turns the soil codes into delimited text. The reset
' routines and Set_SoilCodeCase set every listed factor to 1.0 (or to the given FS) and fix the
' override flags. The two drawing routines build a string grid whose first two rows are headers,
' then hand it to DrawTableGR. One reads the module-level SoilCodes through each stage's indices;
' the other reads a passed array filtered by the stage's Mult_Codes flags. SoilCodesToString
' writes groups of fields gated by a version number.
Imports NORNETO.ModMain

Partial Module MOD_SoilCodes


    ''' <summary>
    ''' Throws away every existing code and leaves exactly one, "Default", with a single case. ByRef
    ''' is required because ReDim replaces the caller's array.
    ''' </summary>
    Public Sub Reset_SoilCode(ByRef S1() As General_SoilCode)
        ReDim S1(0)
        ' Gives the only code exactly one case, at index 0, which all the assignments below fill.
        ReDim Preserve S1(0).S(0)
        S1(0).Name = "Default"


        ' A value of 1.0 leaves strengths and loads unscaled. The Use…/custom flags are set False
        ' so that no override takes effect. AllowFSgeoUSER is the one flag set True.
        S1(0).S(0).Name = "Service Factors"
        S1(0).S(0).F_C = 1.0
        S1(0).S(0).F_Fr = 1.0


        S1(0).S(0).F_Su = 1.0
        S1(0).S(0).F_EQ = 1.0
        S1(0).S(0).F_LP = 1.0
        S1(0).S(0).F_LV = 1.0
        S1(0).S(0).F_ANCH_P = 1.0
        S1(0).S(0).F_ANCH_T = 1.0
        S1(0).S(0).F_gDSTAB = 1.0
        S1(0).S(0).F_gSTAB = 1.0
        S1(0).S(0).F_RES = 1.0
        S1(0).S(0).F_WaterDR = 1.0
        S1(0).S(0).F_WaterRES = 1.0
        S1(0).S(0).F_HYDgDST = 1.0
        S1(0).S(0).F_HYDgSTAB = 1.0
        S1(0).S(0).F_DriveEarth = 1.0
        S1(0).S(0).UseGlobalMultiplierInParatie = False
        S1(0).S(0).F_LPfavor = 1.0
        S1(0).S(0).F_LVfavor = 1.0
        S1(0).S(0).F_Wall = 1.0
        S1(0).S(0).UseWallFS = False
        S1(0).S(0).AllowFSgeoUSER = True
        S1(0).S(0).IsService = False

        S1(0).S(0).F_Qskin = 1.0
        S1(0).S(0).F_QskinNails = 1.0
        S1(0).S(0).F_Slope = 1.0
        S1(0).S(0).F_Bearing = 1.0
        S1(0).S(0).F_Sliding = 1.0

        S1(0).S(0).F_CnailM = 1.0
        S1(0).S(0).F_FrNailM = 1.0
        S1(0).S(0).F_SuNailM = 1.0
        S1(0).S(0).F_PL = 1.0
        S1(0).S(0).F_EksB = 1.0

        S1(0).S(0).F_QskinNailsTests = 1.0
        S1(0).S(0).UseFS_STR_Nails = False
        S1(0).S(0).FS_STR_NAILS = 1.0

        S1(0).S(0).UseCustomFS_DriveActive = False
        S1(0).S(0).FS_DriveActive = 1.0
        S1(0).S(0).UseCustomFS_DriveAtRest = False
        S1(0).S(0).FS_DriveAtRest = 1.0

        S1(0).S(0).HasFSslopeRequirements = False
        S1(0).S(0).UseSoilReinf_FS = False

        S1(0).S(0).FS_SteelStrip_Static = 1.0
        S1(0).S(0).FS_SteelStrip_Eq = 1.0
        S1(0).S(0).FS_SteelGrid_Static = 1.0
        S1(0).S(0).FS_SteelGrid_Eq = 1.0
        S1(0).S(0).FS_Geosynthetics_Static = 1.0
        S1(0).S(0).FS_Geosynthetics_Eq = 1.0

        ' PileR is rebuilt as three entries (indices 0 to 2), each constructed with the argument
        ' 3, so any earlier pile factors are lost.
        ReDim S1(0).PileR(2)
        For u As Integer = 0 To 2
            S1(0).PileR(u) = New PileResistanceFactors(3)
        Next
        S1(0).S(0).DivideRatEnd = False
        S1(0).S(0).FS_STR_SoilNailFacing = 1.0
        S1(0).S(0).FS_STR_SoilNailFacingPermanent = 1.0
        S1(0).S(0).UseFS_STR_SoinNailFacing = False

        S1(0).S(0).UseCustomGravityWallFactors = False
        S1(0).S(0).F_gWall_Bearing = 1.0
        S1(0).S(0).F_gWall_Sliding = 1.0
        S1(0).S(0).F_gBackFill_Bearing = 1.0
        S1(0).S(0).F_gBackFill_Sliding = 1.0

    End Sub

    ''' <summary>
    ''' Resets a single code in place instead of a whole array. ReDim Preserve keeps only the
    ''' existing case 0 and drops the other cases. Case 0 is then overwritten field by field, so a
    ''' field not assigned here keeps its old value (UseOnlyInSlope is one example).
    ''' </summary>
    Public Sub Reset_SoilCode(ByRef S1 As General_SoilCode)

        ' If S is Nothing this creates a one-element array; otherwise it truncates the array to
        ' its first case.
        ReDim Preserve S1.S(0)
        S1.Name = "Default"


        S1.S(0).Name = "Service Factors"
        S1.S(0).F_C = 1.0
        S1.S(0).F_Fr = 1.0


        S1.S(0).F_Su = 1.0
        S1.S(0).F_EQ = 1.0
        S1.S(0).F_LP = 1.0
        S1.S(0).F_LV = 1.0
        S1.S(0).F_ANCH_P = 1.0
        S1.S(0).F_ANCH_T = 1.0
        S1.S(0).F_gDSTAB = 1.0
        S1.S(0).F_gSTAB = 1.0
        S1.S(0).F_RES = 1.0
        S1.S(0).F_WaterDR = 1.0
        S1.S(0).F_WaterRES = 1.0
        S1.S(0).F_HYDgDST = 1.0
        S1.S(0).F_HYDgSTAB = 1.0
        S1.S(0).F_DriveEarth = 1.0
        S1.S(0).UseGlobalMultiplierInParatie = False
        S1.S(0).F_LPfavor = 1.0
        S1.S(0).F_LVfavor = 1.0
        S1.S(0).F_Wall = 1.0
        S1.S(0).UseWallFS = False
        S1.S(0).AllowFSgeoUSER = True
        S1.S(0).IsService = False

        S1.S(0).F_CnailM = 1.0
        S1.S(0).F_FrNailM = 1.0
        S1.S(0).F_SuNailM = 1.0
        S1.S(0).F_PL = 1.0
        S1.S(0).F_EksB = 1.0

        S1.S(0).F_Qskin = 1.0
        S1.S(0).F_QskinNails = 1.0
        S1.S(0).F_Slope = 1.0
        S1.S(0).F_Bearing = 1.0
        S1.S(0).F_Sliding = 1.0
        S1.S(0).F_QskinNailsTests = 1.0
        S1.S(0).UseFS_STR_Nails = False
        S1.S(0).FS_STR_NAILS = 1.0
        S1.S(0).UseCustomFS_DriveActive = False
        S1.S(0).FS_DriveActive = 1.0
        S1.S(0).UseCustomFS_DriveAtRest = False
        S1.S(0).FS_DriveAtRest = 1.0

        S1.S(0).HasFSslopeRequirements = False
        S1.S(0).DivideRatEnd = False

        S1.S(0).FS_STR_SoilNailFacing = 1.0
        S1.S(0).FS_STR_SoilNailFacingPermanent = 1.0
        S1.S(0).UseFS_STR_SoinNailFacing = False
        S1.S(0).UseSoilReinf_FS = False

        S1.S(0).FS_SteelStrip_Static = 1.0
        S1.S(0).FS_SteelStrip_Eq = 1.0
        S1.S(0).FS_SteelGrid_Static = 1.0
        S1.S(0).FS_SteelGrid_Eq = 1.0
        S1.S(0).FS_Geosynthetics_Static = 1.0
        S1.S(0).FS_Geosynthetics_Eq = 1.0
        ' As in the array overload, the pile factors are replaced by three fresh objects built
        ' with the argument 3.
        ReDim S1.PileR(2)
        For u As Integer = 0 To 2
            S1.PileR(u) = New PileResistanceFactors(3)
        Next


        S1.S(0).UseCustomGravityWallFactors = False
        S1.S(0).F_gWall_Bearing = 1.0
        S1.S(0).F_gWall_Sliding = 1.0
        S1.S(0).F_gBackFill_Bearing = 1.0
        S1.S(0).F_gBackFill_Sliding = 1.0

    End Sub

    ''' <summary>
    ''' Fills one case, leaving the rest of the code and its PileR untouched. FS goes to the load
    ''' and driving entries: F_LP, F_LV, F_LPfavor, F_LVfavor, F_WaterDR and F_DriveEarth.
    ''' Everything else gets 1.0 or a fixed flag. Example: FS = 1.35 gives those six fields 1.35,
    ''' while F_C, F_Fr and F_Su stay 1.0. Unlike the reset routines, this also clears
    ''' UseOnlyInSlope. FS and StandardizeParatieB are only read, even though they are ByRef.
    ''' </summary>
    Public Sub Set_SoilCodeCase(ByRef S As SoilCodeCase, ByRef FS As Double, ByRef StandardizeParatieB As Boolean)

        S.Name = "Service Factors"
        S.F_C = 1.0
        S.F_Fr = 1.0
        S.F_Su = 1.0
        S.F_EQ = 1.0
        S.F_LP = FS
        S.F_LV = FS
        S.F_ANCH_P = 1.0
        S.F_ANCH_T = 1.0
        S.F_gDSTAB = 1.0
        S.F_gSTAB = 1.0
        S.F_RES = 1.0
        S.F_WaterDR = FS
        S.F_WaterRES = 1.0
        S.F_HYDgDST = 1.0
        S.F_HYDgSTAB = 1.0
        S.F_DriveEarth = FS
        ' The caller's flag is the only boolean here not fixed by this routine.
        S.UseGlobalMultiplierInParatie = StandardizeParatieB
        S.F_LPfavor = FS
        S.F_LVfavor = FS
        S.F_Wall = 1.0
        S.UseWallFS = False
        S.AllowFSgeoUSER = True
        S.IsService = False

        S.F_Qskin = 1.0
        S.F_QskinNails = 1.0
        S.F_Slope = 1.0
        S.F_Bearing = 1.0
        S.F_Sliding = 1.0
        S.F_QskinNailsTests = 1.0
        S.F_CnailM = 1.0
        S.F_FrNailM = 1.0
        S.F_SuNailM = 1.0
        S.F_PL = 1.0
        S.F_EksB = 1.0

        S.UseFS_STR_Nails = False
        S.FS_STR_NAILS = 1.0

        S.UseOnlyInSlope = False

        S.UseCustomFS_DriveActive = False
        S.FS_DriveActive = 1.0
        S.UseCustomFS_DriveAtRest = False
        S.FS_DriveAtRest = 1.0

        S.HasFSslopeRequirements = False
        S.DivideRatEnd = False


        S.FS_STR_SoilNailFacing = 1.0
        S.FS_STR_SoilNailFacingPermanent = 1.0
        S.UseFS_STR_SoinNailFacing = False
        S.UseSoilReinf_FS = False

        S.FS_SteelStrip_Static = 1.0
        S.FS_SteelStrip_Eq = 1.0
        S.FS_SteelGrid_Static = 1.0
        S.FS_SteelGrid_Eq = 1.0
        S.FS_Geosynthetics_Static = 1.0
        S.FS_Geosynthetics_Eq = 1.0

        S.UseCustomGravityWallFactors = False
        S.F_gWall_Bearing = 1.0
        S.F_gWall_Sliding = 1.0
        S.F_gBackFill_Bearing = 1.0
        S.F_gBackFill_Sliding = 1.0

    End Sub

    ''' <summary>
    ''' Draws one table row per stage, listing the name and main factors of the code case that the
    ''' stage selects.
    ''' </summary>
    Public Sub Draw_DesignCodesG(ByRef g As Graphics, ByRef ST() As Stage, ByVal Xo As Integer, ByVal Yo As Integer, ByVal MyFontTitle As Font, ByVal MyFontCells As Font)

        Dim i As Integer
        ' Rows 0 and 1 are headers and stage i goes in row i + 2, so the last row index is the
        ' stage upper bound + 2. Example: stages 0..2 give No = 4 and five rows (two headers plus
        ' three stages).
        Dim No As Integer = ST.GetUpperBound(0) + 2
        ' There are 12 columns (0 to 11), matching the headings set below.
        Dim TAB(11, No) As String
        TAB(0, 0) = "Stage"
        TAB(1, 0) = "  Design Code  "
        TAB(2, 0) = "  Design Case  "
        TAB(3, 0) = "FS tanFR"
        TAB(4, 0) = "FS c'"
        TAB(5, 0) = "FS Su"
        TAB(6, 0) = "FS EQ"
        TAB(7, 0) = "x Loads"
        TAB(8, 0) = "x Loads"
        TAB(9, 0) = "FS wall"
        TAB(10, 0) = "FS Anch"
        TAB(11, 0) = "FS Anch"

        TAB(0, 1) = "Number"
        TAB(1, 1) = " - "
        TAB(2, 1) = " - "
        TAB(3, 1) = " - "
        TAB(4, 1) = " - "
        TAB(5, 1) = " - "
        TAB(6, 1) = " - "
        TAB(7, 1) = "Permanent"
        TAB(8, 1) = "Temporary"
        TAB(9, 1) = " - "
        TAB(10, 1) = "Perm."
        TAB(11, 1) = "Temp."

        For i = 0 To No - 2
            ' The stage number is written zero-based, as its array index.
            TAB(0, i + 2) = i
            ' A stage that uses a code reads SoilCodes(SoilCode_Index).S(SoilCode_Case). Both
            ' indices must be in range, or this line throws outside the Try below. The Double
            ' factors become text through implicit conversion.
            If ST(i).SoilCode_Use Then
                TAB(1, i + 2) = SoilCodes(ST(i).SoilCode_Index).Name
                TAB(2, i + 2) = SoilCodes(ST(i).SoilCode_Index).S(ST(i).SoilCode_Case).Name
                TAB(3, i + 2) = SoilCodes(ST(i).SoilCode_Index).S(ST(i).SoilCode_Case).F_Fr
                TAB(4, i + 2) = SoilCodes(ST(i).SoilCode_Index).S(ST(i).SoilCode_Case).F_C
                TAB(5, i + 2) = SoilCodes(ST(i).SoilCode_Index).S(ST(i).SoilCode_Case).F_Su
                TAB(6, i + 2) = SoilCodes(ST(i).SoilCode_Index).S(ST(i).SoilCode_Case).F_EQ
                TAB(7, i + 2) = SoilCodes(ST(i).SoilCode_Index).S(ST(i).SoilCode_Case).F_LP
                TAB(8, i + 2) = SoilCodes(ST(i).SoilCode_Index).S(ST(i).SoilCode_Case).F_LV
                TAB(9, i + 2) = SoilCodes(ST(i).SoilCode_Index).S(ST(i).SoilCode_Case).F_Wall
                TAB(10, i + 2) = SoilCodes(ST(i).SoilCode_Index).S(ST(i).SoilCode_Case).F_ANCH_P
                TAB(11, i + 2) = SoilCodes(ST(i).SoilCode_Index).S(ST(i).SoilCode_Case).F_ANCH_T
            Else
                ' Stages without a code show "N/A" names and neutral factors of 1, so every row is
                ' complete.
                TAB(1, i + 2) = "N/A"
                TAB(2, i + 2) = "N/A"
                TAB(3, i + 2) = 1
                TAB(4, i + 2) = 1
                TAB(5, i + 2) = 1
                TAB(6, i + 2) = 1
                TAB(7, i + 2) = 1
                TAB(8, i + 2) = 1
                TAB(9, i + 2) = 1
                TAB(10, i + 2) = 1
                TAB(11, i + 2) = 1
            End If
        Next

        Try
            ' Any exception from drawing is caught and discarded, so a failed table leaves the
            ' caller running with nothing or only part drawn. The size 7 and width 600 are fixed
            ' here, while the multi-code table takes them from its parameters.
            Call DrawTableGR(g, True, 0, No, 1, Xo, Yo, TAB, True, "Soil Codes for factoring Soil Strength", 7, 600, MyFontTitle, MyFontCells, False)
        Catch Wex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Draws only when the stage has UseMultipleCodes set. For each code i whose ST.Mult_Codes(i)
    ''' is True it lists case 0 of U(i) only. Mult_Codes needs at least as many entries as U.
    ''' </summary>
    Public Sub Draw_UserDesignCodesG(ByRef g As Graphics, ByRef ST As Stage, ByRef U() As General_SoilCode, ByVal MyFsize As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyPGwidth As Integer, ByVal MyFontTitle As Font, ByVal MyFontCells As Font)

        If ST.UseMultipleCodes = False Then Exit Sub

        Dim i, Lim1, Lim2 As Integer

        Lim1 = U.GetUpperBound(0)

        ' The table starts with just the two header rows and grows one row for each selected code.
        Dim TAB(11, 1) As String
        TAB(0, 0) = "Comb."
        TAB(1, 0) = "  Design Code  "
        TAB(2, 0) = "  Design Case  "
        TAB(3, 0) = "FS"
        TAB(4, 0) = "FS"
        TAB(5, 0) = "FS"
        TAB(6, 0) = "FS EQ"
        TAB(7, 0) = "x Loads"
        TAB(8, 0) = "x Loads"
        TAB(9, 0) = "FS"
        TAB(10, 0) = "FS Anch"
        TAB(11, 0) = "FS Anch"

        TAB(0, 1) = "Number"
        TAB(1, 1) = " - "
        TAB(2, 1) = " - "
        TAB(3, 1) = "tanFR"
        TAB(4, 1) = "c'"
        TAB(5, 1) = "Su"
        TAB(6, 1) = " - "
        TAB(7, 1) = "Perm."
        TAB(8, 1) = "Temp."
        TAB(9, 1) = "Wall"
        TAB(10, 1) = "Perm."
        TAB(11, 1) = "Temp."

        ' Lim2 is the count of selected codes minus one, so -1 means none are selected. Example:
        ' Mult_Codes {True, False, True} ends with Lim2 = 1; rows 2 and 3 hold codes 0 and 2, and
        ' column 0 shows 0 and 2.
        Lim2 = -1
        For i = 0 To Lim1
            If ST.Mult_Codes(i) Then
                Lim2 = Lim2 + 1
                ' ReDim Preserve can resize only the last dimension, which is why rows run along
                ' the second index.
                ReDim Preserve TAB(11, Lim2 + 2)
                TAB(0, Lim2 + 2) = i
                TAB(1, Lim2 + 2) = U(i).Name
                TAB(2, Lim2 + 2) = U(i).S(0).Name
                TAB(3, Lim2 + 2) = U(i).S(0).F_Fr
                TAB(4, Lim2 + 2) = U(i).S(0).F_C
                TAB(5, Lim2 + 2) = U(i).S(0).F_Su
                TAB(6, Lim2 + 2) = U(i).S(0).F_EQ
                TAB(7, Lim2 + 2) = U(i).S(0).F_LP
                TAB(8, Lim2 + 2) = U(i).S(0).F_LV
                TAB(9, Lim2 + 2) = U(i).S(0).F_Wall
                TAB(10, Lim2 + 2) = U(i).S(0).F_ANCH_P
                TAB(11, Lim2 + 2) = U(i).S(0).F_ANCH_T
            End If
        Next


        Try
            ' Lim2 + 2 is the last row index. With nothing selected it is 1, so only the headers
            ' are passed.
            Call DrawTableGR(g, True, 0, Lim2 + 2, 1, Xo, Yo, TAB, True, "Multiple/Strength Design Codes", MyFsize, MyPGwidth, MyFontTitle, MyFontCells, False)
        Catch Wex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Output starts with a line holding U's upper bound (count minus one; two codes give "1").
    ''' Each code then has a line with its name, DIVS and its case upper bound, followed by lines
    ''' for each case. MyVER decides which field groups are written, and each threshold it reaches
    ''' appends its own line. Field order and grouping here define the text layout.
    ''' </summary>
    Public Function SoilCodesToString(ByRef U() As General_SoilCode, ByVal DIVS As String, ByRef MyVER As Double) As String

        Dim t As String
        Dim i, j, I1, LIM2 As Integer


        I1 = U.GetUpperBound(0)
        t = t & I1 & vbCrLf

        For i = 0 To I1
            LIM2 = U(i).S.GetUpperBound(0)
            t = t & U(i).Name & DIVS & LIM2 & vbCrLf
            For j = 0 To LIM2
                ' Each case's first line starts with its name, followed by the anchor, c', EQ,
                ' friction and load factors in this fixed order.
                t = t & U(i).S(j).Name & DIVS & U(i).S(j).F_ANCH_P & DIVS & U(i).S(j).F_ANCH_T & DIVS & U(i).S(j).F_C & DIVS
                t = t & U(i).S(j).F_EQ & DIVS & U(i).S(j).F_Fr & DIVS & U(i).S(j).F_LP & DIVS & U(i).S(j).F_LV & DIVS
                ' Below 8.0785 the line ends with F_Su and F_Wall, giving the name plus 9 values.
                ' From 8.0785 on, F_gDSTAB, F_gSTAB and F_RES come before F_Wall, giving the name
                ' plus 12 values, so F_Wall moves position.
                If MyVER < 8.0785 Then
                    t = t & U(i).S(j).F_Su & DIVS & U(i).S(j).F_Wall & vbCrLf
                Else
                    t = t & U(i).S(j).F_Su & DIVS & U(i).S(j).F_gDSTAB & DIVS & U(i).S(j).F_gSTAB & DIVS & U(i).S(j).F_RES & DIVS & U(i).S(j).F_Wall & vbCrLf
                End If

                ' Booleans written by & appear as the text True or False.
                If MyVER >= 8.103 Then t = t & U(i).S(j).F_DriveEarth & DIVS & U(i).S(j).F_HYDgDST & DIVS & U(i).S(j).F_HYDgSTAB & DIVS & U(i).S(j).F_WaterDR & DIVS & U(i).S(j).F_WaterRES & vbCrLf

                If MyVER >= 8.108 Then t = t & U(i).S(j).F_LPfavor & DIVS & U(i).S(j).F_LVfavor & vbCrLf

                If MyVER >= 8.116 Then t = t & U(i).S(j).UseWallFS & vbCrLf
                If MyVER >= 8.12 Then t = t & U(i).S(j).AllowFSgeoUSER & vbCrLf
                If MyVER >= 8.125 Then t = t & U(i).S(j).IsService & vbCrLf

                If MyVER >= 8.134 Then t = t & U(i).S(j).F_Qskin & vbCrLf

                ' Thresholds are cumulative. Example: MyVER = 8.15 writes the groups for 8.103,
                ' 8.108, 8.116, 8.12, 8.125, 8.134 and 8.15, but not 8.18 or later.
                If MyVER >= 8.15 Then
                    t = t & U(i).S(j).F_Bearing & DIVS & U(i).S(j).F_Sliding & DIVS & U(i).S(j).F_Slope & vbCrLf
                End If
                If MyVER >= 8.18 Then t = t & U(i).S(j).F_QskinNails & vbCrLf

                If MyVER >= 8.182 Then
                    t = t & U(i).S(j).F_PL & DIVS & U(i).S(j).F_EksB & DIVS & U(i).S(j).F_FrNailM & DIVS
                    t = t & U(i).S(j).F_CnailM & DIVS & U(i).S(j).F_SuNailM & vbCrLf
                End If
                If MyVER >= 8.189 Then t = t & U(i).S(j).UseFS_STR_Nails & DIVS & U(i).S(j).FS_STR_NAILS & vbCrLf

                If MyVER >= 8.19 Then t = t & U(i).S(j).UseCustomFS_DriveActive & DIVS & U(i).S(j).UseCustomFS_DriveAtRest & DIVS & U(i).S(j).FS_DriveActive & DIVS & U(i).S(j).FS_DriveAtRest & vbCrLf

                ' From 9.042 a single line carries 11 values: the rat-end flag, the nail-facing
                ' settings, and the static and seismic factors for strips, grids and
                ' geosynthetics.
                If MyVER >= 9.042 Then t = t & U(i).S(j).DivideRatEnd & DIVS & U(i).S(j).UseFS_STR_SoinNailFacing & DIVS & U(i).S(j).FS_STR_SoilNailFacing & DIVS & U(i).S(j).FS_STR_SoilNailFacingPermanent & DIVS & U(i).S(j).UseSoilReinf_FS & DIVS & U(i).S(j).FS_SteelStrip_Static & DIVS & U(i).S(j).FS_SteelStrip_Eq & DIVS & U(i).S(j).FS_SteelGrid_Static & DIVS & U(i).S(j).FS_SteelGrid_Eq & DIVS & U(i).S(j).FS_Geosynthetics_Static & DIVS & U(i).S(j).FS_Geosynthetics_Eq & vbCrLf
                If MyVER >= 9.044 Then t = t & U(i).S(j).UseGlobalMultiplierInParatie & vbCrLf
            Next
        Next

        ' Every line, including the last, ends with vbCrLf.
        Return t

    End Function


End Module
