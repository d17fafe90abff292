' Converts building components to and from a line-oriented text format held in one String. The
' writers append values joined by DIVS, end each record line with vbCrLf, and write each array's
' upper bound ahead of the rows it counts. The readers walk the same text with a character
' position n passed ByRef, so each parse call starts where the previous one stopped and the calls
' must run in file order. String_ToBuilding reads the name, a short-version flag, the shared
' parameters and the level flags. It then reads either the full footing, floor, column, wall and
' beam arrays or, for short files, regenerates a rectangular building and its loads from the
' parameters. MyVER gates fields that only newer files contain.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Word
Imports System
Imports System.Drawing.Printing
Imports System.IO
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraReports
Imports DevExpress.XtraPrinting
Imports System.Drawing.Drawing2D


Partial Module MOD_Buildings


    ''' <summary>
    ''' Appends one column to e: its name, the level upper bound, the bottom and top grid indices,
    ''' the geometry, the color, the section and material text, then one row per level.
    ''' </summary>
    Sub BuildingColumn_ToString(ByRef C As BuildingColumn, ByRef e As String, ByRef DIVS As String, ByRef MyVER As Double)
        Dim i As Integer
        Dim N As Integer
        Dim S As String

        ' N is an upper bound, not a count: with levels 0..3, N = 3 and four rows follow.
        N = C.IsActive.GetUpperBound(0)

        S = C.Name
        ' A blank name is written as a single space so the name line is never empty.
        If S = "" Then S = " "
        e &= S & vbCrLf

        e &= N & vbCrLf
        e &= C.Bot_ColIndexI & DIVS & C.Bot_ColIndexJ & DIVS & C.Bot_ColIndexK & vbCrLf
        e &= C.Top_ColIndexI & DIVS & C.Top_ColIndexJ & DIVS & C.Top_ColIndexK & vbCrLf

        e &= C.W & DIVS & C.Xb & DIVS & C.Yb & DIVS & C.Zb & DIVS & C.Xt & DIVS & C.Yt & DIVS & C.Zt & vbCrLf
        ' The color is stored as its 32-bit ARGB integer so it can be rebuilt with Color.FromArgb.
        e &= C.MyColor.ToArgb & vbCrLf

        Section_ToString(C.SEC, e, DIVS)

        S = Material_ToString(C.MAT, DIVS, MyVER)
        e &= S

        ' The upper bound is written a second time here, directly before the per-level rows it
        ' counts.
        e &= N & vbCrLf

        ' Each row holds six values for level i and ends in vbCrLf; concatenation writes the
        ' Boolean values as True or False text.
        For i = 0 To N
            e &= C.IsActive(i) & DIVS
            e &= C.IsSupportedOnCol(i) & DIVS
            e &= C.IsSupportedOnFooting(i) & DIVS
            e &= C.IsSupportingCol(i) & DIVS
            e &= C.Pb(i) & DIVS
            e &= C.Pt(i) & vbCrLf
        Next


    End Sub
    ''' <summary>
    ''' Appends one floor: a name line, a header line ending with Z, a line holding the bounds m and
    ''' N, then m+1 per-level rows, N+1 per-support rows and (N+1)*(m+1) rows for the
    ''' two-dimensional flags.
    ''' </summary>
    Sub BuildingFloor_ToString(ByRef C As Floor, ByRef e As String, ByRef DIVS As String)
        Dim S As String
        Dim i, j, m, N As Integer

        S = C.name
        If S = "" Then S = " "
        e &= S & vbCrLf

        e &= C.Level_N & DIVS
        e &= C.n & DIVS
        e &= C.T & DIVS
        e &= C.Type & DIVS
        e &= C.Z & vbCrLf

        ' m bounds the level-indexed arrays and N bounds the support-indexed arrays; the loops
        ' below assume every array on the same index is at least that long.
        m = C.IsActive.GetUpperBound(0)
        N = C.Sup_ColIndexI.GetUpperBound(0)

        e &= m & DIVS & N & vbCrLf

        For j = 0 To m
            e &= C.DL(j) & DIVS
            e &= C.IsActive(j) & DIVS
            e &= C.LL(j) & DIVS
            e &= C.W(j) & vbCrLf
        Next

        For i = 0 To N
            e &= C.BeamIndex(i) & DIVS
            e &= C.IsSupportedOnFooting(i) & DIVS
            e &= C.Sup_ColIndexI(i) & DIVS
            e &= C.Sup_ColIndexJ(i) & DIVS
            e &= C.Sup_ColIndexK(i) & DIVS
            e &= C.WallIndex(i) & DIVS
            e &= C.X(i) & DIVS
            e &= C.Y(i) & vbCrLf
        Next

        ' Support index i is the outer loop and level j the inner one, so for m = 1 and N = 2 the
        ' six rows run (0,0),(0,1),(1,0),(1,1),(2,0),(2,1).
        For i = 0 To N
            For j = 0 To m
                e &= C.HasBeam(i, j) & DIVS
                e &= C.HasWall(i, j) & DIVS
                e &= C.IsSupportedOnCol(i, j) & DIVS
                e &= C.IsSupportedOnWall(i, j) & vbCrLf
            Next
        Next


    End Sub
    ''' <summary>
    ''' Appends one wall as a single DIVS-separated property line, a color line, the material text,
    ''' then one line per IsActive entry.
    ''' </summary>
    Sub BuildingWall_ToString(ByRef B As BuildingWall, ByRef e As String, ByRef DIVS As String, ByRef MyVER As Double)
        Dim i, n As Integer
        Dim S As String

        ' An unallocated IsActive makes GetUpperBound throw; the bound is then written as -1 and
        ' no flag lines follow.
        Try
            n = B.IsActive.GetUpperBound(0)
        Catch ex As Exception
            n = -1
        End Try

        ' Twenty-one values share this line in a fixed order, starting with the flag upper bound.
        e &= n & DIVS
        e &= B.DENS & DIVS
        e &= B.H & DIVS
        e &= B.IsBasement & DIVS
        e &= B.IsExterior & DIVS
        e &= B.IsInterior & DIVS
        e &= B.Load_I & DIVS
        e &= B.Load_J & DIVS
        e &= B.Load_K & DIVS
        e &= B.Load_Index & DIVS
        e &= B.LoadsType & DIVS
        e &= B.PERcentOpen & DIVS
        e &= B.T & DIVS
        e &= B.Type & DIVS
        e &= B.USE_MAT & DIVS
        e &= B.W & DIVS
        e &= B.xb1 & DIVS
        e &= B.xb2 & DIVS
        e &= B.yb1 & DIVS
        e &= B.yb2 & DIVS
        e &= B.zb & vbCrLf
        e &= B.MyColor.ToArgb & vbCrLf

        S = Material_ToString(B.MAT, DIVS, MyVER)
        e &= S

        ' Unlike the column and floor writers, this writer puts each flag on its own line.
        If n >= 0 Then
            For i = 0 To n
                e &= B.IsActive(i) & vbCrLf
            Next
        End If

    End Sub
    ''' <summary>
    ''' Writes a section as one line: A, bx, by, IsCircular and r.
    ''' </summary>
    Sub Section_ToString(ByRef S As Section, ByRef e As String, ByRef DIVS As String)
        e &= S.A & DIVS & S.bx & DIVS & S.by & DIVS & S.IsCircular & DIVS & S.r & vbCrLf
    End Sub
    ''' <summary>
    ''' Parses one building starting at character position n of e and leaves n just past the last
    ''' character consumed, so the caller can continue with whatever follows. MyI is passed on to
    ''' the generation routines used for short files.
    ''' </summary>
    Sub String_ToBuilding(ByRef e As String, ByRef n As Integer, ByRef B As Building, ByRef MyI As ProjectInformation, ByRef MyVER As Double, ByRef DIVS As String)
        Dim i, j, k As Integer
        Dim m, nj, NY As Integer
        Dim S As String
        Dim p As Integer
        Dim ShortInput As Boolean
        Dim TrueActive() As Boolean

        ' Each line value is the text from n up to the next vbCrLf, and n then advances by its
        ' length plus 2 for the line break. For example, with e beginning "Tower" & vbCrLf and n =
        ' 0, p = 5, S = "Tower" and n becomes 7.
        p = e.IndexOf(vbCrLf, n)
        S = e.Substring(n, p - n)
        B.Name = S
        n += S.Length + 2

        p = e.IndexOf(vbCrLf, n)
        S = e.Substring(n, p - n)
        ' This flag decides the rest of the layout: True means only parameters and level flags are
        ' stored, and the members are regenerated in the Else branch below.
        ShortInput = CBool(S)
        B.ShortVersion = ShortInput
        n += S.Length + 2

        ' Also consumes the three template walls and the three template sections, so n lands on
        ' the level-flag count.
        String_ToGeneralBuildingParameters(B, e, n, DIVS, MyVER)

        'GENERATE B.ISACTIVE
        Try
            ' The count line holds an upper bound; a negative value means no levels and clears
            ' B.IsActive. TrueActive keeps a copy of the flags for the short-file path.
            p = e.IndexOf(vbCrLf, n)
            S = e.Substring(n, p - n)
            m = S
            n += S.Length + 2
            If m >= 0 Then
                ReDim Preserve B.IsActive(m)
                ReDim Preserve TrueActive(m)
                For i = 0 To m
                    p = e.IndexOf(vbCrLf, n)
                    S = e.Substring(n, p - n)
                    B.IsActive(i) = CBool(S)
                    TrueActive(i) = CBool(S)
                    n += S.Length + 2
                Next
            Else
                B.IsActive = Nothing
            End If

        Catch ex As Exception
            ' A failure here ends the whole read, leaving the remaining building fields unset.
            MsgBox(ex.ToString, vbOKOnly, "DEEP: Error reading levels for building")
            Exit Sub
        End Try

        If ShortInput <> True Then


            'GENERATE B.FOOT
            Try
                ' The footing header is "m DIVS nj" on one line; n advances by 1 past a DIVS,
                ' which assumes DIVS is a single character.
                p = e.IndexOf(DIVS, n)
                S = e.Substring(n, p - n)
                m = S
                n += S.Length + 1

                p = e.IndexOf(vbCrLf, n)
                S = e.Substring(n, p - n)
                nj = S
                n += S.Length + 2
                ' The Throw sends a negative bound to the Catch, which shows no message for it; NY
                ' is still 0 at this point, so only m and nj decide.
                If m >= 0 And nj >= 0 Then
                    ReDim B.Foot(m, nj)
                Else
                    Throw New System.Exception
                End If

                For i = 0 To m
                    For j = 0 To nj
                        ' StringToFooting returns the new position rather than updating n in
                        ' place.
                        n = StringToFooting(e, B.Foot(i, j), n, MyVER, DIVS)
                    Next
                Next
            Catch ex As Exception
                If m < 0 Or nj < 0 Or NY < 0 Then
                    'THERE IS NO FOOTING ARRAY GENERATED FOR THIS BUILDING
                ElseIf m >= 0 And nj >= 0 And NY >= 0 Then
                    MsgBox(ex.ToString, vbOKOnly, "DEEP: Error Reading footings for building")
                End If
            End Try

            'GENERATE B.FLOORS
            Try
                p = e.IndexOf(DIVS, n)
                S = e.Substring(n, p - n)
                m = S
                n += S.Length + 1

                p = e.IndexOf(DIVS, n)
                S = e.Substring(n, p - n)
                nj = S
                n += S.Length + 1

                p = e.IndexOf(vbCrLf, n)
                S = e.Substring(n, p - n)
                NY = S
                n += S.Length + 2
                If m >= 0 And nj >= 0 And NY >= 0 Then
                    ReDim B.Floors(m, nj, NY)
                Else
                    Throw New System.Exception
                End If

                ' Floors are read with the third index outermost, then the first, then the second,
                ' and the text must list them in exactly this order. For bounds (1,0,1) the order
                ' is (0,0,0),(1,0,0),(0,0,1),(1,0,1).
                For j = 0 To NY
                    For i = 0 To m
                        For k = 0 To nj
                            String_ToBuildingFLoor(B.Floors(i, k, j), e, n, DIVS)
                        Next
                    Next
                Next
            Catch ex As Exception
                ' A read error after valid bounds is reported; negative bounds throw before the
                ' ReDim, leaving B.Floors unchanged and showing no message.
                If m < 0 Or nj < 0 Or NY < 0 Then
                    'THERE IS NO FLOOR ARRAY GENERATED FOR THIS BUILDING
                ElseIf m >= 0 And nj >= 0 And NY >= 0 Then
                    MsgBox(ex.ToString, vbOKOnly, "DEEP: Error Reading floors for building")
                End If
            End Try

            'GENERATE B.COLUMNS
            Try
                ' Columns use the same three-bound header and the same loop order as floors.
                p = e.IndexOf(DIVS, n)
                S = e.Substring(n, p - n)
                m = S
                n += S.Length + 1

                p = e.IndexOf(DIVS, n)
                S = e.Substring(n, p - n)
                nj = S
                n += S.Length + 1

                p = e.IndexOf(vbCrLf, n)
                S = e.Substring(n, p - n)
                NY = S
                n += S.Length + 2
                If m >= 0 And nj >= 0 And NY >= 0 Then
                    ReDim B.Columns(m, nj, NY)
                Else
                    Throw New System.Exception
                End If

                For j = 0 To NY
                    For i = 0 To m
                        For k = 0 To nj
                            String_ToBuildingColumn(B.Columns(i, k, j), e, n, DIVS, MyVER)
                        Next
                    Next
                Next
            Catch ex As Exception
                If m >= 0 And nj >= 0 And NY >= 0 Then
                    MsgBox(ex.ToString, vbOKOnly, "DEEP: Error reading columns for building")
                Else
                    'THERE ARE NO COLUMNS IN THIS BUILDING
                End If
            End Try

            'GENERATE B.WALLS
            Try
                ' Walls and beams are plain lists with only an upper-bound line before the ReDim;
                ' the error message reports i, the index being read when parsing failed.
                p = e.IndexOf(vbCrLf, n)
                S = e.Substring(n, p - n)
                m = S
                n += S.Length + 2
                ReDim B.Walls(m)
                For i = 0 To m
                    String_ToBuildingWall(B.Walls(i), e, n, DIVS, MyVER)
                Next
            Catch ex As Exception
                If m >= 0 Then
                    MsgBox(ex.ToString, vbOKOnly, "DEEP: Error reading building wall " & i)
                Else
                    'THERE ARE NO WALLS IN THIS BUILDING
                End If
            End Try

            'GENERATE B.Beams
            Try
                p = e.IndexOf(vbCrLf, n)
                S = e.Substring(n, p - n)
                m = S
                n += S.Length + 2
                ReDim B.Beams(m)
                For i = 0 To m
                    String_ToBuildingBeam(B.Beams(i), e, n, DIVS, MyVER)
                Next
            Catch ex As Exception
                If m >= 0 Then
                    MsgBox(ex.ToString, vbOKOnly, "DEEP: Error reading building beam " & i)
                Else
                    'THERE ARE NO BEAMS IN THIS BUILDING
                End If
            End Try

        Else
            ' For short files, the building is rebuilt as a rectangular layout from the general
            ' parameters, using the level upper bound just read.
            m = B.IsActive.GetUpperBound(0)
            Create_RectBuilding(B, B.HasBeams, B.HasGradeBeams, B.HasExteriorWalls, B.HasInteriorWalls, m, MyI)

            For i = 0 To m Step 1
                ' The level flags read from the text are written back into B.IsActive before loads
                ' are calculated for that level; first is True only for level 0.
                B.IsActive(i) = TrueActive(i)
                Try
                    Dim first As Boolean
                    If i = 0 Then
                        first = True
                    Else
                        first = False
                    End If
                    CALC_BuildingLoads(B, i, first, MyI)
                Catch ex As Exception
                    MsgBox(ex.ToString, vbOKOnly, "DEEP: ERROR GENERATING BUILDING LOADS AT OPEN FILE")
                End Try
            Next

            ' Runs once, after loads exist for every level.
            GenerateBuildingMat(B, True)
        End If

    End Sub
    ''' <summary>
    ''' Reads the shared building parameters and advances n throughout: one line of 28 values (27
    ''' ending in DIVS and the last in vbCrLf), an optional angle line, three template walls and
    ''' three template sections.
    ''' </summary>
    Sub String_ToGeneralBuildingParameters(ByRef B As Building, ByRef e As String, ByRef n As Integer, ByRef DIVS As String, ByRef MyVER As Double)
        Dim S As String
        Dim p As Integer

        p = e.IndexOf(DIVS, n)
        S = e.Substring(n, p - n)
        ' Numeric fields take the substring directly and VB converts the text implicitly under
        ' Option Strict Off; a value that does not convert raises an exception that nothing here
        ' catches.
        B.BeamDENS = S
        n += S.Length + 1

        p = e.IndexOf(DIVS, n)
        S = e.Substring(n, p - n)
        B.ColDENS = S
        n += S.Length + 1

        p = e.IndexOf(DIVS, n)
        S = e.Substring(n, p - n)
        B.DL = S
        n += S.Length + 1

        p = e.IndexOf(DIVS, n)
        S = e.Substring(n, p - n)
        B.DLB = S
        n += S.Length + 1

        p = e.IndexOf(DIVS, n)
        S = e.Substring(n, p - n)
        B.FloorT = S
        n += S.Length + 1

        p = e.IndexOf(DIVS, n)
        S = e.Substring(n, p - n)
        B.FloorTB = S
        n += S.Length + 1

        p = e.IndexOf(DIVS, n)
        S = e.Substring(n, p - n)
        B.FloorTBase = S
        n += S.Length + 1

        p = e.IndexOf(DIVS, n)
        S = e.Substring(n, p - n)
        B.FootBx = S
        n += S.Length + 1

        p = e.IndexOf(DIVS, n)
        S = e.Substring(n, p - n)
        B.FootBy = S
        n += S.Length + 1

        p = e.IndexOf(DIVS, n)
        S = e.Substring(n, p - n)
        B.FootT = S
        n += S.Length + 1

        p = e.IndexOf(DIVS, n)
        S = e.Substring(n, p - n)
        B.GradeEL = S
        n += S.Length + 1

        p = e.IndexOf(DIVS, n)
        S = e.Substring(n, p - n)
        B.H = S
        n += S.Length + 1

        p = e.IndexOf(DIVS, n)
        S = e.Substring(n, p - n)
        B.Hb = S
        n += S.Length + 1

        p = e.IndexOf(DIVS, n)
        S = e.Substring(n, p - n)
        B.HasBasementWalls = CBool(S)
        n += S.Length + 1

        p = e.IndexOf(DIVS, n)
        S = e.Substring(n, p - n)
        B.HasExteriorWalls = CBool(S)
        n += S.Length + 1

        p = e.IndexOf(DIVS, n)
        S = e.Substring(n, p - n)
        B.HasInteriorWalls = CBool(S)
        n += S.Length + 1

        p = e.IndexOf(DIVS, n)
        S = e.Substring(n, p - n)
        B.LL = S
        n += S.Length + 1

        p = e.IndexOf(DIVS, n)
        S = e.Substring(n, p - n)
        B.LLB = S
        n += S.Length + 1

        p = e.IndexOf(DIVS, n)
        S = e.Substring(n, p - n)
        ' Counts are converted with CInt, which rounds a fractional value rather than truncating
        ' it.
        B.nBasement = CInt(S)
        n += S.Length + 1

        p = e.IndexOf(DIVS, n)
        S = e.Substring(n, p - n)
        B.nFloors = CInt(S)
        n += S.Length + 1

        p = e.IndexOf(DIVS, n)
        S = e.Substring(n, p - n)
        B.nXcol = CInt(S)
        n += S.Length + 1

        p = e.IndexOf(DIVS, n)
        S = e.Substring(n, p - n)
        B.nYcol = CInt(S)
        n += S.Length + 1

        p = e.IndexOf(DIVS, n)
        S = e.Substring(n, p - n)
        B.ShowName = CBool(S)
        n += S.Length + 1

        p = e.IndexOf(DIVS, n)
        S = e.Substring(n, p - n)
        B.X0 = S
        n += S.Length + 1

        p = e.IndexOf(DIVS, n)
        S = e.Substring(n, p - n)
        B.Y0 = S
        n += S.Length + 1

        p = e.IndexOf(DIVS, n)
        S = e.Substring(n, p - n)
        B.Xwidth = S
        n += S.Length + 1

        p = e.IndexOf(DIVS, n)
        S = e.Substring(n, p - n)
        B.Ywidth = S
        n += S.Length + 1

        p = e.IndexOf(vbCrLf, n)
        S = e.Substring(n, p - n)
        B.IncludeReliefLoad = CBool(S)
        n += S.Length + 2

        ' Text written before version 8.0743 has no angle line, and B.THETA then keeps whatever
        ' value it already held.
        If MyVER >= 8.0743 Then
            p = e.IndexOf(vbCrLf, n)
            S = e.Substring(n, p - n)
            B.THETA = S
            n += S.Length + 2
        End If     'IF MYVER>=

        ' Order matters: basement, exterior and interior walls come first, then the beam, grade
        ' beam and column sections, each continuing from the n left by the one before.
        String_ToBuildingWall(B.BasementWall, e, n, DIVS, MyVER)
        String_ToBuildingWall(B.ExteriorWall, e, n, DIVS, MyVER)
        String_ToBuildingWall(B.InteriorWall, e, n, DIVS, MyVER)

        String_ToBuildingSection(B.BeamSec, e, n, DIVS)
        String_ToBuildingSection(B.GradeBeam, e, n, DIVS)
        String_ToBuildingSection(B.ColSec, e, n, DIVS)

    End Sub

End Module
