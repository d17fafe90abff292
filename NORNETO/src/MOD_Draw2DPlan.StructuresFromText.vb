' Serializes surface and wale-segment records to delimited text, and rebuilds whole sets of 3D
' structure arrays from such text. Every reader shares one cursor, n, passed ByRef. Each reader
' consumes fields from n onward and leaves n at the start of the next unread line. Fields within a
' line are split by DIVS, which adds 1 to n, and lines end with vbCrLf, which adds 2. An array is
' written as its upper bound followed by one entry per line, and a bound of -1 means the array is
' absent. Newer fields are read only when MyVER is high enough, so older texts fall back to
' defaults.
Option Strict Off
Option Explicit On
Imports System.math

Partial Module MOD_Draw2DPlan
#Region "D3_WaleSegmentToString"
    ''' <summary>
    ''' Writes the surface as four data lines. The first is Name and the four ForceZ values, and the
    ''' second runs from iPER to Zvar. The third is UserZ, and the fourth is UseWallOffset with
    ''' WP_Index. Then come three arrays in turn (Zuser/IsActive pairs, NFIX, NVAR), each as a count
    ''' line plus entry lines; NFIX and NVAR each follow a label line.
    ''' </summary>
    Function D3_Surface3DToString(ByRef S As Surface3D, ByRef DIVS As String) As String
        D3_Surface3DToString = ""
        Dim I As Integer
        Dim N As Integer
        With S
            D3_Surface3DToString &= .Name & DIVS
            D3_Surface3DToString &= .ForceZ & DIVS & .ForceZfix & DIVS & .ForceZper & DIVS & .ForceZvar & vbCrLf
            D3_Surface3DToString &= .iPER & DIVS & .IsExcavation & DIVS & .IsNatural & DIVS
            ' ToArgb writes the colour as one signed 32-bit integer, so it can be restored with a
            ' single integer parse.
            D3_Surface3DToString &= .MyColor.ToArgb & DIVS
            D3_Surface3DToString &= .UsePerimeter & DIVS & .Z & DIVS & .Zfix & DIVS & .Zper & DIVS & .Zvar & vbCrLf
            D3_Surface3DToString &= .UserZ & vbCrLf
            D3_Surface3DToString &= .UseWallOffset & DIVS & .WP_Index & vbCrLf
            Try
                ' GetUpperBound throws when the array is Nothing, and the handler turns that into
                ' -1. A zero-length array also reports -1, so both cases write the same "no
                ' entries" count.
                N = .IsActive.GetUpperBound(0)
            Catch ex As Exception
                N = -1
            End Try
            D3_Surface3DToString &= N & vbCrLf
            If N >= 0 Then
                For I = 0 To N
                    ' The loop bound comes from IsActive alone, so Zuser needs at least as many
                    ' elements or indexing throws. A bound of 1 writes two lines, each holding a
                    ' Zuser value and its flag.
                    D3_Surface3DToString &= .Zuser(I) & DIVS & .IsActive(I) & vbCrLf
                Next I
            End If
            ' This label line carries no data. Like the section header lines in
            ' StringToStructures3D, it sits just before a count line, and its own text says a
            ' reader skips it.
            D3_Surface3DToString &= "*** FIXED NODES IN SURFACE " & .Name & ", THIS LINE IS IGNORED" & vbCrLf
            Try
                N = .NFIX.GetUpperBound(0)
            Catch ex As Exception
                N = -1
            End Try
            D3_Surface3DToString &= N & vbCrLf
            If N >= 0 Then
                For I = 0 To N
                    D3_Surface3DToString &= .NFIX(I) & vbCrLf
                Next I
            End If
            D3_Surface3DToString &= "*** VARIABLE NODES IN SURFACE " & .Name & ", THIS LINE IS IGNORED" & vbCrLf
            Try
                N = .NVAR.GetUpperBound(0)
            Catch ex As Exception
                N = -1
            End Try
            D3_Surface3DToString &= N & vbCrLf
            If N >= 0 Then
                For I = 0 To N
                    D3_Surface3DToString &= .NVAR(I) & vbCrLf
                Next I
            End If
        End With
    End Function
    ''' <summary>
    ''' Writes the wale segment as two data lines: the first holds Name through RV2 joined by DIVS,
    ''' and the second holds UserActive. Then comes the IsActive count line and one flag per line.
    ''' Booleans are written as their string form, which CBool reads back.
    ''' </summary>
    Function D3_WaleSegmentToString(ByRef S As WaleSegment, ByVal DIVS As String) As String
        Dim I As Integer
        With S
            D3_WaleSegmentToString = .Name & DIVS & .Z & DIVS & .UseWallSegment & DIVS
            D3_WaleSegmentToString &= .SP_Index & DIVS & .WL_Index & DIVS & .WP_Index & DIVS
            D3_WaleSegmentToString &= .WS_Index & DIVS
            D3_WaleSegmentToString &= .AutoZ & DIVS & .N1 & DIVS & .N2 & DIVS
            D3_WaleSegmentToString &= .RM1 & DIVS & .RM2 & DIVS & .RP1 & DIVS & .RV1 & DIVS & .RV2 & vbCrLf
            D3_WaleSegmentToString &= .UserActive & vbCrLf
            Dim N As Integer
            Try
                N = .IsActive.GetUpperBound(0)
            Catch ex As Exception
                N = -1
            End Try
            ' Same convention as the surface arrays: -1 when IsActive is Nothing or empty,
            ' otherwise the upper bound.
            D3_WaleSegmentToString &= N & vbCrLf
            If N >= 0 Then
                For I = 0 To N
                    D3_WaleSegmentToString &= .IsActive(I) & vbCrLf
                Next I
            End If
        End With
    End Function
#End Region
    'Decode and add a structure from a String
    Sub StringToStructures3D(ByRef e As String,
                             ByRef n As Integer,
                             ByVal DIVS As String,
                             ByVal MyVER As Double,
                             ByRef N3D() As NODE,
                             ByRef N3D_Var() As NODE_VAR,
                             ByRef WP3D() As WallPerimeter,
                             ByRef STR3D() As Strut3D,
                             ByRef ANCH3D() As Anchor3D,
                             ByRef SLB3D() As Slab3D,
                             ByRef WALE3D() As WaleSegment,
                             ByRef SUR3D() As Surface3D,
                             ByRef PER3D() As Perimeter3D)

        'NODES
        Dim i As Integer
        ' Each section begins with a header line that is skipped by its length alone. Its content
        ' is never checked, so any text there is accepted.
        Dim j As Integer = e.IndexOf(vbCrLf, n)
        Dim s As String = e.Substring(n, j - n)
        Dim NC As Integer
        n += s.Length + 2
        j = e.IndexOf(vbCrLf, n)
        s = e.Substring(n, j - n)
        ' The count line holds an upper bound, not a length: "2" allocates three entries (0 to 2),
        ' and "-1" clears the array to Nothing. Non-numeric text makes CInt throw, and the
        ' exception propagates to the caller.
        NC = CInt(s)
        n += s.Length + 2
        If NC >= 0 Then
            ReDim N3D(NC)
            For i = 0 To NC
                ' Each element parser advances n by reference, so the loop relies on every element
                ' consuming exactly its own lines.
                D3_StringToNode(e, n, N3D(i), DIVS)
            Next i
        Else
            Try
                N3D = Nothing
            Catch ex As Exception
            End Try
        End If

        'NODES VARIABLE - ALLOCATABLES
        j = e.IndexOf(vbCrLf, n)
        s = e.Substring(n, j - n)
        n += s.Length + 2
        j = e.IndexOf(vbCrLf, n)
        s = e.Substring(n, j - n)
        NC = CInt(s)
        n += s.Length + 2
        If NC >= 0 Then
            ReDim N3D_Var(NC)
            For i = 0 To NC
                D3_StringToNodeVar(e, n, N3D_Var(i), DIVS)
            Next i
        Else
            Try
                N3D_Var = Nothing
            Catch ex As Exception
                NC = NC
            End Try
        End If

        'NODE COORDINATE CORRECTION VERSION 8.070 (uses default initializer values, that are = x2)
        If MyVER <= 8.071 Then
            Try
                N3D_Var(0).X = -400
                N3D_Var(0).Y = -400

                N3D_Var(1).X = -400
                N3D_Var(1).Y = 400

                N3D_Var(2).X = 400
                N3D_Var(2).Y = 400

                N3D_Var(3).X = 400
                N3D_Var(3).Y = -400

            Catch ex As Exception

            End Try
        End If

        'WallPerimeter
        j = e.IndexOf(vbCrLf, n)
        s = e.Substring(n, j - n)
        n += s.Length + 2
        j = e.IndexOf(vbCrLf, n)
        s = e.Substring(n, j - n)
        NC = CInt(s)
        n += s.Length + 2
        If NC >= 0 Then
            ReDim WP3D(NC)
            For i = 0 To NC
                ' MyVER is forwarded so that the wall perimeter parser knows whether the extra
                ' 8.071 line is present.
                D3_StringToWallPerimeter(e, n, WP3D(i), DIVS, MyVER)
            Next i
        Else
            Try
                WP3D = Nothing
            Catch ex As Exception
                NC = NC
            End Try
        End If

        'Strut3D
        j = e.IndexOf(vbCrLf, n)
        s = e.Substring(n, j - n)
        n += s.Length + 2
        j = e.IndexOf(vbCrLf, n)
        s = e.Substring(n, j - n)
        NC = CInt(s)
        n += s.Length + 2
        If NC >= 0 Then
            ReDim STR3D(NC)
            For i = 0 To NC
                ' Struts depend on MyVER for two optional lines, so a wrong version shifts every
                ' later section.
                D3_StringToStrut3D(e, n, STR3D(i), DIVS, MyVER)
            Next i
        Else
            Try
                STR3D = Nothing
            Catch ex As Exception

            End Try
        End If

        'Anchor3D
        j = e.IndexOf(vbCrLf, n)
        s = e.Substring(n, j - n)
        n += s.Length + 2
        j = e.IndexOf(vbCrLf, n)
        s = e.Substring(n, j - n)
        NC = CInt(s)
        n += s.Length + 2
        If NC >= 0 Then
            ReDim ANCH3D(NC)
            For i = 0 To NC
                D3_StringToAnchor3D(e, n, ANCH3D(i), DIVS)
            Next i
        Else
            Try
                ANCH3D = Nothing
            Catch ex As Exception

            End Try
        End If

        'Slab3D
        j = e.IndexOf(vbCrLf, n)
        s = e.Substring(n, j - n)
        n += s.Length + 2
        j = e.IndexOf(vbCrLf, n)
        s = e.Substring(n, j - n)
        NC = CInt(s)
        n += s.Length + 2
        If NC >= 0 Then
            ReDim SLB3D(NC)
            For i = 0 To NC
                D3_StringToSlab3D(e, n, SLB3D(i), DIVS, MyVER)
            Next i
        Else
            Try
                SLB3D = Nothing
            Catch ex As Exception

            End Try
        End If

        'Wale Segments
        j = e.IndexOf(vbCrLf, n)
        s = e.Substring(n, j - n)
        n += s.Length + 2
        j = e.IndexOf(vbCrLf, n)
        s = e.Substring(n, j - n)
        NC = CInt(s)
        n += s.Length + 2
        If NC >= 0 Then
            ReDim WALE3D(NC)
            For i = 0 To NC
                D3_StringToWaleSegment(e, n, WALE3D(i), DIVS)
            Next i
        Else
            Try
                WALE3D = Nothing
            Catch ex As Exception

            End Try
        End If

        'Surface3D
        j = e.IndexOf(vbCrLf, n)
        s = e.Substring(n, j - n)
        n += s.Length + 2
        j = e.IndexOf(vbCrLf, n)
        s = e.Substring(n, j - n)
        NC = CInt(s)
        n += s.Length + 2
        If NC >= 0 Then
            ReDim SUR3D(NC)
            For i = 0 To NC
                D3_StringToSurface3D(e, n, SUR3D(i), DIVS, MyVER)
            Next i
        Else
            Try
                SUR3D = Nothing
            Catch ex As Exception

            End Try
        End If

        'Perimeter3D
        j = e.IndexOf(vbCrLf, n)
        s = e.Substring(n, j - n)
        n += s.Length + 2
        j = e.IndexOf(vbCrLf, n)
        s = e.Substring(n, j - n)
        NC = CInt(s)
        n += s.Length + 2
        If NC >= 0 Then
            ReDim PER3D(NC)
            For i = 0 To NC
                D3_StringToPerimeter3D(e, n, PER3D(i), DIVS, MyVER)
            Next i
        Else
            Try
                PER3D = Nothing
            Catch ex As Exception

            End Try
        End If

    End Sub
    ''' <summary>
    ''' Parses one node from a single line of six fields: Name, X, Y, Z, Index and IsSurface. For
    ''' example, with DIVS ";", the text "A;1.5;2;0;7;True" starting at n=0 leaves n at 6 after X
    ''' and 12 after Index. It ends at 18, the line length including CRLF.
    ''' </summary>
    Sub D3_StringToNode(ByRef e As String,
                        ByRef n As Integer,
                        ByRef P As NODE,
                        ByRef DIVS As String)

        ' DIVS must not occur inside any field, including numbers formatted by the current
        ' culture, because IndexOf takes the first match. If no match is found, j is -1, and
        ' Substring throws ArgumentOutOfRangeException.
        Dim j As Integer = e.IndexOf(DIVS, n)
        Dim s As String = e.Substring(n, j - n)

        P.Name = s
        n += s.Length + 1
        j = e.IndexOf(DIVS, n)
        s = e.Substring(n, j - n)

        P.X = CDbl(s)
        n += s.Length + 1
        j = e.IndexOf(DIVS, n)
        s = e.Substring(n, j - n)

        P.Y = CDbl(s)
        n += s.Length + 1
        j = e.IndexOf(DIVS, n)
        s = e.Substring(n, j - n)

        P.Z = CDbl(s)
        n += s.Length + 1
        j = e.IndexOf(DIVS, n)
        s = e.Substring(n, j - n)

        P.Index = CInt(s)
        n += s.Length + 1
        j = e.IndexOf(vbCrLf, n)
        s = e.Substring(n, j - n)

        P.IsSurface = CBool(s)
        n += s.Length + 2
    End Sub
    ''' <summary>
    ''' A variable node is one line holding Name, X, Y and the upper bound NZ, followed by NZ+1
    ''' lines with one Z value each.
    ''' </summary>
    Sub D3_StringToNodeVar(ByRef e As String,
                           ByRef n As Integer,
                           ByRef P As NODE_VAR,
                           ByRef DIVS As String)

        Dim j As Integer = e.IndexOf(DIVS, n)
        Dim s As String = e.Substring(n, j - n)
        Dim NZ As Integer
        Dim i As Integer

        P.Name = s
        n += s.Length + 1

        j = e.IndexOf(DIVS, n)
        s = e.Substring(n, j - n)

        P.X = CDbl(s)
        n += s.Length + 1
        j = e.IndexOf(DIVS, n)
        s = e.Substring(n, j - n)
        P.Y = CDbl(s)
        n += s.Length + 1

        j = e.IndexOf(vbCrLf, n)
        s = e.Substring(n, j - n)
        NZ = CInt(s)

        n += s.Length + 2

        ' A negative NZ still leaves P.Z with one element holding 0, so code indexing Z(0) never
        ' meets Nothing here.
        If NZ >= 0 Then
            ReDim P.Z(NZ)
            For i = 0 To NZ
                j = e.IndexOf(vbCrLf, n)
                s = e.Substring(n, j - n)
                P.Z(i) = CDbl(s)

                n += s.Length + 2
            Next i
        Else
            ReDim P.Z(0)
        End If


    End Sub
    ''' <summary>
    ''' Parses one wall segment from a single line: Name, L1, L2, N1, N2 and ToeType, with ToeType
    ''' ending the line.
    ''' </summary>
    Sub D3_StringToWallSegment(ByRef e As String,
                               ByRef n As Integer,
                               ByRef P As WallSegment,
                               ByRef DIVS As String)
        Dim i As Integer
        Dim j As Integer = e.IndexOf(DIVS, n)
        Dim s As String = e.Substring(n, j - n)

        P.Name = s
        n += s.Length + 1
        j = e.IndexOf(DIVS, n)
        s = e.Substring(n, j - n)
        P.L1 = CDbl(s)
        n += s.Length + 1
        j = e.IndexOf(DIVS, n)
        s = e.Substring(n, j - n)

        P.L2 = CDbl(s)
        n += s.Length + 1
        j = e.IndexOf(DIVS, n)
        s = e.Substring(n, j - n)

        P.N1 = CInt(s)
        n += s.Length + 1
        j = e.IndexOf(DIVS, n)
        s = e.Substring(n, j - n)

        P.N2 = CInt(s)
        n += s.Length + 1
        j = e.IndexOf(vbCrLf, n)
        s = e.Substring(n, j - n)

        P.ToeType = CInt(s)
        n += s.Length + 2

    End Sub
    ''' <summary>
    ''' Reads the perimeter header line (Name, DS_Index, UserActive, W_Index). Then it reads an
    ''' optional line from 8.071 on, the segment count with its segment lines, a skipped label line,
    ''' and the IsActive count with one flag per line.
    ''' </summary>
    Sub D3_StringToWallPerimeter(ByRef e As String,
                                 ByRef n As Integer,
                                 ByRef P As WallPerimeter,
                                 ByRef DIVS As String,
                                 ByRef MyVER As Double)
        Dim i As Integer
        Dim j As Integer = e.IndexOf(DIVS, n)
        Dim s As String = e.Substring(n, j - n)
        Dim NC As Integer
        P.Name = s
        n += s.Length + 1
        j = e.IndexOf(DIVS, n)
        s = e.Substring(n, j - n)
        P.DS_Index = CInt(s)
        n += s.Length + 1
        j = e.IndexOf(DIVS, n)
        s = e.Substring(n, j - n)
        P.UserActive = CBool(s)
        n += s.Length + 1
        j = e.IndexOf(vbCrLf, n)
        s = e.Substring(n, j - n)
        P.W_Index = CInt(s)
        n += s.Length + 2

        ' Texts older than 8.071 lack this line, so the cursor is left untouched and defaults fill
        ' the two fields.
        If MyVER >= 8.071 Then
            j = e.IndexOf(DIVS, n)
            s = e.Substring(n, j - n)
            P.UsePerimeterOnly = CBool(s)
            n += s.Length + 1
            j = e.IndexOf(vbCrLf, n)
            s = e.Substring(n, j - n)
            P.PER_Index = CInt(s)
            n += s.Length + 2
        Else
            P.UsePerimeterOnly = False
            P.PER_Index = 0
        End If

        j = e.IndexOf(vbCrLf, n)
        s = e.Substring(n, j - n)
        NC = CInt(s)
        n += s.Length + 2
        If NC >= 0 Then
            ReDim P.SEGS(NC)
            For i = 0 To NC
                D3_StringToWallSegment(e, n, P.SEGS(i), DIVS)
            Next i
        Else
            Try
                P.SEGS = Nothing
            Catch ex As Exception

            End Try
        End If

        ' Skips the label line between the segment list and the IsActive count without inspecting
        ' it.
        j = e.IndexOf(vbCrLf, n)
        s = e.Substring(n, j - n)
        n += s.Length + 2
        j = e.IndexOf(vbCrLf, n)
        s = e.Substring(n, j - n)
        NC = CInt(s)
        n += s.Length + 2

        If NC >= 0 Then
            ReDim P.IsActive(NC)
            For i = 0 To NC
                j = e.IndexOf(vbCrLf, n)
                s = e.Substring(n, j - n)
                P.IsActive(i) = CBool(s)
                n += s.Length + 2
            Next i
        Else
            ' An absent IsActive list becomes a single True entry, so the perimeter counts as
            ' active by default. Strut3D instead leaves its single entry False.
            ReDim P.IsActive(0)
            P.IsActive(0) = True
        End If
    End Sub
    ''' <summary>
    ''' A strut spans at least three lines. The first runs Name to WL2_Index, the second holds
    ''' GenMultiple and S, and the third holds UserActive. Version-gated lines follow, then the
    ''' IsActive count and flags.
    ''' </summary>
    Sub D3_StringToStrut3D(
        ByRef e As String,
                            ByRef n As Integer,
                            ByRef P As Strut3D,
                            ByRef DIVS As String,
                            ByRef MyVER As Double)
        Dim i As Integer
        Dim j As Integer = e.IndexOf(DIVS, n)
        Dim s As String = e.Substring(n, j - n)
        Dim NC As Integer
        P.Name = s
        n += s.Length + 1
        j = e.IndexOf(DIVS, n)
        s = e.Substring(n, j - n)
        P.SP_Index = CInt(s)
        n += s.Length + 1
        j = e.IndexOf(DIVS, n)
        s = e.Substring(n, j - n)
        P.N1 = CInt(s)
        n += s.Length + 1
        j = e.IndexOf(DIVS, n)
        s = e.Substring(n, j - n)

        P.N2 = CInt(s)
        n += s.Length + 1
        j = e.IndexOf(DIVS, n)
        s = e.Substring(n, j - n)

        P.IsConcrete = CBool(s)
        n += s.Length + 1
        j = e.IndexOf(DIVS, n)
        s = e.Substring(n, j - n)

        P.OFFset1 = CDbl(s)
        n += s.Length + 1
        j = e.IndexOf(DIVS, n)
        s = e.Substring(n, j - n)

        P.OFFset2 = CDbl(s)
        n += s.Length + 1
        j = e.IndexOf(DIVS, n)
        s = e.Substring(n, j - n)

        P.UseWaleN1 = CBool(s)
        n += s.Length + 1
        j = e.IndexOf(DIVS, n)
        s = e.Substring(n, j - n)

        P.UseWaleN2 = CBool(s)
        n += s.Length + 1
        j = e.IndexOf(DIVS, n)
        s = e.Substring(n, j - n)

        P.WL1_Index = CInt(s)
        n += s.Length + 1
        j = e.IndexOf(vbCrLf, n)
        s = e.Substring(n, j - n)

        ' WL2_Index ends the first line, so n skips the two-character CRLF rather than one DIVS.
        P.WL2_Index = CInt(s)
        n += s.Length + 2
        j = e.IndexOf(DIVS, n)
        s = e.Substring(n, j - n)

        P.GenMultiple = CBool(s)
        n += s.Length + 1
        j = e.IndexOf(vbCrLf, n)
        s = e.Substring(n, j - n)

        P.S = CDbl(s)
        n += s.Length + 2
        j = e.IndexOf(vbCrLf, n)
        s = e.Substring(n, j - n)

        P.UserActive = CBool(s)
        n += s.Length + 2

        ' The raker line (IsRaker, AngleZ, AngleXY) exists from 8.071. Below that, the strut is
        ' treated as non-raker with both angles 0.
        If MyVER >= 8.071 Then
            j = e.IndexOf(DIVS, n)
            s = e.Substring(n, j - n)

            P.IsRaker = CBool(s)
            n += s.Length + 1
            j = e.IndexOf(DIVS, n)
            s = e.Substring(n, j - n)

            P.AngleZ = CDbl(s)
            n += s.Length + 1
            j = e.IndexOf(vbCrLf, n)
            s = e.Substring(n, j - n)

            P.AngleXY = CDbl(s)
            n += s.Length + 2
        Else
            P.IsRaker = False
            P.AngleZ = 0
            P.AngleXY = 0
        End If

        ' The custom-length line exists from 8.072 on. Older texts get Luser = 1 with UseCustomL
        ' off, so Luser is unused by default.
        If MyVER >= 8.072 Then
            j = e.IndexOf(DIVS, n)
            s = e.Substring(n, j - n)

            P.UseCustomL = CBool(s)
            n += s.Length + 1
            j = e.IndexOf(vbCrLf, n)
            s = e.Substring(n, j - n)

            P.Luser = CDbl(s)
            n += s.Length + 2
        Else
            P.Luser = 1
            P.UseCustomL = False
        End If

        ' Unlike the wall perimeter, no label line precedes this count; the count follows the last
        ' field line directly.
        j = e.IndexOf(vbCrLf, n)
        s = e.Substring(n, j - n)
        NC = CInt(s)
        n += s.Length + 2

        If NC >= 0 Then
            ReDim P.IsActive(NC)
            For i = 0 To NC
                j = e.IndexOf(vbCrLf, n)
                s = e.Substring(n, j - n)
                P.IsActive(i) = CBool(s)
                n += s.Length + 2
            Next i
        Else
            ' A negative count yields one IsActive entry left at its default False.
            ReDim P.IsActive(0)
        End If
    End Sub


End Module
