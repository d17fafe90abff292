' Serializes the module's 3D structural model into delimited text and writes it to disk.
' Generate3Dtempfiles and Generate3Dtempfile build per-stage text with Generate3DText, put a
' #PHASES header in front of multi-stage output, and write through file number 15.
' Structures3D_ToString emits each structure array as a section: a starred heading line, the
' array's upper bound (-1 when empty or unallocated), then one record per element built by the
' matching D3_ helper. Fields in a record are joined by the caller's DIVS separator and lines end
' with vbCrLf. Nested arrays such as segments and activation flags follow the same
' upper-bound-then-items pattern, so a reader must consume the sections in exactly this order.
Imports System.Math
Partial Module MOD_Draw2DPlan

    ' DEEP DESIGN 3D VARIABLES
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function Generate3Dtempfiles(MyN As Integer, OnlyThisStage As Boolean, FileBaseS As String) As Boolean
        ' OK starts True and is cleared only in the Catch, so any failure in creating the folder,
        ' generating text or writing returns False instead of raising an error.
        Dim OK As Boolean = True
        Dim MyStage As Integer
        Dim MaxStage As Integer
        ' The folder name is appended directly, so ParentDirectory must already end with a
        ' backslash. FileOpen does not create folders, so Temp3Dfiles is created first.
        Dim outfile As String = ParentDirectory & "Temp3Dfiles\"
        Dim STR As String
        Dim myFile As String
        ' Closing handle 15 first releases it if an earlier run failed between FileOpen and
        ' FileClose; the error raised when nothing is open is swallowed.
        Try : FileClose(15) : Catch ex As Exception : End Try
        Try
            IO.Directory.CreateDirectory(outfile)
            ' With OnlyThisStage, only stage MyN is written and there is no #PHASES header;
            ' otherwise MyN is ignored and every stage from 0 to MaxStage is concatenated.
            If OnlyThisStage Then
                STR = Generate3DText(MyN, NODES, NODES_VAR, WallPerimeters, Surfaces3D, Perimeters3D, Struts3D, Anchors3D, Slabs3D, WaleSegments, DesignSections)
                myFile = outfile & FileBaseS & ".ddt"
                FileOpen(15, myFile, OpenMode.Output)
                PrintLine(15, STR) : FileClose(15)
            Else
                MaxStage = GEN3D_MaxNoOfStages()
                ' STR is still Nothing here, which VB concatenation treats as empty. The count is
                ' MaxStage + 1 because stages are numbered from 0, so MaxStage 3 writes "#PHASES
                ' 4" and a blank line, followed by four stage blocks.
                STR = STR & "#PHASES " & CStr(MaxStage + 1) & vbCrLf & vbCrLf
                Dim MyStr As String
                For MyStage = 0 To MaxStage
                    MyStr = Generate3DText(MyStage, NODES, NODES_VAR, WallPerimeters, Surfaces3D, Perimeters3D, Struts3D, Anchors3D, Slabs3D, WaleSegments, DesignSections)
                    STR = STR & MyStr
                Next MyStage
                ' Both branches target the same FileBaseS.ddt name, and OpenMode.Output replaces
                ' any existing file with that name.
                myFile = outfile & FileBaseS & ".ddt"
                FileOpen(15, myFile, OpenMode.Output)
                ' PrintLine adds one more line break after the text, which already ends in vbCrLf.
                PrintLine(15, STR) : FileClose(15)
            End If
        Catch ex As Exception
            OK = False
        End Try
        Generate3Dtempfiles = OK
    End Function
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function Generate3Dtempfile(MyN As Integer, OnlyThisStage As Boolean, targetDirFile As String) As Boolean
        ' Always writes all stages with the #PHASES header, but to the full path the caller gives.
        ' No folder is created, so a missing directory makes FileOpen fail and the function
        ' returns False.
        Dim OK As Boolean = True
        Dim MyStage As Integer
        Dim MaxStage As Integer
        Dim STR As String
        Dim myFile As String
        Try : FileClose(15) : Catch ex As Exception : End Try
        Try
            MaxStage = GEN3D_MaxNoOfStages()
            STR = STR & "#PHASES " & CStr(MaxStage + 1) & vbCrLf & vbCrLf
            Dim MyStr As String
            For MyStage = 0 To MaxStage
                MyStr = Generate3DText(MyStage, NODES, NODES_VAR, WallPerimeters, Surfaces3D, Perimeters3D, Struts3D, Anchors3D, Slabs3D, WaleSegments, DesignSections)
                STR = STR & MyStr
            Next MyStage
            myFile = targetDirFile
            FileOpen(15, myFile, OpenMode.Output)
            PrintLine(15, STR) : FileClose(15)
        Catch ex As Exception
            OK = False
        End Try
        Generate3Dtempfile = OK
    End Function
