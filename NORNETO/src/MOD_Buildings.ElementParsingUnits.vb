' Rebuilds building elements (walls, sections, columns, beams and floors) from a text string e by
' moving a shared cursor n through it, and converts a whole building's elements to other units.
' Each parser finds the next divider DIVS or line break vbCrLf from n, converts the text before it
' with CInt, CDbl or CBool, and moves n past the value: one character is added for a divider and
' two for vbCrLf. The column and beam parsers pass the same cursor on to String_ToBuildingSection
' and then MOD_Materials.String_ToMaterial, so the record must hold its values, section and
' material block in exactly the order these methods read them. Array sizes come from upper-index
' counts stored ahead of the per-stage or per-point data, and the Redim helpers are called with
' those counts before the arrays are filled. ModifyUnits_Building walks the footing, column, beam,
' floor and wall arrays and passes each element, with the same UnitConversion and rounding flag,
' to its converter.
Partial Module MOD_Buildings

    ''' <summary>
    ''' Reads one wall record starting at n in this order: an upper index, the scalar values up to
    ''' zb on one line, a color line, the material block, and one IsActive flag per line. Because B
    ''' and n are passed ByRef, the filled wall and the moved cursor both reach the caller, and the
    ''' next parser can start where this one stopped.
    ''' </summary>
    Public Sub String_ToBuildingWall(ByRef B As BuildingWall, ByRef e As String, ByRef n As Integer, ByRef DIVS As String, ByRef MyVER As Double)
        ' Every value is read the same way: find the next divider from n, take the text in
        ' between, convert it, then step n over the text and one divider character. If no divider
        ' is left, IndexOf returns -1 and Substring throws because the length is negative.
        Dim n0 As Integer = e.IndexOf(DIVS, n)
        Dim i As Integer
        Dim c As Integer
        Dim d As String = e.Substring(n, n0 - n)
        ' The first value is the upper index of IsActive, not its length. For example "2" gives
        ' three flags, 0 to 2. A negative value leaves the array as it is and skips the flag lines
        ' at the end.
        i = CInt(d)
        n += d.Length + 1

        Try
            ' ReDim Preserve keeps any flags already in the array while resizing it to i + 1
            ' entries; the flag lines read at the end overwrite them.
            If i >= 0 Then ReDim Preserve B.IsActive(i)
        Catch ex As Exception
            n = -1
        End Try

        n0 = e.IndexOf(DIVS, n)
        d = e.Substring(n, n0 - n)
        ' CDbl parses with the current culture, so the decimal separator in the text must match
        ' that culture.
        B.DENS = CDbl(d)
        n += d.Length + 1

        n0 = e.IndexOf(DIVS, n)
        d = e.Substring(n, n0 - n)
        B.H = CDbl(d)
        n += d.Length + 1

        n0 = e.IndexOf(DIVS, n)
        d = e.Substring(n, n0 - n)
        ' Boolean values are stored as text that CBool converts, such as True or False.
        B.IsBasement = CBool(d)
        n += d.Length + 1

        n0 = e.IndexOf(DIVS, n)
        d = e.Substring(n, n0 - n)
        B.IsExterior = CBool(d)
        n += d.Length + 1

        n0 = e.IndexOf(DIVS, n)
        d = e.Substring(n, n0 - n)
        B.IsInterior = CBool(d)
        n += d.Length + 1

        n0 = e.IndexOf(DIVS, n)
        d = e.Substring(n, n0 - n)
        ' The load indices are integers. CInt rounds a fractional text to the nearest even value,
        ' so 2.5 becomes 2.
        B.Load_I = CInt(d)
        n += d.Length + 1

        n0 = e.IndexOf(DIVS, n)
        d = e.Substring(n, n0 - n)
        B.Load_J = CInt(d)
        n += d.Length + 1

        n0 = e.IndexOf(DIVS, n)
        d = e.Substring(n, n0 - n)
        B.Load_K = CInt(d)
        n += d.Length + 1

        n0 = e.IndexOf(DIVS, n)
        d = e.Substring(n, n0 - n)
        B.Load_Index = CInt(d)
        n += d.Length + 1

        n0 = e.IndexOf(DIVS, n)
        d = e.Substring(n, n0 - n)
        B.LoadsType = CInt(d)
        n += d.Length + 1

        n0 = e.IndexOf(DIVS, n)
        d = e.Substring(n, n0 - n)
        B.PERcentOpen = CDbl(d)
        n += d.Length + 1

        n0 = e.IndexOf(DIVS, n)
        d = e.Substring(n, n0 - n)
        B.T = CDbl(d)
        n += d.Length + 1

        n0 = e.IndexOf(DIVS, n)
        d = e.Substring(n, n0 - n)
        B.Type = CInt(d)
        n += d.Length + 1

        n0 = e.IndexOf(DIVS, n)
        d = e.Substring(n, n0 - n)
        B.USE_MAT = CBool(d)
        n += d.Length + 1

        n0 = e.IndexOf(DIVS, n)
        d = e.Substring(n, n0 - n)
        B.W = CDbl(d)
        n += d.Length + 1

        n0 = e.IndexOf(DIVS, n)
        d = e.Substring(n, n0 - n)
        B.xb1 = CDbl(d)
        n += d.Length + 1

        n0 = e.IndexOf(DIVS, n)
        d = e.Substring(n, n0 - n)
        B.xb2 = CDbl(d)
        n += d.Length + 1

        n0 = e.IndexOf(DIVS, n)
        d = e.Substring(n, n0 - n)
        B.yb1 = CDbl(d)
        n += d.Length + 1

        n0 = e.IndexOf(DIVS, n)
        d = e.Substring(n, n0 - n)
        B.yb2 = CDbl(d)
        n += d.Length + 1

        ' zb is the last value on its line, so the search is for vbCrLf, and the cursor steps over
        ' two characters to pass both the carriage return and the line feed.
        n0 = e.IndexOf(vbCrLf, n)
        d = e.Substring(n, n0 - n)
        B.zb = CDbl(d)
        n += d.Length + 2

        n0 = e.IndexOf(vbCrLf, n)
        d = e.Substring(n, n0 - n)
        ' The color is stored as one signed integer, which Color.FromArgb splits into alpha, red,
        ' green and blue bytes. For example -16777216, hex FF000000, is opaque black.
        c = CInt(d)
        B.MyColor = Color.FromArgb(c)
        n += d.Length + 2

        ' The material block follows the color line. Because n is passed by reference, the flag
        ' loop below starts where String_ToMaterial stopped. In this method MyVER is used only by
        ' this call.
        MOD_Materials.String_ToMaterial(B.MAT, e, n, DIVS, MyVER)

        If i >= 0 Then
            Dim a As Integer

            ' Each flag sits on its own line, so each step moves n by the value's length plus two.
            For a = 0 To i
                n0 = e.IndexOf(vbCrLf, n)
                d = e.Substring(n, n0 - n)
                B.IsActive(a) = CBool(d)
                n += d.Length + 2
            Next a
        End If

    End Sub


    ''' <summary>
    ''' Reads one section line: A, bx, by and IsCircular separated by DIVS, with r closing the line.
    ''' The column and beam parsers call it right after their own lines and before the material
    ''' block.
    ''' </summary>
    Public Sub String_ToBuildingSection(ByRef S As Section, ByRef e As String, ByRef n As Integer, ByRef DIVS As String)
        Dim n0 As Integer = e.IndexOf(DIVS, n)
        Dim d As String = e.Substring(n, n0 - n)
        S.A = CDbl(d)
        n += d.Length + 1

        n0 = e.IndexOf(DIVS, n)
        d = e.Substring(n, n0 - n)
        S.bx = CDbl(d)
        n += d.Length + 1

        n0 = e.IndexOf(DIVS, n)
        d = e.Substring(n, n0 - n)
        S.by = CDbl(d)
        n += d.Length + 1

        n0 = e.IndexOf(DIVS, n)
        d = e.Substring(n, n0 - n)
        S.IsCircular = CBool(d)
        n += d.Length + 1

        n0 = e.IndexOf(vbCrLf, n)
        d = e.Substring(n, n0 - n)
        S.r = CDbl(d)
        n += d.Length + 2

    End Sub


    Public Sub String_ToBuildingColumn(ByRef C As BuildingColumn, ByRef e As String, ByRef n As Integer, ByRef DIVS As String, ByRef MyVER As Double)
        Dim n0 As Integer = e.IndexOf(vbCrLf, n)
        Dim d As String = e.Substring(n, n0 - n)
        Dim p As Integer
        Dim i As Integer

        ' The name takes the whole line, so it may contain the divider but not a line break.
        C.Name = d
        n += d.Length + 2

        n0 = e.IndexOf(vbCrLf, n)
        d = e.Substring(n, n0 - n)
        p = CInt(d)
        n += d.Length + 2

        ' The stage arrays are first sized from p. The count read after the material block calls
        ' the same helper again before any per-stage values are written.
        Redim_BuildingColForStages(p, C)

        n0 = e.IndexOf(DIVS, n)
        d = e.Substring(n, n0 - n)
        C.Bot_ColIndexI = CInt(d)
        n += d.Length + 1

        n0 = e.IndexOf(DIVS, n)
        d = e.Substring(n, n0 - n)
        C.Bot_ColIndexJ = CInt(d)
        n += d.Length + 1

        n0 = e.IndexOf(vbCrLf, n)
        d = e.Substring(n, n0 - n)
        C.Bot_ColIndexK = CInt(d)
        n += d.Length + 2

        n0 = e.IndexOf(DIVS, n)
        d = e.Substring(n, n0 - n)
        C.Top_ColIndexI = CInt(d)
        n += d.Length + 1

        n0 = e.IndexOf(DIVS, n)
        d = e.Substring(n, n0 - n)
        C.Top_ColIndexJ = CInt(d)
        n += d.Length + 1

        n0 = e.IndexOf(vbCrLf, n)
        d = e.Substring(n, n0 - n)
        C.Top_ColIndexK = CInt(d)
        n += d.Length + 2


        n0 = e.IndexOf(DIVS, n)
        d = e.Substring(n, n0 - n)
        C.W = CDbl(d)
        n += d.Length + 1

        n0 = e.IndexOf(DIVS, n)
        d = e.Substring(n, n0 - n)
        C.Xb = CDbl(d)
        n += d.Length + 1

        n0 = e.IndexOf(DIVS, n)
        d = e.Substring(n, n0 - n)
        C.Yb = CDbl(d)
        n += d.Length + 1

        n0 = e.IndexOf(DIVS, n)
        d = e.Substring(n, n0 - n)
        C.Zb = CDbl(d)
        n += d.Length + 1

        n0 = e.IndexOf(DIVS, n)
        d = e.Substring(n, n0 - n)
        C.Xt = CDbl(d)
        n += d.Length + 1

        n0 = e.IndexOf(DIVS, n)
        d = e.Substring(n, n0 - n)
        C.Yt = CDbl(d)
        n += d.Length + 1

        n0 = e.IndexOf(vbCrLf, n)
        d = e.Substring(n, n0 - n)
        C.Zt = CDbl(d)
        n += d.Length + 2

        n0 = e.IndexOf(vbCrLf, n)
        d = e.Substring(n, n0 - n)
        i = CInt(d)

        ' This is the same packed ARGB integer format as the wall color.
        C.MyColor = Color.FromArgb(i)
        n += d.Length + 2

        ' Section comes first and then material. Both read through the shared cursor n, so this
        ' order is fixed by the record layout.
        String_ToBuildingSection(C.SEC, e, n, DIVS)
        MOD_Materials.String_ToMaterial(C.MAT, e, n, DIVS, MyVER)

        n0 = e.IndexOf(vbCrLf, n)
        d = e.Substring(n, n0 - n)
        i = CInt(d)
        n += d.Length + 2

        ' With i = 1, for example, two stage lines follow, each holding six values and ending with
        ' Pt. A negative count reads no stage lines.
        If i >= 0 Then
            Dim j As Integer

            Redim_BuildingColForStages(i, C)

            For j = 0 To i
                n0 = e.IndexOf(DIVS, n)
                d = e.Substring(n, n0 - n)
                C.IsActive(j) = CBool(d)
                n += d.Length + 1

                n0 = e.IndexOf(DIVS, n)
                d = e.Substring(n, n0 - n)
                C.IsSupportedOnCol(j) = CBool(d)
                n += d.Length + 1

                n0 = e.IndexOf(DIVS, n)
                d = e.Substring(n, n0 - n)
                C.IsSupportedOnFooting(j) = CBool(d)
                n += d.Length + 1

                n0 = e.IndexOf(DIVS, n)
                d = e.Substring(n, n0 - n)
                C.IsSupportingCol(j) = CBool(d)
                n += d.Length + 1

                n0 = e.IndexOf(DIVS, n)
                d = e.Substring(n, n0 - n)
                C.Pb(j) = CDbl(d)
                n += d.Length + 1

                n0 = e.IndexOf(vbCrLf, n)
                d = e.Substring(n, n0 - n)
                C.Pt(j) = CDbl(d)
                n += d.Length + 2
            Next j
        End If

    End Sub


    ''' <summary>
    ''' Reads a beam record in this order: a line with Level_N, the footing flag, two column index
    ''' triples and W; a line with X1, Y1, Z1, X2 and Z2; the section; the material; a line with the
    ''' stage upper index p and the support upper index i; then the per-stage data.
    ''' </summary>
    Public Sub String_ToBuildingBeam(ByRef B As BuildingBeam, ByRef e As String, ByRef n As Integer, ByRef DIVS As String, ByRef MyVER As Double)
        Dim n0 As Integer = e.IndexOf(DIVS, n)
        Dim s As String = e.Substring(n, n0 - n)
        Dim p As Integer
        Dim i As Integer
        B.Level_N = CInt(s)
        n += s.Length + 1

        n0 = e.IndexOf(DIVS, n)
        s = e.Substring(n, n0 - n)
        B.IsSupportedOnFooting = CBool(s)
        n += s.Length + 1

        n0 = e.IndexOf(DIVS, n)
        s = e.Substring(n, n0 - n)
        B.Sup_ColIndex1I = CInt(s)
        n += s.Length + 1

        n0 = e.IndexOf(DIVS, n)
        s = e.Substring(n, n0 - n)
        B.Sup_ColIndex1J = CInt(s)
        n += s.Length + 1

        n0 = e.IndexOf(DIVS, n)
        s = e.Substring(n, n0 - n)
        B.Sup_ColIndex1K = CInt(s)
        n += s.Length + 1

        n0 = e.IndexOf(DIVS, n)
        s = e.Substring(n, n0 - n)
        B.Sup_ColIndex2I = CInt(s)
        n += s.Length + 1

        n0 = e.IndexOf(DIVS, n)
        s = e.Substring(n, n0 - n)
        B.Sup_ColIndex2J = CInt(s)
        n += s.Length + 1

        n0 = e.IndexOf(DIVS, n)
        s = e.Substring(n, n0 - n)
        B.Sup_ColIndex2K = CInt(s)
        n += s.Length + 1

        n0 = e.IndexOf(vbCrLf, n)
        s = e.Substring(n, n0 - n)
        B.W = CDbl(s)
        n += s.Length + 2

        n0 = e.IndexOf(DIVS, n)
        s = e.Substring(n, n0 - n)
        B.X1 = CDbl(s)
        n += s.Length + 1

        n0 = e.IndexOf(DIVS, n)
        s = e.Substring(n, n0 - n)
        B.Y1 = CDbl(s)
        n += s.Length + 1

        n0 = e.IndexOf(DIVS, n)
        s = e.Substring(n, n0 - n)
        B.Z1 = CDbl(s)
        n += s.Length + 1

        n0 = e.IndexOf(DIVS, n)
        s = e.Substring(n, n0 - n)
        B.X2 = CDbl(s)
        n += s.Length + 1

        n0 = e.IndexOf(vbCrLf, n)
        s = e.Substring(n, n0 - n)
        B.Z2 = CDbl(s)
        n += s.Length + 2

        String_ToBuildingSection(B.SEC, e, n, DIVS)
        MOD_Materials.String_ToMaterial(B.MAT, e, n, DIVS, MyVER)

        n0 = e.IndexOf(DIVS, n)
        s = e.Substring(n, n0 - n)
        p = CInt(s)
        n += s.Length + 1

        n0 = e.IndexOf(vbCrLf, n)
        s = e.Substring(n, n0 - n)
        i = CInt(s)
        n += s.Length + 2

        ' p and i are both upper indices, so the helper receives counts that mean p + 1 stages and
        ' i + 1 supports.
        Redim_BuildingBeamForStages(p, B, i)

        Dim j As Integer
        Dim k As Integer

        ' Each stage starts with IsActive, IsSupportedOnCol and R1z on the same line; a negative p
        ' reads no stages.
        For j = 0 To p
            n0 = e.IndexOf(DIVS, n)
            s = e.Substring(n, n0 - n)
            B.IsActive(j) = CBool(s)
            n += s.Length + 1

            n0 = e.IndexOf(DIVS, n)
            s = e.Substring(n, n0 - n)
            B.IsSupportedOnCol(j) = CBool(s)
            n += s.Length + 1

            n0 = e.IndexOf(DIVS, n)
            s = e.Substring(n, n0 - n)
            B.R1z(j) = CDbl(s)
            n += s.Length + 1

            ' When supports exist, R2z is followed on the same line by the first support's six
            ' values. Each support ends with vbCrLf, so later supports start new lines. With p = 1
            ' and i = 0 this gives two lines of ten values each.
            If i >= 0 Then
                n0 = e.IndexOf(DIVS, n)
                s = e.Substring(n, n0 - n)
                B.R2z(j) = CDbl(s)
                n += s.Length + 1

                For k = 0 To i
                    n0 = e.IndexOf(DIVS, n)
                    s = e.Substring(n, n0 - n)
                    B.SupFL_I(k, j) = CInt(s)
                    n += s.Length + 1

                    n0 = e.IndexOf(DIVS, n)
                    s = e.Substring(n, n0 - n)
                    B.SupFL_J(k, j) = CInt(s)
                    n += s.Length + 1

                    n0 = e.IndexOf(DIVS, n)
                    s = e.Substring(n, n0 - n)
                    B.SupFL_K(k, j) = CInt(s)
                    n += s.Length + 1

                    n0 = e.IndexOf(DIVS, n)
                    s = e.Substring(n, n0 - n)
                    B.SupIndex(k, j) = CInt(s)
                    n += s.Length + 1

                    n0 = e.IndexOf(DIVS, n)
                    s = e.Substring(n, n0 - n)
                    B.SupportsItems(k, j) = CBool(s)
                    n += s.Length + 1

                    n0 = e.IndexOf(vbCrLf, n)
                    s = e.Substring(n, n0 - n)
                    ' SupType is indexed only by support, so every stage writes it again and the
                    ' values from the last stage remain.
                    B.SupType(k) = CInt(s)
                    n += s.Length + 2
                Next k
            Else
                ' Without supports, R2z is the last value on the stage line.
                n0 = e.IndexOf(vbCrLf, n)
                s = e.Substring(n, n0 - n)
                B.R2z(j) = CDbl(s)
                n += s.Length + 2
            End If

        Next j

    End Sub


    ''' <summary>
    ''' Reads a floor record in this order: a name line, a line with Level_N, N, T, Type and Z, a
    ''' line with the stage upper index p and the point upper index i, then three blocks in a fixed
    ''' order.
    ''' </summary>
    Public Sub String_ToBuildingFLoor(ByRef B As Floor, ByRef e As String, ByRef n As Integer, ByRef DIVS As String)
        Dim n0 As Integer = e.IndexOf(vbCrLf, n)
        Dim s As String = e.Substring(n, n0 - n)
        Dim p As Integer
        Dim i As Integer
        B.name = s
        n += s.Length + 2

        n0 = e.IndexOf(DIVS, n)
        s = e.Substring(n, n0 - n)
        B.Level_N = CInt(s)
        n += s.Length + 1

        n0 = e.IndexOf(DIVS, n)
        s = e.Substring(n, n0 - n)
        B.N = CInt(s)
        n += s.Length + 1

        n0 = e.IndexOf(DIVS, n)
        s = e.Substring(n, n0 - n)
        B.T = CDbl(s)
        n += s.Length + 1

        n0 = e.IndexOf(DIVS, n)
        s = e.Substring(n, n0 - n)
        B.Type = CInt(s)
        n += s.Length + 1

        n0 = e.IndexOf(vbCrLf, n)
        s = e.Substring(n, n0 - n)
        B.Z = CDbl(s)
        n += s.Length + 2

        n0 = e.IndexOf(DIVS, n)
        s = e.Substring(n, n0 - n)
        p = CInt(s)
        n += s.Length + 1

        n0 = e.IndexOf(vbCrLf, n)
        s = e.Substring(n, n0 - n)
        i = CInt(s)
        n += s.Length + 2

        ' Both counts are upper indices, so the helper gets them before any per-stage or per-point
        ' value is stored.
        Redim_BuildingFloorForStages(p, B, i)

        Dim j As Integer
        Dim k As Integer

        ' Block one holds p + 1 stage lines of DL, IsActive, LL and W.
        For j = 0 To p
            n0 = e.IndexOf(DIVS, n)
            s = e.Substring(n, n0 - n)
            B.DL(j) = CDbl(s)
            n += s.Length + 1

            n0 = e.IndexOf(DIVS, n)
            s = e.Substring(n, n0 - n)
            B.IsActive(j) = CBool(s)
            n += s.Length + 1

            n0 = e.IndexOf(DIVS, n)
            s = e.Substring(n, n0 - n)
            B.LL(j) = CDbl(s)
            n += s.Length + 1

            n0 = e.IndexOf(vbCrLf, n)
            s = e.Substring(n, n0 - n)
            B.W(j) = CDbl(s)
            n += s.Length + 2
        Next j

        ' Block two holds i + 1 point lines. Each has a beam index, a footing flag, a column index
        ' triple, a wall index and X, Y coordinates. A negative i makes this loop and the next one
        ' read nothing.
        For k = 0 To i
            n0 = e.IndexOf(DIVS, n)
            s = e.Substring(n, n0 - n)
            B.BeamIndex(k) = CInt(s)
            n += s.Length + 1

            n0 = e.IndexOf(DIVS, n)
            s = e.Substring(n, n0 - n)
            B.IsSupportedOnFooting(k) = CBool(s)
            n += s.Length + 1

            n0 = e.IndexOf(DIVS, n)
            s = e.Substring(n, n0 - n)
            B.Sup_ColIndexI(k) = CInt(s)
            n += s.Length + 1

            n0 = e.IndexOf(DIVS, n)
            s = e.Substring(n, n0 - n)
            B.Sup_ColIndexJ(k) = CInt(s)
            n += s.Length + 1

            n0 = e.IndexOf(DIVS, n)
            s = e.Substring(n, n0 - n)
            B.Sup_ColIndexK(k) = CInt(s)
            n += s.Length + 1

            n0 = e.IndexOf(DIVS, n)
            s = e.Substring(n, n0 - n)
            B.WallIndex(k) = CInt(s)
            n += s.Length + 1

            n0 = e.IndexOf(DIVS, n)
            s = e.Substring(n, n0 - n)
            B.X(k) = CDbl(s)
            n += s.Length + 1

            n0 = e.IndexOf(vbCrLf, n)
            s = e.Substring(n, n0 - n)
            B.Y(k) = CDbl(s)
            n += s.Length + 2

        Next k

        ' Block three has one line per point and stage pair, with points in the outer loop. For
        ' example, i = 2 and p = 1 give six lines in the order (0,0), (0,1), (1,0), (1,1), (2,0),
        ' (2,1).
        For k = 0 To i
            For j = 0 To p

                n0 = e.IndexOf(DIVS, n)
                s = e.Substring(n, n0 - n)
                B.HasBeam(k, j) = CBool(s)
                n += s.Length + 1

                n0 = e.IndexOf(DIVS, n)
                s = e.Substring(n, n0 - n)
                B.HasWall(k, j) = CBool(s)
                n += s.Length + 1

                n0 = e.IndexOf(DIVS, n)
                s = e.Substring(n, n0 - n)
                B.IsSupportedOnCol(k, j) = CBool(s)
                n += s.Length + 1

                n0 = e.IndexOf(vbCrLf, n)
                s = e.Substring(n, n0 - n)
                B.IsSupportedOnWall(k, j) = CBool(s)
                n += s.Length + 2
            Next j
        Next k

    End Sub


    ''' <summary>
    ''' Converts a whole building to the units described by U, one element group at a time, after
    ''' its general parameters, passing DoRound unchanged to every converter.
    ''' </summary>
    Public Sub ModifyUnits_Building( _
                                      ByRef B As Building, _
                                      ByRef U As UnitConversion, _
                                      ByRef DoRound As Boolean _
                                     )

        ModifyUnits_BldgGeneralParameters _
                        (B, _
                          U, _
                           DoRound _
                        )

        Dim j As Integer
        Dim i As Integer
        Dim k As Integer

        Dim n1 As Integer
        Dim n2 As Integer

        ' Each element group sits in its own Try with an empty Catch. An exception, such as
        ' GetUpperBound on an array that is Nothing, ends only that group: its remaining elements
        ' stay unconverted, while the later groups still run.
        Try
            ' Footings form a two-dimensional grid, and every cell from 0 to both upper bounds is
            ' passed to the converter.
            n1 = B.Foot.GetUpperBound(0)
            n2 = B.Foot.GetUpperBound(1)

            For i = 0 To n1
                For j = 0 To n2
                    MOD_Footings.UnitConvert_Footing _
                                    (B.Foot(i, j), _
                                     U, _
                                     DoRound _
                                    )
                Next j
            Next i
        Catch ex As Exception

        End Try

        Try
            n1 = B.Columns.GetUpperBound(0)
            n2 = B.Columns.GetUpperBound(1)

            Dim n3 As Integer = B.Columns.GetUpperBound(2)

            ' Columns are stored in a three-dimensional array; the third index is the outer loop,
            ' and each cell is visited once.
            For k = 0 To n3
                For i = 0 To n1
                    For j = 0 To n2
                        ModifyUnits_BuildingColumn _
                            (B.Columns(i, j, k), _
                              U, _
                               DoRound _
                            )
                    Next j
                Next i
            Next k
        Catch ex As Exception

        End Try

        Try
            n1 = B.Beams.GetUpperBound(0)
            ' Beams are one-dimensional, so only the first upper bound is read.
            For i = 0 To n1
                ModifyUnits_BuildingBeam _
                    (B.Beams(i), _
                      U, _
                       DoRound _
                    )

            Next i
        Catch ex As Exception

        End Try
        Try
            n1 = B.Floors.GetUpperBound(0)
            n2 = B.Floors.GetUpperBound(1)

            Dim n3 As Integer = B.Floors.GetUpperBound(2)

            ' Floors are walked like columns, over all three dimensions with the third index
            ' outermost.
            For k = 0 To n3
                For i = 0 To n1
                    For j = 0 To n2
                        ModifyUnits_BuildingFloor _
                            (B.Floors(i, j, k), _
                              U, _
                               DoRound _
                            )
                    Next j
                Next i
            Next k
        Catch ex As Exception

        End Try
        ' Walls, like beams, use a single dimension and are converted last.
        Try
            n1 = B.Walls.GetUpperBound(0)
            For i = 0 To n1
                ModifyUnits_BuildingWall _
                    (B.Walls(i), _
                      U, _
                       DoRound _
                    )
            Next i
        Catch ex As Exception

        End Try
    End Sub


End Module
