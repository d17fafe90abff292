' Converts a COST record to and from a delimited text table of 37 rows. Each row has five fields,
' each ended by the separator DIVS, followed by a tail that ends at CrLf. The reader walks the
' text with a cursor n: it takes each field from n up to the next DIVS, moves n past it, and
' copies chosen fields into C, the currency record and the unit integer, dropping every other
' field. The writer emits the same rows in the same order, filling the kept positions from C and
' the dropped ones from a default table file. The two must change together, because adding,
' removing or moving one field shifts every later value the reader takes.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Array
Imports System.Math
Imports ZedGraph
Partial Module MOD_COST

    ''' <summary>
    ''' Parses the table starting at index n of e. On return, n points just past the CrLf of the
    ''' last row, so the caller can keep reading whatever follows. Each step adds field.Length + 1
    ''' to n, which works only if DIVS is one character long. A missing DIVS or CrLf makes IndexOf
    ''' return -1, so pos - n is negative and Substring throws ArgumentOutOfRangeException. An empty
    ''' or non-numeric kept field makes CType throw InvalidCastException. Neither is caught here, so
    ''' C may be left half filled.
    ''' </summary>
    Public Sub GeneneralCost_From_String(ByRef C As COST, ByRef e As String, ByRef n As Integer, ByRef tempCUR As Currency, ByRef MyI As Integer, ByRef DIVS As String)
        '--------------------------------------
        '1. READ COMMON DATA
        '--------------------------------------

        Dim field As String
        ' pos is the index of the next separator and the field length is pos - n. For e beginning
        ' "AB;1.5;" with n = 0 and DIVS ";", pos is 2, the field is "AB" and n becomes 3; the next
        ' search finds pos = 6, the field "1.5", and n becomes 7.
        Dim pos As Integer
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        ' The currency name is kept as text, with no conversion.
        tempCUR.DES = field
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        ' CType on a String parses by the current culture, so the number must have been written
        ' with the same decimal separator. That separator must also differ from DIVS, or the value
        ' would split into two fields.
        tempCUR.CONV = CType(field, Double)
        n = n + field.Length + 1
        ' Field 2 of row 0 is passed over; the writer fills it from the default table.
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        ' Field 3 holds the integer the writer takes from its UnitSystem argument, and it reaches
        ' the caller through MyI.
        MyI = CType(field, Integer)
        n = n + field.Length + 1
        ' Field 4 of row 0 is read only to move n past it.
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1

        'NEWLINE
        pos = e.IndexOf(vbCrLf, n)
        ' The tail runs to the next CrLf rather than DIVS, so it may itself contain DIVS. n then
        ' skips both line-break characters, so rows must end in CrLf, not a bare LF.
        field = e.Substring(n, pos - n)
        n = n + field.Length + 2

        'SP COSTS
        'SP INSTALL ACTIVITY
        pos = e.IndexOf(DIVS, n)
        ' Row 1 drops fields 0, 1 and 4 and keeps field 2 as the first SP_INST element and field 3
        ' as SP_ST_D.
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1

        ' ReDim without Preserve gives two elements, 0 and 1, and discards whatever C held there
        ' before. It must run before both rows that fill SP_INST, because index 1 is set in the
        ' next row.
        ReDim C.C_WALL.SP_INST(1)
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_WALL.SP_INST(0) = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_WALL.SP_ST_D = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(vbCrLf, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 2

        'SP TAKE OFF
        pos = e.IndexOf(DIVS, n)
        ' Row 2 keeps only field 2, the second SP_INST element; fields 0, 1, 3 and 4 are skipped.
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_WALL.SP_INST(1) = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(vbCrLf, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 2

        'SHOT CRETE COST
        'SHOT CRETE INSTALL OPERATION
        pos = e.IndexOf(DIVS, n)
        ' Row 3 keeps fields 1, 2 and 3: the first SHP_MAT and SHP_INST elements and SHP_ST_D.
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        ' Both arrays get two elements here, and the next row fills index 1 of each.
        ReDim C.C_WALL.SHP_MAT(1)
        ReDim C.C_WALL.SHP_INST(1)
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_WALL.SHP_MAT(0) = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_WALL.SHP_INST(0) = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_WALL.SHP_ST_D = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(vbCrLf, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 2

        'SHOT CRETE TAKE OFF
        pos = e.IndexOf(DIVS, n)
        ' Row 4 fills index 1 of SHP_MAT and SHP_INST from fields 1 and 2.
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_WALL.SHP_MAT(1) = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_WALL.SHP_INST(1) = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(vbCrLf, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 2

        'METALIC LAGGING
        pos = e.IndexOf(DIVS, n)
        ' Row 5 keeps field 2 for SCP_INST(0) and field 3 for SCP_ST_D.
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        ' The array is sized after its field is taken but before the store, which is all the order
        ' requires; index 1 comes from the next row.
        ReDim C.C_WALL.SCP_INST(1)
        C.C_WALL.SCP_INST(0) = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_WALL.SCP_ST_D = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(vbCrLf, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 2

        'NEW LINE
        pos = e.IndexOf(DIVS, n)
        ' Row 6 keeps only field 2, SCP_INST(1).
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_WALL.SCP_INST(1) = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(vbCrLf, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 2

        'SLURRY WALL COST
        'SLURRY WALL ACTIVITY
        pos = e.IndexOf(DIVS, n)
        ' Row 7 keeps field 2 as SW_Trench_SOIL and field 3 as SW_ST_D.
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_WALL.SW_Trench_SOIL = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_WALL.SW_ST_D = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(vbCrLf, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 2

        'slurry wall take off
        pos = e.IndexOf(DIVS, n)
        ' Row 8 keeps only field 2, SW_Trench_ROCK.
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_WALL.SW_Trench_ROCK = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(vbCrLf, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 2

        '-----------------
        'PINABLE BARS, VPILES, WRERS
        '-----------------
        'pinable bars subgrout MATERIA
        pos = e.IndexOf(DIVS, n)
        ' Row 9 takes the grout material and install values from fields 1 and 2.
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_TB.grout_MAT = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_TB.grout_INST = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(vbCrLf, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 2

        'NEW LINE
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        ' RC gets three elements, 0 to 2, filled across rows 10 to 12 in the order 1, 0, 2, the
        ' same order the writer uses.
        ReDim C.C_TB.RC(2)
        C.C_TB.RC(1) = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        ' C_TB.ST_D is read here and again from row 13, and the later read wins. The writer puts
        ' its single value into both rows, so a round trip keeps them equal.
        C.C_TB.ST_D = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(vbCrLf, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 2

        'NEW LINE
        pos = e.IndexOf(DIVS, n)
        ' Row 11 keeps field 2 as RC(0).
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_TB.RC(0) = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(vbCrLf, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 2

        'NEW LINE
        pos = e.IndexOf(DIVS, n)
        ' Row 12 keeps field 2 as RC(2).
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_TB.RC(2) = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(vbCrLf, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 2

        'NEW LINE
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        ' SC gets three elements, one from field 2 of each of rows 13 to 15.
        ReDim C.C_TB.SC(2)
        C.C_TB.SC(0) = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        ' This replaces the ST_D set in row 10.
        C.C_TB.ST_D = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(vbCrLf, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 2

        ' NEW LINE
        pos = e.IndexOf(DIVS, n)
        ' Row 14 keeps field 2 as SC(1).
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_TB.SC(1) = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(vbCrLf, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 2

        ' NEW LINE
        pos = e.IndexOf(DIVS, n)
        ' Row 15 keeps field 2 as SC(2).
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_TB.SC(2) = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(vbCrLf, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 2

        'NEW LINE
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        ' Strand_MAT gets four elements. Rows 16 to 19 each supply one from field 1, and every
        ' other field in those rows is skipped.
        ReDim C.C_TB.Strand_MAT(3)
        C.C_TB.Strand_MAT(0) = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(vbCrLf, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 2

        'NEW LINE
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_TB.Strand_MAT(1) = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(vbCrLf, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 2

        'NEW LINE
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_TB.Strand_MAT(2) = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(vbCrLf, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 2

        'NEW LINE
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_TB.Strand_MAT(3) = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(vbCrLf, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 2

        'NEW LINE
        pos = e.IndexOf(DIVS, n)
        ' Rows 20 and 21 both carry C_STR.INST in field 2, and the value from row 21 is the one
        ' kept.
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_STR.Steel_C_36 = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_STR.INST = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(vbCrLf, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 2

        'NEW LINE
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_STR.Steel_C_50 = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        ' This replaces the INST read from row 20.
        C.C_STR.INST = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(vbCrLf, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 2


        'NEW LINE
        pos = e.IndexOf(DIVS, n)
        ' Rows 22 and 23 each keep fields 1 and 2 for the slab values.
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_SLB.C_MAT = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_SLB.C_INST = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(vbCrLf, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 2


        'NEW LINE
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_SLB.R_MAT = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_SLB.R_INST = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(vbCrLf, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 2

        'NEW LINE
        pos = e.IndexOf(DIVS, n)
        ' Row 24 is read only to move n. None of its fields are kept, and the writer copies it
        ' whole from the default table.
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(vbCrLf, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 2


        'NEW LINE
        pos = e.IndexOf(DIVS, n)
        ' Row 25 keeps Cost_MAT_36 and C_WALE.INST. Row 26 keeps only Cost_MAT_50, so INST comes
        ' from this row alone.
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_WALE.Cost_MAT_36 = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_WALE.INST = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(vbCrLf, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 2

        'NEW LINE
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_WALE.Cost_MAT_50 = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(vbCrLf, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 2


        'NEW LINE
        pos = e.IndexOf(DIVS, n)
        ' Rows 27 and 28 each keep fields 1 and 2.
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_EXC.B_M = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_EXC.B_L = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(vbCrLf, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 2

        'NEW LINE
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_EXC.C_M = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_EXC.C_L = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(vbCrLf, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 2

        'NEW LINE
        pos = e.IndexOf(DIVS, n)
        ' Rows 29 to 31 each keep field 2 in its own member and field 3 in C_EXC.ST_D, so the ST_D
        ' from row 31 is the one left in C.
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_EXC.S_L = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_EXC.ST_D = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(vbCrLf, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 2

        'NEW LINE
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_EXC.R_L = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_EXC.ST_D = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(vbCrLf, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 2

        'NEW LINE
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_EXC.H_E = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_EXC.ST_D = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(vbCrLf, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 2


        'NEW LINE
        pos = e.IndexOf(DIVS, n)
        ' Row 32 keeps fields 1, 2 and 3 for the wells values.
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_WTR.Wells_MAT = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_WTR.Wells_INST = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_WTR.Wells_ST_D = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(vbCrLf, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 2


        'NEW LINE
        pos = e.IndexOf(DIVS, n)
        ' Row 33 keeps only field 2, Pumps_INST; field 1 is skipped.
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_WTR.Pumps_INST = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(vbCrLf, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 2

        'NEW LINE  PILAR EXCAVATION, COST OF LAGGING
        pos = e.IndexOf(DIVS, n)
        ' Row 34 keeps fields 1 and 2 for the two lagging values.
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_WALL.SP_Lagging_M = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_WALL.SP_Lagging_I = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(vbCrLf, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 2

        'NEWLINE
        pos = e.IndexOf(DIVS, n)
        ' Row 35 keeps fields 1 and 2 for the tremie values.
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_WALL.SW_Tremie_MAT = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_WALL.SW_Tremie_INST = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(vbCrLf, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 2

        'NEW LINE
        pos = e.IndexOf(DIVS, n)
        ' Row 36, the last, keeps field 2 as C_TB.Header. The CrLf skip below leaves n at the
        ' first character after the table.
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        C.C_TB.Header = CType(field, Double)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(DIVS, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 1
        pos = e.IndexOf(vbCrLf, n)
        field = e.Substring(n, pos - n)
        n = n + field.Length + 2

    End Sub

    ''' <summary>
    ''' Writes the cost table that GeneneralCost_From_String (above) and Open_Default_GeneralCost
    ''' read back by position: 37 lines of five DIVS-separated fields and a tail up to CrLf, the
    ''' values of C in the same fields the readers take them from. The first line holds the
    ''' currency (C.CUR) and UnitSystem. Fields the readers drop (the row names, the units, the
    ''' tail) are copied from the "~"-separated default table at FileLocation, line by line; when
    ''' it cannot be read they are left empty. The text is appended to Result.
    ''' </summary>
    Public Sub Default_GeneralCost_To_String(ByRef C As COST, ByVal FileLocation As String, ByRef Result As String, ByRef UnitSystem As Integer, ByRef DIVS As String)
        ' T holds the default table's text as 37 rows of six strings: fields 0 to 4 plus the tail.
        ' Entries never filled stay Nothing, which the & operator turns into empty text.
        Dim T(36, 5) As String
        Dim i As Integer, k As Integer
        Try
            ' Any failure, such as a missing or unreadable file, jumps to the empty Catch. Rows
            ' read before the failure keep their text, the rest stay empty, and the output is
            ' still written.
            Dim Lines() As String = System.IO.File.ReadAllLines(FileLocation)
            ' Math.Min keeps i inside T's 37 rows. A longer file has its extra lines ignored, and
            ' a shorter one leaves the rest of T empty.
            For i = 0 To Math.Min(36, Lines.GetUpperBound(0))
                ' For example, "a~b~c~d~e~f~g~h" splits into eight parts, upper bound 7. Fields 0
                ' to 4 go to T, and the Join below rebuilds "f~g~h" as the tail with count 7 - 4 =
                ' 3. ReadAllLines has already removed line breaks, so the tail holds no CrLf.
                Dim F() As String = Lines(i).Split("~"c)
                ' A line with fewer than five parts fills only the first entries; for example,
                ' "a~b" sets T(i, 0) and T(i, 1) and leaves the rest empty.
                For k = 0 To Math.Min(4, F.GetUpperBound(0))
                    ' A field must not hold DIVS, or every later field would shift when read back.
                    T(i, k) = F(k).Replace(DIVS, " ")
                Next
                ' The tail is the rest of the line, so extra fields stay together in it.
                If F.GetUpperBound(0) >= 5 Then T(i, 5) = String.Join("~", F, 5, F.GetUpperBound(0) - 4)
            Next
        Catch ex As Exception
        End Try

        ' The & operator turns the Doubles and the integer into text under the current culture,
        ' which matches the culture-based CType in the reader. A machine running under a different
        ' culture may not read the text back.
        Result = Result & C.CUR.DES & DIVS & C.CUR.CONV & DIVS & T(0, 2) & DIVS & UnitSystem & DIVS & T(0, 4) & DIVS & T(0, 5) & vbCrLf
        ' Every array indexed from here on (SP_INST, SHP_MAT, SHP_INST, SCP_INST, RC, SC,
        ' Strand_MAT) must already have the indices used, as the reader's ReDim leaves them. An
        ' unsized or shorter array throws here.
        Result = Result & T(1, 0) & DIVS & T(1, 1) & DIVS & C.C_WALL.SP_INST(0) & DIVS & C.C_WALL.SP_ST_D & DIVS & T(1, 4) & DIVS & T(1, 5) & vbCrLf
        Result = Result & T(2, 0) & DIVS & T(2, 1) & DIVS & C.C_WALL.SP_INST(1) & DIVS & T(2, 3) & DIVS & T(2, 4) & DIVS & T(2, 5) & vbCrLf
        ' Fields 1, 2 and 3 carry values here, matching the three the reader keeps from row 3.
        Result = Result & T(3, 0) & DIVS & C.C_WALL.SHP_MAT(0) & DIVS & C.C_WALL.SHP_INST(0) & DIVS & C.C_WALL.SHP_ST_D & DIVS & T(3, 4) & DIVS & T(3, 5) & vbCrLf
        Result = Result & T(4, 0) & DIVS & C.C_WALL.SHP_MAT(1) & DIVS & C.C_WALL.SHP_INST(1) & DIVS & T(4, 3) & DIVS & T(4, 4) & DIVS & T(4, 5) & vbCrLf
        Result = Result & T(5, 0) & DIVS & T(5, 1) & DIVS & C.C_WALL.SCP_INST(0) & DIVS & C.C_WALL.SCP_ST_D & DIVS & T(5, 4) & DIVS & T(5, 5) & vbCrLf
        Result = Result & T(6, 0) & DIVS & T(6, 1) & DIVS & C.C_WALL.SCP_INST(1) & DIVS & T(6, 3) & DIVS & T(6, 4) & DIVS & T(6, 5) & vbCrLf
        Result = Result & T(7, 0) & DIVS & T(7, 1) & DIVS & C.C_WALL.SW_Trench_SOIL & DIVS & C.C_WALL.SW_ST_D & DIVS & T(7, 4) & DIVS & T(7, 5) & vbCrLf
        Result = Result & T(8, 0) & DIVS & T(8, 1) & DIVS & C.C_WALL.SW_Trench_ROCK & DIVS & T(8, 3) & DIVS & T(8, 4) & DIVS & T(8, 5) & vbCrLf
        Result = Result & T(9, 0) & DIVS & C.C_TB.grout_MAT & DIVS & C.C_TB.grout_INST & DIVS & T(9, 3) & DIVS & T(9, 4) & DIVS & T(9, 5) & vbCrLf
        ' C_TB.ST_D is written into both row 10 and row 13, so whichever row the reader sees last,
        ' it gets the same number.
        Result = Result & T(10, 0) & DIVS & T(10, 1) & DIVS & C.C_TB.RC(1) & DIVS & C.C_TB.ST_D & DIVS & T(10, 4) & DIVS & T(10, 5) & vbCrLf
        ' RC is written as 1, 0, 2 across rows 10 to 12, matching the order the reader fills it.
        Result = Result & T(11, 0) & DIVS & T(11, 1) & DIVS & C.C_TB.RC(0) & DIVS & T(11, 3) & DIVS & T(11, 4) & DIVS & T(11, 5) & vbCrLf
        Result = Result & T(12, 0) & DIVS & T(12, 1) & DIVS & C.C_TB.RC(2) & DIVS & T(12, 3) & DIVS & T(12, 4) & DIVS & T(12, 5) & vbCrLf
        Result = Result & T(13, 0) & DIVS & T(13, 1) & DIVS & C.C_TB.SC(0) & DIVS & C.C_TB.ST_D & DIVS & T(13, 4) & DIVS & T(13, 5) & vbCrLf
        Result = Result & T(14, 0) & DIVS & T(14, 1) & DIVS & C.C_TB.SC(1) & DIVS & T(14, 3) & DIVS & T(14, 4) & DIVS & T(14, 5) & vbCrLf
        Result = Result & T(15, 0) & DIVS & T(15, 1) & DIVS & C.C_TB.SC(2) & DIVS & T(15, 3) & DIVS & T(15, 4) & DIVS & T(15, 5) & vbCrLf
        ' Strand rows put the value in field 1, and fields 2 to 4 come from the default table.
        Result = Result & T(16, 0) & DIVS & C.C_TB.Strand_MAT(0) & DIVS & T(16, 2) & DIVS & T(16, 3) & DIVS & T(16, 4) & DIVS & T(16, 5) & vbCrLf
        Result = Result & T(17, 0) & DIVS & C.C_TB.Strand_MAT(1) & DIVS & T(17, 2) & DIVS & T(17, 3) & DIVS & T(17, 4) & DIVS & T(17, 5) & vbCrLf
        Result = Result & T(18, 0) & DIVS & C.C_TB.Strand_MAT(2) & DIVS & T(18, 2) & DIVS & T(18, 3) & DIVS & T(18, 4) & DIVS & T(18, 5) & vbCrLf
        Result = Result & T(19, 0) & DIVS & C.C_TB.Strand_MAT(3) & DIVS & T(19, 2) & DIVS & T(19, 3) & DIVS & T(19, 4) & DIVS & T(19, 5) & vbCrLf
        ' The single C_STR.INST value goes into both rows 20 and 21, which the reader stores into
        ' the same member.
        Result = Result & T(20, 0) & DIVS & C.C_STR.Steel_C_36 & DIVS & C.C_STR.INST & DIVS & T(20, 3) & DIVS & T(20, 4) & DIVS & T(20, 5) & vbCrLf
        Result = Result & T(21, 0) & DIVS & C.C_STR.Steel_C_50 & DIVS & C.C_STR.INST & DIVS & T(21, 3) & DIVS & T(21, 4) & DIVS & T(21, 5) & vbCrLf
        Result = Result & T(22, 0) & DIVS & C.C_SLB.C_MAT & DIVS & C.C_SLB.C_INST & DIVS & T(22, 3) & DIVS & T(22, 4) & DIVS & T(22, 5) & vbCrLf
        Result = Result & T(23, 0) & DIVS & C.C_SLB.R_MAT & DIVS & C.C_SLB.R_INST & DIVS & T(23, 3) & DIVS & T(23, 4) & DIVS & T(23, 5) & vbCrLf
        ' Row 24 is copied entirely from the default table. Without it, every later row would be
        ' read one row early.
        Result = Result & T(24, 0) & DIVS & T(24, 1) & DIVS & T(24, 2) & DIVS & T(24, 3) & DIVS & T(24, 4) & DIVS & T(24, 5) & vbCrLf
        Result = Result & T(25, 0) & DIVS & C.C_WALE.Cost_MAT_36 & DIVS & C.C_WALE.INST & DIVS & T(25, 3) & DIVS & T(25, 4) & DIVS & T(25, 5) & vbCrLf
        ' Only Cost_MAT_50 is written from C. Field 2 of this row comes from the default table
        ' because the reader does not keep it.
        Result = Result & T(26, 0) & DIVS & C.C_WALE.Cost_MAT_50 & DIVS & T(26, 2) & DIVS & T(26, 3) & DIVS & T(26, 4) & DIVS & T(26, 5) & vbCrLf
        Result = Result & T(27, 0) & DIVS & C.C_EXC.B_M & DIVS & C.C_EXC.B_L & DIVS & T(27, 3) & DIVS & T(27, 4) & DIVS & T(27, 5) & vbCrLf
        Result = Result & T(28, 0) & DIVS & C.C_EXC.C_M & DIVS & C.C_EXC.C_L & DIVS & T(28, 3) & DIVS & T(28, 4) & DIVS & T(28, 5) & vbCrLf
        ' C_EXC.ST_D is repeated in rows 29 to 31, for the same reason as in rows 10 and 13.
        Result = Result & T(29, 0) & DIVS & T(29, 1) & DIVS & C.C_EXC.S_L & DIVS & C.C_EXC.ST_D & DIVS & T(29, 4) & DIVS & T(29, 5) & vbCrLf
        Result = Result & T(30, 0) & DIVS & T(30, 1) & DIVS & C.C_EXC.R_L & DIVS & C.C_EXC.ST_D & DIVS & T(30, 4) & DIVS & T(30, 5) & vbCrLf
        Result = Result & T(31, 0) & DIVS & T(31, 1) & DIVS & C.C_EXC.H_E & DIVS & C.C_EXC.ST_D & DIVS & T(31, 4) & DIVS & T(31, 5) & vbCrLf
        Result = Result & T(32, 0) & DIVS & C.C_WTR.Wells_MAT & DIVS & C.C_WTR.Wells_INST & DIVS & C.C_WTR.Wells_ST_D & DIVS & T(32, 4) & DIVS & T(32, 5) & vbCrLf
        ' Pumps_INST sits in field 2, with field 1 taken from the default text, as the reader
        ' expects.
        Result = Result & T(33, 0) & DIVS & T(33, 1) & DIVS & C.C_WTR.Pumps_INST & DIVS & T(33, 3) & DIVS & T(33, 4) & DIVS & T(33, 5) & vbCrLf
        Result = Result & T(34, 0) & DIVS & C.C_WALL.SP_Lagging_M & DIVS & C.C_WALL.SP_Lagging_I & DIVS & T(34, 3) & DIVS & T(34, 4) & DIVS & T(34, 5) & vbCrLf
        Result = Result & T(35, 0) & DIVS & C.C_WALL.SW_Tremie_MAT & DIVS & C.C_WALL.SW_Tremie_INST & DIVS & T(35, 3) & DIVS & T(35, 4) & DIVS & T(35, 5) & vbCrLf
        ' The last row ends with CrLf like the others; the reader needs it to find the end of the
        ' tail and to leave n past the table.
        Result = Result & T(36, 0) & DIVS & T(36, 1) & DIVS & C.C_TB.Header & DIVS & T(36, 3) & DIVS & T(36, 4) & DIVS & T(36, 5) & vbCrLf
    End Sub

End Module