#Region "3D Data Tosting"
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function Structures3D_ToString(ByVal DIVS As String, ByRef N3D() As NODE, ByRef N3D_Var() As NODE_VAR, ByRef WP3D() As WallPerimeter, ByRef STR3D() As Strut3D, ByRef ANCH3D() As Anchor3D, ByRef SLB3D() As Slab3D, ByRef WALE3D() As WaleSegment, ByRef SUR3D() As Surface3D, ByRef PER3D() As Perimeter3D) As String
        ' Every section uses the same pattern, so adding a structure type means adding a matching
        ' block in the position where readers expect it. Because the arrays are passed ByRef, the
        ' Else branches reset the caller's own empty arrays to Nothing.
        Dim STR As String
        STR = "** 3D NODE DATA **" & vbCrLf
        Dim UB As Integer
        Dim I As Integer
        Dim MyStr As String
        ' GetUpperBound throws on an unallocated array, and the Catch maps that to -1. A
        ' zero-length array also yields -1, so both cases write "-1" and no records, while three
        ' nodes write "2".
        Try : UB = N3D.GetUpperBound(0) : Catch ex As Exception : UB = -1 : End Try
        STR = STR & CStr(UB) & vbCrLf
        If UB >= 0 Then
            For I = 0 To UB
                MyStr = D3_NodeToString(N3D(I), DIVS)
                STR = STR & MyStr
            Next I
        Else
            ' This reaches back to the caller's variable: a zero-length array becomes Nothing
            ' after serialization.
            Try : N3D = Nothing : Catch ex As Exception : End Try
        End If
        STR = STR & "** 3D VARIABLE NODE DATA **" & vbCrLf
        Try : UB = N3D_Var.GetUpperBound(0) : Catch ex As Exception : UB = -1 : End Try
        STR = STR & CStr(UB) & vbCrLf
        If UB >= 0 Then
            For I = 0 To UB
                MyStr = D3_NodeVarTostring(N3D_Var(I), DIVS)
                STR = STR & MyStr
            Next I
        Else
            Try : N3D_Var = Nothing : Catch ex As Exception : End Try
        End If
        STR = STR & "** 3D WALL PERIMETER DATA **" & vbCrLf
        Try : UB = WP3D.GetUpperBound(0) : Catch ex As Exception : UB = -1 : End Try
        STR = STR & CStr(UB) & vbCrLf
        If UB >= 0 Then
            For I = 0 To UB
                MyStr = D3_WallPerimeterToString(WP3D(I), DIVS)
                STR = STR & MyStr
            Next I
        Else
            Try : WP3D = Nothing : Catch ex As Exception : End Try
        End If
        STR = STR & "** 3D STRUT DATA **" & vbCrLf
        Try : UB = STR3D.GetUpperBound(0) : Catch ex As Exception : UB = -1 : End Try
        STR = STR & CStr(UB) & vbCrLf
        If UB >= 0 Then
            For I = 0 To UB
                MyStr = D3_Strut3DToString(STR3D(I), DIVS)
                STR = STR & MyStr
            Next I
        Else
            Try : STR3D = Nothing : Catch ex As Exception : End Try
        End If
        STR = STR & "** 3D ANCHOR DATA **" & vbCrLf
        Try : UB = ANCH3D.GetUpperBound(0) : Catch ex As Exception : UB = -1 : End Try
        STR = STR & CStr(UB) & vbCrLf
        If UB >= 0 Then
            For I = 0 To UB
                MyStr = D3_Anchor3DToString(ANCH3D(I), DIVS)
                STR = STR & MyStr
            Next I
        Else
            Try : ANCH3D = Nothing : Catch ex As Exception : End Try
        End If
        STR = STR & "** 3D SLAB DATA **" & vbCrLf
        Try : UB = SLB3D.GetUpperBound(0) : Catch ex As Exception : UB = -1 : End Try
        STR = STR & CStr(UB) & vbCrLf
        If UB >= 0 Then
            For I = 0 To UB
                MyStr = D3_Slab3DToString(SLB3D(I), DIVS)
                STR = STR & MyStr
            Next I
        Else
            Try : SLB3D = Nothing : Catch ex As Exception : End Try
        End If
        STR = STR & "** 3D WALE SEGMENTS DATA **" & vbCrLf
        Try : UB = WALE3D.GetUpperBound(0) : Catch ex As Exception : UB = -1 : End Try
        STR = STR & CStr(UB) & vbCrLf
        If UB >= 0 Then
            For I = 0 To UB
                MyStr = D3_WaleSegmentToString(WALE3D(I), DIVS)
                STR = STR & MyStr
            Next I
        Else
            Try : WALE3D = Nothing : Catch ex As Exception : End Try
        End If
        STR = STR & "** 3D SURFACE DATA **" & vbCrLf
        Try : UB = SUR3D.GetUpperBound(0) : Catch ex As Exception : UB = -1 : End Try
        STR = STR & CStr(UB) & vbCrLf
        If UB >= 0 Then
            For I = 0 To UB
                MyStr = D3_Surface3DToString(SUR3D(I), DIVS)
                STR = STR & MyStr
            Next I
        Else
            Try : SUR3D = Nothing : Catch ex As Exception : End Try
        End If
        ' This heading has two spaces before DATA, and any reader matching headings by text must
        ' use it exactly.
        STR = STR & "** 3D PERIMETER  DATA **" & vbCrLf
        Try : UB = PER3D.GetUpperBound(0) : Catch ex As Exception : UB = -1 : End Try
        STR = STR & CStr(UB) & vbCrLf
        If UB >= 0 Then
            For I = 0 To UB
                MyStr = D3_Perimeter3DToString(PER3D(I), DIVS)
                STR = STR & MyStr
            Next I
        Else
            Try : PER3D = Nothing : Catch ex As Exception : End Try
        End If
        Structures3D_ToString = STR
    End Function
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function D3_NodeToString(ByRef N As NODE, ByVal DIVS As String) As String
        Dim STR As String
        ' Numbers and booleans are turned into text by & using the current culture, so a decimal
        ' separator can look like DIVS if the two characters are the same.
        STR = N.Name & DIVS & N.X & DIVS & N.Y & DIVS & N.Z & DIVS & N.Index & DIVS & N.IsSurface & vbCrLf
        D3_NodeToString = STR
    End Function
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function D3_NodeVarTostring(ByRef N As NODE_VAR, ByVal DIVS As String) As String
        Dim STR As String
        Dim I As Integer
        Dim UB As Integer
        ' The first line ends with the upper bound of Z, not its length. Each Z value then gets
        ' its own line, so two Z levels write "...DIVS1" followed by two value lines.
        Try : UB = N.Z.GetUpperBound(0) : Catch ex As Exception : UB = -1 : End Try
        STR = N.Name & DIVS & N.X & DIVS & N.Y & DIVS & CStr(UB) & vbCrLf
        If UB >= 0 Then
            For I = 0 To UB
                STR = STR & N.Z(I) & vbCrLf
            Next I
        End If
        D3_NodeVarTostring = STR
    End Function
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function D3_WallSegmentTostring(ByRef W As WallSegment, ByVal DIVS As String) As String
        Dim STR As String
        ' STR starts as Nothing and concatenates as empty, giving one line of name, L1, L2, N1, N2
        ' and ToeType.
        STR = STR & W.Name & DIVS
        STR = STR & W.L1 & DIVS & W.L2 & DIVS
        STR = STR & W.N1 & DIVS & W.N2 & DIVS & W.ToeType & vbCrLf
        D3_WallSegmentTostring = STR
    End Function
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function D3_WallPerimeterToString(ByRef W As WallPerimeter, ByVal DIVS As String)
        ' A wall perimeter record is two header lines, the segment upper bound and one line per
        ' segment, then the activations heading, the flag upper bound and one flag per line.
        Dim UBA As Integer
        Dim I As Integer
        Dim MyStr As String
        Dim STR As String
        STR = W.Name & DIVS & W.DS_Index & DIVS & W.UserActive & DIVS & W.W_Index & vbCrLf
        STR = STR & W.UsePerimeterOnly & DIVS & W.PER_Index & vbCrLf
        ' An unallocated SEGS array writes -1 and no segment lines, so a reader can tell it apart
        ' from a perimeter with segments.
        Try : UBA = W.SEGS.GetUpperBound(0) : Catch ex As Exception : UBA = -1 : End Try
        STR = STR & UBA & vbCrLf
        If UBA >= 0 Then
            For I = 0 To UBA
                MyStr = D3_WallSegmentTostring(W.SEGS(I), DIVS)
                STR = STR & MyStr
            Next I
        End If
        STR = STR & "** WALL PERIMETER ACTIVATIONS **" & vbCrLf
        Try : UBA = W.IsActive.GetUpperBound(0) : Catch ex As Exception : UBA = -1 : End Try
        STR = STR & CStr(UBA) & vbCrLf
        If UBA >= 0 Then
            For I = 0 To UBA
                STR = STR & W.IsActive(I) & vbCrLf
            Next I
        End If
        D3_WallPerimeterToString = STR
    End Function
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function D3_Strut3DToString(ByRef S As Strut3D, ByVal DIVS As String) As String
        Dim STR As String
        ' A strut record takes five lines before its activations: identity, nodes and wale links;
        ' GenMultiple with S; UserActive; the raker angles; and the custom length.
        STR = STR & S.Name & DIVS & S.SP_Index & DIVS
        STR = STR & S.N1 & DIVS & S.N2 & DIVS & S.IsConcrete & DIVS & S.OFFset1 & DIVS & S.OFFset2 & DIVS
        STR = STR & S.UseWaleN1 & DIVS & S.UseWaleN2 & DIVS & S.WL1_Index & DIVS & S.WL2_Index & vbCrLf
        STR = STR & S.GenMultiple & DIVS & S.S & vbCrLf
        STR = STR & S.UserActive & vbCrLf
        STR = STR & S.IsRaker & DIVS & S.AngleZ & DIVS & S.AngleXY & vbCrLf
        STR = STR & S.UseCustomL & DIVS & S.Luser & vbCrLf
        Dim I As Integer
        Dim UBA As Integer
        ' IsActive gets the same upper-bound-then-values layout as in the other records, with -1
        ' when the array is missing.
        Try : UBA = S.IsActive.GetUpperBound(0) : Catch ex As Exception : UBA = -1 : End Try
        STR = STR & CStr(UBA) & vbCrLf
        If UBA >= 0 Then
            For I = 0 To UBA
                STR = STR & S.IsActive(I) & vbCrLf
            Next I
        End If
        D3_Strut3DToString = STR
    End Function
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function D3_Anchor3DToString(ByRef S As Anchor3D, ByRef DIVS As String) As String
        Dim STR As String
        ' The first anchor line holds seventeen fields ending with Xoff2, and UserActive gets a
        ' line of its own.
        STR = STR & S.Name & DIVS & S.TB_Index & DIVS & S.angleB & DIVS & S.angleZ & DIVS & S.AutoAngle & DIVS & S.AutoGEN & DIVS
        STR = STR & S.N1 & DIVS & S.N2 & DIVS & S.Lfix & DIVS & S.Lfree & DIVS
        STR = STR & S.UseNode2 & DIVS & S.UseWale1 & DIVS & S.UseWale2 & DIVS & S.WS_Index1 & DIVS & S.WS_Index2 & DIVS & S.Xoff1 & DIVS & S.Xoff2 & vbCrLf
        STR = STR & S.UserActive & vbCrLf
        Dim I As Integer
        Dim UBA As Integer
        ' Activation flags follow with their upper bound first, one value per line.
        Try : UBA = S.IsActive.GetUpperBound(0) : Catch ex As Exception : UBA = -1 : End Try
        STR = STR & CStr(UBA) & vbCrLf
        If UBA >= 0 Then
            For I = 0 To UBA
                STR = STR & S.IsActive(I) & vbCrLf
            Next I
        End If
        D3_Anchor3DToString = STR
    End Function
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function D3_Perimeter3DToString(ByRef P As Perimeter3D, ByVal DIVS As String) As String
        Dim STR As String
        ' Name and IsOpen each take a full line, and the point count goes on a separate line after
        ' them.
        STR = P.Name & vbCrLf
        STR = STR & P.IsOpen & vbCrLf
        Dim UBA As Integer
        ' N1, OFF and IsVAR are treated as parallel arrays sized by N1. If OFF or IsVAR is
        ' shorter, the indexing throws, and nothing here catches it.
        Try : UBA = P.N1.GetUpperBound(0) : Catch ex As Exception : UBA = -1 : End Try
        STR = STR & UBA & vbCrLf
        If UBA >= 0 Then
            For I As Integer = 0 To UBA
                STR = STR & P.N1(I) & DIVS & P.OFF(I) & DIVS & P.IsVAR(I) & vbCrLf
            Next I
        End If
        D3_Perimeter3DToString = STR
    End Function
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function D3_Slab3DToString(ByRef S As Slab3D, ByRef DIVS As String) As String
        Dim STR As String
        ' A slab takes two lines: thirteen placement and reference fields, then SP_Index and
        ' UserActive.
        STR = S.Name & DIVS & S.DS_Index & DIVS & S.SL_Index & DIVS & S.PER_Index & DIVS
        STR = STR & S.ACT_SUR & DIVS & S.Allign & DIVS & S.AutoSupZ & DIVS
        STR = STR & S.RelateToDS & DIVS & S.SUR_Index & DIVS & S.Type & DIVS & S.UserZ & DIVS & S.Z & DIVS & S.Zoff & vbCrLf
        STR = STR & S.SP_Index & DIVS & S.UserActive & vbCrLf
        Dim I As Integer
        Dim UBA As Integer
        ' As in the other records, the activation flags follow as an upper bound and then one
        ' value per line.
        Try : UBA = S.IsActive.GetUpperBound(0) : Catch ex As Exception : UBA = -1 : End Try
        STR = STR & CStr(UBA) & vbCrLf
        If UBA >= 0 Then
            For I = 0 To UBA
                STR = STR & S.IsActive(I) & vbCrLf
            Next I
        End If
        D3_Slab3DToString = STR
    End Function
#End Region
End Module
