' Rebuilds a COST structure from a text record by reading its fields one at a time from a shared
' cursor. String_To_Deep_Cost_Options starts at index n in e. It finds the end of each field with
' IndexOf, on the divider DIVS or on vbNewLine, and converts the slice with CDbl, CInt or CBool.
' It then moves n past the field and its terminator. The field order, and which fields end a line,
' must match the text being read exactly, and MyVER decides how many excess-length fields one line
' holds.
Partial Module MOD_COST

    ''' <summary>
    ''' Only C and n are changed here. On entry n is where parsing starts, and on exit it is the
    ''' first unread character, so a caller can go on reading the same string.
    ''' </summary>
    Public Sub String_To_Deep_Cost_Options(ByRef MyVER As Double, ByRef e As String, ByRef C As COST, ByRef n As Integer, ByRef DIVS As String)
        Dim p As Integer
        Dim temp As String
        Dim ua As Double, ub As Double

        ' Every field uses the same steps: find the next DIVS at or after n, take the text between
        ' n and it, then advance n. For example, with e = "USA;TX;..." and DIVS = ";" and n = 0, p
        ' is 3, temp is "USA" and n becomes 4. Adding 1 assumes DIVS is one character long.
        p = e.IndexOf(DIVS, n)
        ' If no divider follows, IndexOf returns -1, p - n is negative and Substring throws
        ' ArgumentOutOfRangeException. A text that CDbl, CInt or CBool cannot convert throws
        ' InvalidCastException, and C is left partly filled.
        temp = e.Substring(n, p - n)
        C.CountryDes = temp
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.StateDes = temp
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.CityCST.City = temp
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        ' CDbl reads numbers using the current culture's decimal separator, so the text must have
        ' been written the same way.
        C.CityCST.M_mat = CDbl(temp)
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.CityCST.M_Inst = CDbl(temp)
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.CityCST.M_Tot = CDbl(temp)
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        ' ZIP codes stay as text with no numeric conversion, so leading zeros are kept.
        C.CityCST.ZIP1 = CStr(temp)
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.CityCST.ZIP2 = CStr(temp)
        n = n + temp.Length + 1
        ' The last field of each line ends at vbNewLine instead of DIVS. n then advances by 2
        ' because vbNewLine is the two characters CR and LF.
        p = e.IndexOf(vbNewLine, n)
        temp = e.Substring(n, p - n)
        ' CBool accepts "True"/"False" text or a number, and any non-zero number gives True.
        C.CityCST.Use_Mtot = CBool(temp)
        n = n + temp.Length + 2
        ' Second line: currency description, conversion factor and the auto-convert flag.
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.CUR.DES = temp
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.CUR.CONV = CDbl(temp)
        n = n + temp.Length + 1
        p = e.IndexOf(vbNewLine, n)
        temp = e.Substring(n, p - n)
        C.Currency_AutoConvert = CBool(temp)
        n = n + temp.Length + 2
        ' Third line starts with the length and excess-length settings. How it ends depends on
        ' MyVER below.
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.Use_Length = CBool(temp)
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.Exc_L = CDbl(temp)
        n = n + temp.Length + 1
        ' At exactly 4.3 the line ends after Exc_PER, and at 4.4 or above Exc_Lsup follows before
        ' the line break. For any other version, below 4.3 or strictly between 4.3 and 4.4,
        ' neither field is read. Those fields of C keep their old values and TimeType is read
        ' straight after Exc_L's divider on the same line.
        If MyVER = 4.3 Then
            p = e.IndexOf(vbNewLine, n)
            temp = e.Substring(n, p - n)
            C.Exc_PER = CDbl(temp)
            n = n + temp.Length + 2
        ElseIf MyVER >= 4.4 Then
            p = e.IndexOf(DIVS, n)
            temp = e.Substring(n, p - n)
            C.Exc_PER = CDbl(temp)
            n = n + temp.Length + 1
            p = e.IndexOf(vbNewLine, n)
            temp = e.Substring(n, p - n)
            C.Exc_Lsup = CDbl(temp)
            n = n + temp.Length + 2
        End If
        ' Time line: type, time per stage and total time.
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        ' CInt rounds a fractional text to the nearest integer, with halves going to the even
        ' value, so "2.5" gives 2.
        C.TimeType = CInt(temp)
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.TimePerStage = CDbl(temp)
        n = n + temp.Length + 1
        p = e.IndexOf(vbNewLine, n)
        temp = e.Substring(n, p - n)
        C.TimeTotal = CDbl(temp)
        n = n + temp.Length + 2
        ' Excavation line: multiplier settings, volume value, compaction flag, size factors and
        ' the f and m values.
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_EXC.Use_Exc_Mult = CBool(temp)
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_EXC.Exc_Mult = CDbl(temp)
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_EXC.VOL_EXP = CDbl(temp)        '!DEEP07        '!DEEP07
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_EXC.Use_Mcompact = CBool(temp)        '!DEEP08
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_EXC.Use_Sizefactors = temp        '!DEEP07        '!DEEP07
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_EXC.f = CDbl(temp)        '!DEEP07
        n = n + temp.Length + 1
        p = e.IndexOf(vbNewLine, n)
        temp = e.Substring(n, p - n)
        C.C_EXC.m = CDbl(temp)
        n = n + temp.Length + 2
        ' Contamination line: type, two D values, CP, the ContaminationM selector and three MC
        ' values.
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_EXC.ContaminationType = CInt(temp)        '!DEEP07
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_EXC.D1 = CDbl(temp)        '!DEEP07
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_EXC.D2 = CDbl(temp)        '!DEEP07
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_EXC.CP = CDbl(temp)        '!DEEP07
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_EXC.ContaminationM = CInt(temp)        '!DEEP07
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        ' ReDim gives MC a new array with indexes 0 through 2 before the three stores. This drops
        ' whatever MC held before, so only the values read here remain.
        ReDim C.C_EXC.MC(2)
        C.C_EXC.MC(0) = CDbl(temp)        '!DEEP07
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_EXC.MC(1) = CDbl(temp)        '!DEEP07
        n = n + temp.Length + 1
        p = e.IndexOf(vbNewLine, n)
        temp = e.Substring(n, p - n)
        C.C_EXC.MC(2) = CDbl(temp)
        n = n + temp.Length + 2
        ' Water line: include flags for pumps and wells, counts and the well values, ending with
        ' Wells_User.
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_WTR.Include = CBool(temp)
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_WTR.Include_Pumps = CBool(temp)
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_WTR.Include_wells = CBool(temp)
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_WTR.Wells_Nuser = CInt(temp)
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_WTR.Wells_ST_D = CDbl(temp)
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_WTR.Pumps_Nwell = CInt(temp)
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_WTR.Pumps_Nuser = CInt(temp)
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_WTR.Pumps_User = CBool(temp)
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_WTR.Wells_SP = CDbl(temp)
        n = n + temp.Length + 1
        p = e.IndexOf(vbNewLine, n)
        temp = e.Substring(n, p - n)
        C.C_WTR.Wells_User = CBool(temp)
        n = n + temp.Length + 2
        ' C_TB line: types, obstruction and header settings, size factors, f, m and grout
        ' over-value.
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_TB.S_Type = CInt(temp)
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_TB.Use_M_Obstruct = CBool(temp)
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_TB.M_Obstruct = CDbl(temp)
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_TB.R_Type = CInt(temp)
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_TB.Use_Header = CBool(temp)
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_TB.Header = CDbl(temp)
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_TB.UseSizeFactors = CBool(temp)        '!DEEP07
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_TB.f = CDbl(temp)
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_TB.m = CDbl(temp)
        n = n + temp.Length + 1
        p = e.IndexOf(vbNewLine, n)
        temp = e.Substring(n, p - n)
        C.C_TB.grout_Over = CDbl(temp)
        n = n + temp.Length + 2
        ' C_SLB line holds just three fields, ending with the Conventional flag.
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_SLB.Mties = CDbl(temp)
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_SLB.Mtop = CDbl(temp)
        n = n + temp.Length + 1
        p = e.IndexOf(vbNewLine, n)
        temp = e.Substring(n, p - n)
        C.C_SLB.Conventional = CBool(temp)
        n = n + temp.Length + 2
        ' C_WALE line: include flag, assumed-weight flag and user weight.
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_WALE.Include = CBool(temp)
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_WALE.Use_Assume_Weight = CBool(temp)        '!DEEP07
        n = n + temp.Length + 1
        p = e.IndexOf(vbNewLine, n)
        temp = e.Substring(n, p - n)
        C.C_WALE.W_User = CDbl(temp)
        n = n + temp.Length + 2
        ' C_WALL line: types, over and ratio values, obstruction pair, f, m and two flags.
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_WALL.SP_Type = CInt(temp)        '!DEEP07
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_WALL.SHP_Type = CInt(temp)        '!DEEP07
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_WALL.SW_Over = CDbl(temp)
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_WALL.SW_M_R = CDbl(temp)
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        ' Here M_Obstruct comes before Use_M_Obstruct, the reverse of the C_TB line. Swapping
        ' these reads would make the CBool conversion fail on a number or misassign values.
        C.C_WALL.M_Obstruct = CDbl(temp)        '!DEEP07        !!!!!!
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_WALL.Use_M_Obstruct = CBool(temp)        '!DEEP07
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_WALL.f = CDbl(temp)        '!DEEP07
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_WALL.m = CDbl(temp)        '!DEEP07
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.C_WALL.Use_SizeFactors = CBool(temp)
        n = n + temp.Length + 1
        p = e.IndexOf(vbNewLine, n)
        temp = e.Substring(n, p - n)
        C.C_WALL.DoNotAllowLessThan1 = CBool(temp)
        n = n + temp.Length + 2
        ' Last line: four include flags, then the matching percentages in the same order, the
        ' global value and Use_total_M.
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.Include_MOB = CBool(temp)        '!DEEP07
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.Include_Over = CBool(temp)        '!DEEP07
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.Include_Cont = CBool(temp)        '!DEEP07
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.Include_MGlobal = CBool(temp)        '!DEEP07
        n = n + temp.Length + 1
        ' P_MOB, P_Over, P_Cont and M_Global line up with the four Include_ flags read just before
        ' them.
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.P_MOB = CDbl(temp)
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.P_Over = CDbl(temp)
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.P_Cont = CDbl(temp)
        n = n + temp.Length + 1
        p = e.IndexOf(DIVS, n)
        temp = e.Substring(n, p - n)
        C.M_Global = CDbl(temp)
        n = n + temp.Length + 1
        ' Use_total_M ends the record, so a line break must follow it even at the end of e.
        ' Otherwise IndexOf returns -1 and Substring throws.
        p = e.IndexOf(vbNewLine, n)
        temp = e.Substring(n, p - n)
        C.Use_total_M = CBool(temp)
        ' After this step n points at the start of the next line, or equals e.Length if the record
        ' ended the string.
        n = n + temp.Length + 2
    End Sub

End Module
