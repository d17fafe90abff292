' Loads and saves the settings of a COST record, resets one to fixed defaults, and builds a
' country, state and city multiplier tree from a tab-separated database file.
' Open_Default_GeneralOPTIONS reads the whole options file into one string and walks it with a
' position cursor, taking fields in a fixed order: separated by DIVS within a line, with the last
' field of each line ending at the line break. The save routines turn a COST into text through
' helper routines and overwrite the target file. COST_DEFAULT assigns a fixed subset of fields,
' and Define_Default_Cost applies it to DEEP_COST(0). UpdateCostListFromDB scans character by
' character, counts tab-separated columns per line, and grows the CR arrays as new country, state
' and city rows appear.
Imports NORNETO.ModMain

Partial Module MOD_COST

    ''' <summary>
    ''' Fills C in place from FileLocation2, which must hold twelve lines with, in order, 9, 3, 4,
    ''' 3, 7, 8, 10, 10, 3, 3, 10 and 9 fields; text after the final field is ignored. Parsing runs
    ''' outside the Try, so a missing separator (IndexOf returns -1, which gives Substring a
    ''' negative length) or a value that CDbl, CInt or CBool rejects throws out of this method,
    ''' after the earlier fields of C have already been overwritten.
    ''' </summary>
    Public Sub Open_Default_GeneralOPTIONS(ByRef C As COST, ByVal FileLocation2 As String, ByRef DIVS As String)
        '
        '??Version 2.05
        '
        Dim pos As Integer
        Dim MyF As Integer
        Dim MyLine As String
        Dim t As String
        Dim a As String = FileLocation2
        '
        Dim pos3 As Integer
        Dim pos4 As Integer
        Dim Tmax As Integer
        Dim k As Integer
        Dim t2 As String
        Dim stto As Integer
        Dim str As String
        Dim ctS2 As Integer
        '
        Dim posi As Integer
        '
        Try
            ' File number 1 is fixed. If the first open fails, that number is closed and the open
            ' is retried once; if the retry also fails, the outer Catch reports the path and jumps
            ' to Err.
            MyF = 1
            '
            Try
                FileOpen(MyF, a, OpenMode.Input)
            Catch ex As Exception
                FileClose(MyF)
                FileOpen(MyF, a, OpenMode.Input)
            End Try
            '
            Do While Not EOF(MyF)
                '
                MyLine = LineInput(MyF)
                '
                t = t & MyLine & vbNewLine
            Loop
            ' Each line is stored with CR LF appended, which is why the last field of every line
            ' is found with IndexOf(vbNewLine) and the cursor then skips two characters. An empty
            ' file leaves t as Nothing, so t.Length throws and the outer Catch reports it as not
            ' found.
            FileClose(MyF)
            '
            Tmax = t.Length
        Catch ex As Exception
            MsgBox("FILE NOT FOUND:" + a)
            GoTo Err
        End Try

        ' posi marks the start of the next field. Each step finds the next DIVS from posi, takes
        ' the text in between, and moves posi past that text plus one character, so DIVS must be
        ' exactly one character long. Example with DIVS ";" and t starting "AA;B;": IndexOf finds
        ' 2, t2 = "AA", posi = 3; then IndexOf finds 4, t2 = "B", posi = 5.
        posi = 0
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.CountryDes = t2
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.StateDes = t2
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.CityCST.City = t2
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        ' CDbl and CBool parse by the current culture, so decimal separators and boolean words in
        ' the file must match the culture in effect when reading.
        C.CityCST.M_mat = CDbl(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.CityCST.M_Inst = CDbl(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.CityCST.M_Tot = CDbl(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.CityCST.ZIP1 = t2
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.CityCST.ZIP2 = t2
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(vbNewLine, posi)
        t2 = t.Substring(posi, pos - posi)
        C.CityCST.Use_Mtot = CBool(t2)
        ' This is the last field of the first line: the cursor steps past the two-character line
        ' break instead of a single DIVS.
        posi = posi + t2.Length + 2
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.CUR.DES = t2
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.CUR.CONV = CDbl(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(vbNewLine, posi)
        t2 = t.Substring(posi, pos - posi)
        C.Currency_AutoConvert = CBool(t2)
        posi = posi + t2.Length + 2
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.Use_Length = CBool(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.Exc_L = CDbl(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.Exc_PER = CDbl(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(vbNewLine, posi)
        t2 = t.Substring(posi, pos - posi)
        C.Exc_Lsup = CDbl(t2)
        posi = posi + t2.Length + 2
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        ' CInt rounds fractional text to the nearest integer, with halves going to the even value,
        ' rather than rejecting it.
        C.TimeType = CInt(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.TimePerStage = CDbl(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(vbNewLine, posi)
        t2 = t.Substring(posi, pos - posi)
        C.TimeTotal = CDbl(t2)
        posi = posi + t2.Length + 2
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_EXC.Use_Exc_Mult = CBool(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_EXC.Exc_Mult = CDbl(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_EXC.VOL_EXP = CDbl(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_EXC.Use_Mcompact = CBool(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_EXC.Use_Sizefactors = t2
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_EXC.f = CDbl(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(vbNewLine, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_EXC.m = CDbl(t2)
        posi = posi + t2.Length + 2
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_EXC.ContaminationType = CInt(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_EXC.D1 = CDbl(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_EXC.D2 = CDbl(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_EXC.CP = CDbl(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_EXC.ContaminationM = CInt(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        ' ReDim creates a fresh three-element MC array (indexes 0 to 2), replacing any earlier
        ' one, before the three values that close this line are stored.
        ReDim C.C_EXC.MC(2)
        C.C_EXC.MC(0) = CDbl(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_EXC.MC(1) = CDbl(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(vbNewLine, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_EXC.MC(2) = CDbl(t2)
        posi = posi + t2.Length + 2
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_WTR.Include = CBool(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_WTR.Include_Pumps = CBool(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_WTR.Include_wells = CBool(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_WTR.Wells_Nuser = CInt(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_WTR.Wells_ST_D = CDbl(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_WTR.Pumps_Nwell = CInt(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_WTR.Pumps_Nuser = CInt(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_WTR.Pumps_User = CBool(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_WTR.Wells_SP = CDbl(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(vbNewLine, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_WTR.Wells_User = CBool(t2)
        posi = posi + t2.Length + 2
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_TB.S_Type = CInt(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_TB.Use_M_Obstruct = CBool(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_TB.M_Obstruct = CDbl(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_TB.R_Type = CInt(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_TB.Use_Header = CBool(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_TB.Header = CDbl(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_TB.UseSizeFactors = CBool(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_TB.f = CDbl(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_TB.m = CDbl(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(vbNewLine, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_TB.grout_Over = CDbl(t2)
        posi = posi + t2.Length + 2
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_SLB.Mties = CDbl(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_SLB.Mtop = CDbl(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(vbNewLine, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_SLB.Conventional = CBool(t2)
        posi = posi + t2.Length + 2
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_WALE.Include = CBool(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_WALE.Use_Assume_Weight = CBool(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(vbNewLine, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_WALE.W_User = CDbl(t2)
        posi = posi + t2.Length + 2
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_WALL.SP_Type = CInt(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_WALL.SHP_Type = CInt(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_WALL.SW_Over = CDbl(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_WALL.SW_M_R = CDbl(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_WALL.M_Obstruct = CDbl(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_WALL.Use_M_Obstruct = CBool(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_WALL.f = CDbl(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_WALL.m = CDbl(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_WALL.Use_SizeFactors = CBool(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(vbNewLine, posi)
        t2 = t.Substring(posi, pos - posi)
        C.C_WALL.DoNotAllowLessThan1 = CBool(t2)
        posi = posi + t2.Length + 2
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.Include_MOB = CBool(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.Include_Over = CBool(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.Include_Cont = CBool(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.Include_MGlobal = CBool(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.P_MOB = CDbl(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.P_Over = CDbl(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.P_Cont = CDbl(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(DIVS, posi)
        t2 = t.Substring(posi, pos - posi)
        C.M_Global = CDbl(t2)
        posi = posi + t2.Length + 1
        '
        pos = t.IndexOf(vbNewLine, posi)
        t2 = t.Substring(posi, pos - posi)
        ' Use_total_M closes the twelfth line; nothing after its line break is read.
        C.Use_total_M = CBool(t2)
        posi = posi + t2.Length + 2

' Reached both after normal parsing and by GoTo from a read failure. After a successful read the
' file is already closed, and the extra close is wrapped so that any error from it is discarded.
Err:
        Try
            FileClose(MyF)
        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Builds the text first, then overwrites the file in a single write. Open or write errors
    ''' close the file and are reported with a message.
    ''' </summary>
    Public Sub Save_Default_GeneralCost(ByRef C As COST, ByVal FileLocation2 As String, ByRef tempCUR As Currency, ByRef MyI As Integer, ByRef DIVS As String)
        '??Version 2.05
        Dim MyF As Integer = 249
        Dim MyLine As String
        ' The text is built outside the Try and before the file is opened, so an error while
        ' building it propagates and leaves the existing file untouched. Opening with Output
        ' empties the file before PrintLine writes.
        Default_GeneralCost_To_String(C, FileLocation2, MyLine, MyI, DIVS)
        Try
            FileOpen(MyF, FileLocation2, OpenMode.Output)
            ' PrintLine writes MyLine followed by a line terminator.
            PrintLine(MyF, MyLine)
            FileClose(MyF)
        Catch ex As Exception
            FileClose(MyF)
            MsgBox("FILE NOT SAVED:" + FileLocation2)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the options text of C to FileLocation2, replacing any existing content.
    ''' </summary>
    Public Sub Save_Default_GeneralOptions(ByRef C As COST, ByVal FileLocation2 As String, ByRef DIVS As String)
        '
        '??Version 2.05
        '
        Dim MyF As Integer = 249
        Dim MyLine As String
        '
        Deep_Cost_Options_To_String(MyLine, C, DIVS)
        Try
            ' File number 249 is fixed. Any failure is reported with a message and the old file
            ' may already have been truncated.
            FileOpen(MyF, FileLocation2, OpenMode.Output)
            PrintLine(MyF, MyLine)
            FileClose(MyF)
        Catch ex As Exception
            FileClose(MyF)
            MsgBox("FILE NOT SAVED:" + FileLocation2)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the first entry of DEEP_COST to the values set in COST_DEFAULT.
    ''' </summary>
    Public Sub Define_Default_Cost()

        COST_DEFAULT(DEEP_COST(0))

    End Sub
    ''' <summary>
    ''' Assigns only the listed top-level, currency and city fields. Every other member of CT,
    ''' including the C_EXC, C_WTR, C_TB, C_SLB, C_WALE and C_WALL groups, TimePerStage, Exc_Lsup
    ''' and Currency_AutoConvert, keeps whatever value it had.
    ''' </summary>
    Public Sub COST_DEFAULT(ByRef CT As COST)
        With CT
            .Include_MOB = True
            .Include_Over = True
            .Include_Cont = True
            .Include_MGlobal = False
            .P_MOB = 5
            .P_Over = 15
            .P_Cont = 20
            .Use_Length = False
            .Exc_L = 1000
            .Exc_PER = 250
            .TimeType = 0
            .TimeTotal = 300
            .CUR.DES = "$"
            .CUR.CONV = 1
            .CityCST.City = "Default"
            .CityCST.M_Inst = 100
            .CityCST.M_mat = 100
            .CityCST.M_Tot = 100
            .M_Global = 1
            .CityCST.ZIP1 = 0
            .CityCST.ZIP2 = 0
        End With
    End Sub
    ''' <summary>
    ''' Fills CR from a tab-separated file with one city per line. The columns are country index,
    ''' country name, state index, state name, ZIP1, ZIP2, city name, M_mat and M_Inst, with M_Tot
    ''' last before the line break.
    ''' </summary>
    Public Sub UpdateCostListFromDB(ByRef CR() As CountryCost, ByVal FileLocation2 As String)

        Dim aa As String = FileLocation2
        Dim MyF As Integer
        Dim t As String
        Dim str As String
        Dim length As Integer
        Dim c2 As String
        '
        Dim c As String
        '
        Dim j As Integer
        Dim code As Integer
        Dim ck As Long
        Dim MyLine As String
        '
        Dim ciu As Integer
        Dim srvs As Integer
        Dim srvs2 As Integer
        Dim i As Integer
        Dim ini As Integer
        Dim nLine As Integer
        Dim sm As Integer
        '
        Dim aux1 As Integer
        '
        Try
            ' Uses the same fixed file number 1 and single retry as the options reader. Each line
            ' gets CR LF appended, so every row, including the last, ends with a CR that the scan
            ' below can detect.
            MyF = 1
            '
            Try
                FileOpen(MyF, aa, OpenMode.Input)
            Catch ex As Exception
                FileClose(MyF)
                FileOpen(MyF, aa, OpenMode.Input)
            End Try
            '
            Do While Not EOF(MyF)
                '
                MyLine = LineInput(MyF)
                '
                ck += 1
                t = t & MyLine & vbNewLine
            Loop
            '

            length = t.Length
            ' aux1 holds the current country index, srvs the current state index and srvs2 the
            ' current city index, with -1 meaning none yet. sm counts the tabs seen on the current
            ' line and selects which column a finished field belongs to.
            aux1 = -1
            srvs = -1
            srvs2 = -1
            c2 = ""
            c = ""
            nLine = 0
            For i = ini To length - 1
                ' c2 collects the characters before the current one, because the previous
                ' character is appended at the start of each pass; when a tab arrives, c2 holds
                ' the field text up to it. c is not cleared after a tab, so the next field's c2
                ' begins with that tab, which the Replace below removes.
                c2 = c2 & c
                c = t.Substring(i, 1)
                code = Asc(c)
                If code = 9 Then
                    If aux1 < 10 Then
                        If c2.Length > 1 Then
                        End If
                    Else
                        If c2.Length > 1 Then
                        End If
                    End If
                    Try
                        str = c2.Replace(vbTab, "")
                    Catch ex As Exception
                    End Try
                    Select Case sm

                        Case 0
                            ' Example: a row starting with 3 while aux1 is -1 resizes CR to
                            ' indexes 0 to 3 with Preserve, makes 3 current, and sets srvs to
                            ' 100000 so that the following state index cannot equal it and always
                            ' starts a fresh state. A row whose country index is not above aux1
                            ' changes nothing here, so its data lands under the current country;
                            ' rows must therefore be grouped by ascending country index.
                            ciu = CInt(str)
                            If ciu > 8 Then
                                ciu = ciu
                            End If
                            If ciu > aux1 Then
                                aux1 = ciu
                                ReDim Preserve CR(ciu)
                                srvs = 100000
                            End If
                        Case 1
                            CR(aux1).Name = str
                        Case 2
                            ciu = CInt(str)
                            ' A new state index resets the city counter and resizes States to
                            ' exactly that bound. States of one country must therefore come in
                            ' ascending, contiguous runs: a smaller index later would shrink
                            ' States, and returning to an earlier state restarts its cities at
                            ' index 0.
                            If ciu <> srvs Then
                                srvs2 = -1
                                srvs = ciu
                                ReDim Preserve CR(aux1).States(ciu)
                            End If
                        Case 3
                            CR(aux1).States(srvs).Name = str
                        Case 4
                            ' Every row adds one city at the next index of the current state. ZIP1
                            ' and ZIP2 are kept as text.
                            srvs2 = srvs2 + 1
                            ReDim Preserve CR(aux1).States(srvs).Cities(srvs2)
                            CR(aux1).States(srvs).Cities(srvs2).ZIP1 = str
                        Case 5
                            CR(aux1).States(srvs).Cities(srvs2).ZIP2 = str
                        Case 6
                            CR(aux1).States(srvs).Cities(srvs2).City = str
                        Case 7
                            CR(aux1).States(srvs).Cities(srvs2).M_mat = CDbl(str)
                        Case 8
                            CR(aux1).States(srvs).Cities(srvs2).M_Inst = CDbl(str)
                    End Select
                    sm += 1
                    c2 = ""
                End If
                ' At the CR the tenth column has no trailing tab, so M_Tot is taken from c2, and
                ' only when exactly nine tabs were seen; rows with other column counts leave M_Tot
                ' unset. i is then advanced once more to skip the LF, and c is cleared so that no
                ' line-break character enters the next field.
                If c = vbCr Then
                    If sm = 9 Then
                        str = c2
                        CR(aux1).States(srvs).Cities(srvs2).M_Tot = CDbl(str)
                    End If
                    j = j + 1
                    i += 1
                    sm = 0
                    nLine += 1
                    c2 = ""
                    c = ""
                End If

            Next

        Catch ex As Exception
            ' j counts completed lines, so this message appears only when the failure came before
            ' the first CR: a file that could not be opened, an empty file (t stays Nothing) or a
            ' bad first row. Later failures are swallowed, and CR keeps what was parsed up to that
            ' point.
            If j = 0 Then MsgBox("Cost Database not Found." + aa)
        Finally
            ' Closes file number 1 in every case, including after a failed open.
            FileClose(MyF)
        End Try


    End Sub

End Module
