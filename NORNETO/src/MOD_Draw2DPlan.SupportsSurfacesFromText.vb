' Rebuilds plan objects (anchors, perimeters, slabs, surfaces and wale segments) from a saved text
' buffer. Each routine reads its fields in a fixed order from string e, starting at cursor n.
' Because n is passed ByRef, it is left just after the record, so the caller can chain calls over
' one buffer in exactly the order the records were written. Fields on the same line are split by
' DIVS, and n is moved one character past it, so DIVS must be a single character. Lines end with
' vbNewLine, and n is moved two characters past it (CR plus LF). MyVER switches newer optional
' fields on or off, and older files get defaults.
Option Strict Off
Option Explicit On
Imports DEEPEX
Imports CDmtr
Imports VB = Microsoft.VisualBasic
Imports DevExpress.XtraPrinting
Imports DevExpress
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Forms.AxHost
Imports Microsoft.Office.Interop
Imports MOD_Drawings

Partial Module MOD_Draw2DPlan


    '******************************************************************************************************
    '    MODULO   :   Modulo_Disegni 2D

    '******************************************************************************************************

    Sub D3_StringToAnchor3D(ByRef e As String, ByRef n As Integer, ByRef P As Anchor3D, ByRef DIVS As String)
        ' The anchor layout has no version switch. It is one line of seventeen DIVS-separated
        ' fields ending with Xoff2, then a UserActive line, a stage count line, and one line per
        ' stage flag.
        Dim b As Integer, s As String, n1 As Integer, i As Integer
        'NAME
        b = e.IndexOf(DIVS, n)
        ' b is the position of the next separator at or after n. The field is the text in between,
        ' and n then skips the field and the separator. Example: with e = "A1;3;..." and DIVS =
        ' ";" and n = 0, b = 2, s = "A1", and n becomes 3. If no separator is found, b is -1 and
        ' Substring throws.
        s = e.Substring(n, b - n)
        P.Name = s : n = n + s.Length + 1
        'INDEX TIE BAK
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.TB_Index = CInt(s) : n = n + s.Length + 1
        'ANGLE B
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.angleB = CDbl(s) : n = n + s.Length + 1
        'ANGLE Z
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.angleZ = CDbl(s) : n = n + s.Length + 1
        'AUTO ANGLE
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.AutoAngle = CBool(s) : n = n + s.Length + 1
        'AUTO GEN
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.AutoGEN = CBool(s) : n = n + s.Length + 1
        'NODO 1
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.N1 = CInt(s) : n = n + s.Length + 1
        'NODO 2
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.N2 = CInt(s) : n = n + s.Length + 1
        'l FIX
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.Lfix = CDbl(s) : n = n + s.Length + 1
        'l FREE
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.Lfree = CDbl(s) : n = n + s.Length + 1
        'USE NODE 2
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.UseNode2 = CBool(s) : n = n + s.Length + 1
        'USE WALE 1
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.UseWale1 = CBool(s) : n = n + s.Length + 1
        'USE WALE 2
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.UseWale2 = CBool(s) : n = n + s.Length + 1
        'WS_Index1
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.WS_Index1 = CInt(s) : n = n + s.Length + 1
        'WS_Index2
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.WS_Index2 = CInt(s) : n = n + s.Length + 1
        'Xoff1
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.Xoff1 = CDbl(s) : n = n + s.Length + 1
        'Xoff2
        b = e.IndexOf(vbNewLine, n)
        s = e.Substring(n, b - n)
        P.Xoff2 = CDbl(s) : n = n + s.Length + 2
        'USER ACTIVE
        b = e.IndexOf(vbNewLine, n)
        s = e.Substring(n, b - n)
        P.UserActive = CBool(s) : n = n + s.Length + 2

        'ACTIVE STAGES
        b = e.IndexOf(vbNewLine, n)
        s = e.Substring(n, b - n)
        ' The count line holds the highest index, not the number of items. A value of 2 reads
        ' three flag lines into IsActive(0) to IsActive(2).
        n1 = CInt(s) : n = n + s.Length + 2
        If n1 >= 0 Then
            'allocate array
            ReDim P.IsActive(n1)
            'GET ITEMS DATA
            For i = 0 To n1
                'ISACTIVE(i)
                b = e.IndexOf(vbNewLine, n)
                s = e.Substring(n, b - n)
                P.IsActive(i) = CBool(s) : n = n + s.Length + 2
            Next i
        Else
            ' A negative count still leaves a one-element array holding False, so code that reads
            ' IsActive(0) finds an array.
            ReDim P.IsActive(0)
        End If

    End Sub

    ''' <summary>
    ''' The perimeter record is line-based: a name line, an IsOpen line only when MyVER is at least
    ''' 8.066, a node count line, then one line per node of the form node DIVS offset DIVS flag. For
    ''' older versions P.IsOpen keeps whatever value P already held. For example, 8.07 reads the
    ''' IsOpen line and 8.065 skips it.
    ''' </summary>
    Sub D3_StringToPerimeter3D(ByRef e As String, ByRef n As Integer, ByRef P As Perimeter3D, ByRef DIVS As String, ByVal MyVER As Double)
        Dim b As Integer, s As String, n1 As Integer, i As Integer
        'NAME
        b = e.IndexOf(vbNewLine, n)
        s = e.Substring(n, b - n)
        P.Name = s : n = n + s.Length + 2
        'IS OPEN
        If MyVER >= 8.066 Then
            b = e.IndexOf(vbNewLine, n)
            s = e.Substring(n, b - n)
            P.IsOpen = CBool(s) : n = n + s.Length + 2
        End If
        'NODE NUMBER
        b = e.IndexOf(vbNewLine, n)
        s = e.Substring(n, b - n)
        n1 = CInt(s) : n = n + s.Length + 2
        ' As with the stage lists, n1 is the upper bound. The three arrays are sized together, so
        ' N1, OFF and IsVAR stay index-aligned per node.
        If n1 >= 0 Then
            'allocate array
            ReDim P.N1(n1)
            ReDim P.IsVAR(n1)
            ReDim P.OFF(n1)
            'GET ITEMS DATA
            For i = 0 To n1
                'N1(i)
                b = e.IndexOf(DIVS, n)
                s = e.Substring(n, b - n)
                P.N1(i) = CInt(s) : n = n + s.Length + 1
                'OFF(i)
                b = e.IndexOf(DIVS, n)
                s = e.Substring(n, b - n)
                P.OFF(i) = CDbl(s) : n = n + s.Length + 1
                'IsVar(i)
                b = e.IndexOf(vbNewLine, n)
                s = e.Substring(n, b - n)
                P.IsVAR(i) = CBool(s) : n = n + s.Length + 2
            Next i
        Else
            ' Unlike the IsActive lists, a negative node count leaves all three arrays as Nothing,
            ' so readers of a perimeter must allow for that.
            P.N1 = Nothing
            P.IsVAR = Nothing
            P.OFF = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The slab's first line carries thirteen DIVS-separated fields from Name to Zoff. From version
    ''' 8.067 a second line follows with SP_Index and UserActive. The stage list comes last.
    ''' </summary>
    Sub D3_StringToSlab3D(ByRef e As String, ByRef n As Integer, ByRef P As Slab3D, ByRef DIVS As String, ByRef MyVER As Double)
        Dim b As Integer, s As String, n1 As Integer, i As Integer
        'NAME
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.Name = s : n = n + s.Length + 1

        'INDEX DS
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.DS_Index = CInt(s) : n = n + s.Length + 1

        'INDEX StrucLine
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.SL_Index = CInt(s) : n = n + s.Length + 1

        'INDEX PER
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.PER_Index = CInt(s) : n = n + s.Length + 1

        'ACT SUR
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.ACT_SUR = CBool(s) : n = n + s.Length + 1

        'ALLIGN
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.Allign = CInt(s) : n = n + s.Length + 1

        'AUTO SUP Z
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.AutoSupZ = CBool(s) : n = n + s.Length + 1

        'USE SUPPORT ELEV
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.RelateToDS = CBool(s) : n = n + s.Length + 1

        'SUPPORT ITEMS Index
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.SUR_Index = CInt(s) : n = n + s.Length + 1

        'TYPE
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.Type = CInt(s) : n = n + s.Length + 1

        'USER Z ELEV
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.UserZ = CBool(s) : n = n + s.Length + 1

        'Z
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.Z = CDbl(s) : n = n + s.Length + 1

        'Zoff
        b = e.IndexOf(vbNewLine, n)
        s = e.Substring(n, b - n)
        ' Zoff closes the first line, so the terminator here is the line break rather than DIVS.
        P.Zoff = CDbl(s) : n = n + s.Length + 2

        'SP_INDEX
        If MyVER >= 8.067 Then
            ' This block reads only when the file version is 8.067 or newer. The order SP_Index
            ' then UserActive must match the writer.
            b = e.IndexOf(DIVS, n)
            s = e.Substring(n, b - n)
            P.SP_Index = CInt(s) : n = n + s.Length + 1

            'USER ACTIVE
            b = e.IndexOf(vbNewLine, n)
            s = e.Substring(n, b - n)
            P.UserActive = CBool(s) : n = n + s.Length + 2


        Else
            ' Older files lack this line, so both fields are set explicitly instead of keeping
            ' whatever a reused P held.
            P.SP_Index = 0
            P.UserActive = False
        End If

        'ACTIVE STAGES
        b = e.IndexOf(vbNewLine, n)
        s = e.Substring(n, b - n)
        n1 = CInt(s) : n = n + s.Length + 2
        If n1 >= 0 Then
            'allocate array
            ReDim P.IsActive(n1)
            'GET ITEMS DATA
            For i = 0 To n1
                'ISACTIVE(i)
                b = e.IndexOf(vbNewLine, n)
                s = e.Substring(n, b - n)
                P.IsActive(i) = CBool(s) : n = n + s.Length + 2
            Next i
        Else
            ReDim P.IsActive(0)
        End If

    End Sub

    ''' <summary>
    ''' The surface record is several lines. First come Name and four force flags. Next is a line
    ''' running from the perimeter index to Zvar, then a UserZ line, and from 8.071 a line with
    ''' UseWallOffset and WP_Index. After that come the stage list (each line Zuser DIVS IsActive),
    ''' then the fixed-node section and the variable-node section. Each of the last two has a header
    ''' line, a count line and one index per line.
    ''' </summary>
    Sub D3_StringToSurface3D(ByRef e As String, ByRef n As Integer, ByRef P As Surface3D, ByRef DIVS As String, ByRef MyVER As Double)

        Dim b As Integer, s As String, n1 As Integer, i As Integer, col As Integer

        'NAME
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.Name = s : n = n + s.Length + 1

        'FORZA Z
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.ForceZ = CBool(s) : n = n + s.Length + 1

        'FORZA Zfix
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.ForceZfix = CBool(s) : n = n + s.Length + 1

        'FORZA Zper
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.ForceZper = CBool(s) : n = n + s.Length + 1

        'FORZA Zvar
        b = e.IndexOf(vbNewLine, n)
        s = e.Substring(n, b - n)
        P.ForceZvar = CBool(s) : n = n + s.Length + 2

        'PERIMETER
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.iPER = CInt(s) : n = n + s.Length + 1

        'IS Excavation
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.IsExcavation = CBool(s) : n = n + s.Length + 1

        'IslNATURAL
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.IsNatural = CBool(s) : n = n + s.Length + 1

        'COLOR
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        n = n + s.Length + 1
        col = CInt(s)
        ' The colour is stored as one signed 32-bit ARGB integer, so FromArgb recovers alpha as
        ' well as red, green and blue. For example, -16777216 gives alpha 255 with zero colour
        ' channels, which is opaque black.
        P.MyColor = Color.FromArgb(col)

        'USE PER
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.UsePerimeter = CBool(s) : n = n + s.Length + 1

        'Z
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.Z = CDbl(s) : n = n + s.Length + 1
        'ZFIX
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.Zfix = CDbl(s) : n = n + s.Length + 1
        'ZPER
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.Zper = CDbl(s) : n = n + s.Length + 1
        'ZVAR
        b = e.IndexOf(vbNewLine, n)
        s = e.Substring(n, b - n)
        P.Zvar = CDbl(s) : n = n + s.Length + 2

        'USER Z
        b = e.IndexOf(vbNewLine, n)
        s = e.Substring(n, b - n)
        P.UserZ = CBool(s) : n = n + s.Length + 2

        'USE WALL OFFSET
        If MyVER >= 8.071 Then
            ' This line is read only for version 8.071 or newer. UseWallOffset comes before DIVS
            ' and WP_Index before the line break.
            b = e.IndexOf(DIVS, n)
            s = e.Substring(n, b - n)
            P.UseWallOffset = CBool(s) : n = n + s.Length + 1

            b = e.IndexOf(vbNewLine, n)
            s = e.Substring(n, b - n)
            P.WP_Index = CInt(s) : n = n + s.Length + 2
        Else
            ' Files older than 8.071 get UseWallOffset True and WP_Index 0.
            P.UseWallOffset = True
            P.WP_Index = 0
        End If
        'ACTIVE STAGES
        b = e.IndexOf(vbNewLine, n)
        s = e.Substring(n, b - n)
        n1 = CInt(s) : n = n + s.Length + 2
        ' Zuser and IsActive are sized from the same upper bound, so stage i has both a user
        ' elevation and an active flag.
        If n1 >= 0 Then
            'allocate array
            ReDim P.IsActive(n1) : ReDim P.Zuser(n1)
            'GET ITEMS DATA
            For i = 0 To n1
                'Zuser(i)
                b = e.IndexOf(DIVS, n)
                s = e.Substring(n, b - n)
                P.Zuser(i) = CDbl(s) : n = n + s.Length + 1
                'ISACTIVE(i)
                b = e.IndexOf(vbNewLine, n)
                s = e.Substring(n, b - n)
                P.IsActive(i) = CBool(s) : n = n + s.Length + 2
            Next i
        Else
            ' With a negative count only IsActive is reallocated, to one False element. Zuser
            ' keeps whatever array P already had.
            ReDim P.IsActive(0)
        End If

        'fix
        b = e.IndexOf(vbNewLine, n)
        s = e.Substring(n, b - n)
        n = n + s.Length + 2

        b = e.IndexOf(vbNewLine, n)
        s = e.Substring(n, b - n)
        ' This is the upper bound of the fixed-node list. A value of -1 means the section has no
        ' item lines.
        n1 = CInt(s) : n = n + s.Length + 2
        If n1 >= 0 Then
            'allocate array
            ReDim P.NFIX(n1)
            'GET ITEMS DATA
            For i = 0 To n1
                'NFIX(i)
                b = e.IndexOf(vbNewLine, n)
                s = e.Substring(n, b - n)
                P.NFIX(i) = CInt(s) : n = n + s.Length + 2
            Next i
        Else
            Try
                ' A negative count clears NFIX to Nothing rather than leaving an empty array.
                P.NFIX = Nothing
            Catch ex As Exception

            End Try
        End If

        'var
        b = e.IndexOf(vbNewLine, n)
        s = e.Substring(n, b - n)
        n = n + s.Length + 2

        b = e.IndexOf(vbNewLine, n)
        s = e.Substring(n, b - n)
        ' This is the upper bound of the variable-node list. It follows the same rules as the
        ' fixed-node count.
        n1 = CInt(s) : n = n + s.Length + 2
        If n1 >= 0 Then
            'allocate array
            ReDim P.NVAR(n1)
            'GET ITEMS DATA
            For i = 0 To n1
                'NVAR(i)
                b = e.IndexOf(vbNewLine, n)
                s = e.Substring(n, b - n)
                P.NVAR(i) = CInt(s) : n = n + s.Length + 2
            Next i
        Else
            Try
                ' A negative count leaves NVAR as Nothing.
                P.NVAR = Nothing
            Catch ex As Exception

            End Try
        End If

    End Sub

    Sub D3_StringToWaleSegment(ByRef e As String, ByRef n As Integer, ByRef P As WaleSegment, ByRef DIVS As String)

        ' The wale segment layout has no version switch. It is one line of fifteen DIVS-separated
        ' fields from Name to RV2, then a UserActive line and the stage list.
        Dim b As Integer, s As String, n1 As Integer, i As Integer

        'Name
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.Name = s : n = n + s.Length + 1

        'Z
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.Z = CDbl(s) : n = n + s.Length + 1

        'use wallsegment
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.UseWallSegment = CBool(s) : n = n + s.Length + 1

        'SP_INDEX
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.SP_Index = CInt(s) : n = n + s.Length + 1

        'WL_INDEX
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.WL_Index = CInt(s) : n = n + s.Length + 1

        'WP_INDEX
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.WP_Index = CInt(s) : n = n + s.Length + 1

        'WS_INDEX
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.WS_Index = CInt(s) : n = n + s.Length + 1


        'auto z
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.AutoZ = CBool(s) : n = n + s.Length + 1

        'NODE 1
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.N1 = CInt(s) : n = n + s.Length + 1

        'NODE 2
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.N2 = CInt(s) : n = n + s.Length + 1

        'RM1
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.RM1 = CInt(s) : n = n + s.Length + 1

        'RM2
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.RM2 = CInt(s) : n = n + s.Length + 1

        'RP1
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.RP1 = CInt(s) : n = n + s.Length + 1

        'RV1
        b = e.IndexOf(DIVS, n)
        s = e.Substring(n, b - n)
        P.RV1 = CInt(s) : n = n + s.Length + 1

        'RV2
        b = e.IndexOf(vbNewLine, n)
        s = e.Substring(n, b - n)
        ' RV2 ends the first line, so n skips the two-character line break instead of DIVS.
        P.RV2 = CInt(s) : n = n + s.Length + 2

        'USER ACTIVE
        b = e.IndexOf(vbNewLine, n)
        s = e.Substring(n, b - n)
        P.UserActive = CBool(s) : n = n + s.Length + 2

        'ACTIVE STAGES
        b = e.IndexOf(vbNewLine, n)
        s = e.Substring(n, b - n)
        ' This is the upper bound of the stage flags. The routine leaves n at the first character
        ' after the last flag line, ready for the next record.
        n1 = CInt(s) : n = n + s.Length + 2
        If n1 >= 0 Then
            'allocate array
            ReDim P.IsActive(n1)
            'GET ITEMS DATA
            For i = 0 To n1
                'ISACTIVE(i)
                b = e.IndexOf(vbNewLine, n)
                s = e.Substring(n, b - n)
                P.IsActive(i) = CBool(s) : n = n + s.Length + 2
            Next i
        Else
            ' A negative count gives a single False stage entry, as in the anchor and slab
            ' readers.
            ReDim P.IsActive(0)
        End If


    End Sub

End Module
