' Loads a tab-separated currency table into an array of Currency records, and appends the settings
' of a COST record to a text string. The loader reads the whole file into one string, then walks
' it one character at a time. A tab ends a cell and a carriage return ends a row. The first cell
' of each row becomes DES and the second becomes CONV. The writer emits twelve lines of fields,
' each line a group joined by a divider the caller supplies.
Imports DeepExCloud.CommonCode
Imports System.Windows.Forms
Imports System.Math
Imports NORNETO.MOD_COST

Partial Module MOD_COST

    ''' <summary>
    ''' CR is grown with ReDim Preserve as rows are found, so entries already in the array are kept
    ''' and overwritten by position.
    ''' </summary>
    Public Sub UpdateCurrencyListFromDB(ByRef CR() As Currency, ByVal FileLocation2 As String)
        Dim FLS As String = FileLocation2
        Dim AA As String
        Dim BB As String
        Dim CC As String
        Dim Fnum As Integer
        Dim TT As Integer
        Dim n As Integer
        Dim TTi As Integer
        Dim i As Integer
        Dim K As Integer
        Dim ColUmns As Integer
        Dim LineText As String
        Try
            Fnum = 1
            Try
                ' If the open fails, file number 1 is closed and the open is tried again; a second
                ' failure goes to the outer handler.
                FileOpen(Fnum, FLS, OpenMode.Input)
            Catch ex As Exception
                FileClose(Fnum)
                FileOpen(Fnum, FLS, OpenMode.Input)
            End Try
            Do Until EOF(Fnum)
                LineText = LineInput(Fnum)
                ' Every line, including the last, gets a vbCrLf appended, so each row ends with a
                ' carriage return and is completed by the loop below.
                CC = CC + LineText + vbCrLf
            Loop
            TT = CC.Length

            Dim IndexNum As Integer = 0
            AA = "" : BB = ""
            IndexNum = 0

            ' n is never assigned and so starts at 0, which makes the scan begin at the first
            ' character.
            For i = n To TT - 1
                ' AA holds the characters before the current one, because BB is added only on the
                ' next pass. For the row "USD<tab>1.5", AA is "USD" at the tab.
                AA = AA + BB : BB = CC.Substring(i, 1)
                K = Asc(BB)
                If K = 9 Then
                    ' We get Here, its a Tab, which separates the cells.
                    If ColUmns = 0 Then
                        ' Only the first cell of a row creates an entry. A row with no tab creates
                        ' none, but IndexNum still advances, so the next row leaves a default
                        ' entry in the gap.
                        ReDim Preserve CR(IndexNum)
                        CR(IndexNum).DES = AA
                    End If
                    ColUmns = ColUmns + 1
                    AA = ""
                End If

                ' CONV is set only when the row had exactly one tab. With two or more tabs,
                ' ColUmns is at least 2 at the row end and CONV keeps its old value.
                If BB = vbCr Then
                    ' We get here its an Enter, which separates the rows.
                    If ColUmns = 1 Then
                        ' THis one has the currency conversion
                        CR(IndexNum).CONV = CDbl(AA)
                    End If

                    ' Advancing i here skips the vbLf after the vbCr. TTi counts the finished
                    ' rows, and the error message reports the next row after them.
                    TTi = TTi + 1 : i = i + 1
                    ColUmns = 0
                    IndexNum = IndexNum + 1
                    ' Clearing both AA and BB means nothing from the line break reaches the next
                    ' row's first cell.
                    AA = ""
                    BB = ""
                End If
            Next

        Catch ex As Exception
            ' The not-found message appears only if nothing was read. A failure on a later row
            ' leaves the rows already loaded and reports the row where reading stopped.
            If TTi = 0 Then
                MsgBox("Cost Database not Found." & FLS)
            Else
                MsgBox("Cost Database could not be read at row " & (TTi + 1) & ". " & FLS)
            End If
        Finally
            ' This runs whether or not the read succeeded, so file number 1 is released on every
            ' path.
            FileClose(Fnum)
        End Try
    End Sub

    ''' <summary>
    ''' e is appended to, not replaced, so any text already in it stays at the front. Changing the
    ''' order of the fields below changes the layout of the produced text.
    ''' </summary>
    Public Sub Deep_Cost_Options_To_String(ByRef e As String, ByRef C As COST, ByRef DIVS As String)
        Dim i As Integer = 0
        e = e & C.CountryDes & DIVS
        e = e & C.StateDes & DIVS
        e = e & C.CityCST.City & DIVS
        e = e & C.CityCST.M_mat & DIVS
        e = e & C.CityCST.M_Inst & DIVS
        e = e & C.CityCST.M_Tot & DIVS
        e = e & C.CityCST.ZIP1 & DIVS
        e = e & C.CityCST.ZIP2 & DIVS
        ' Each group ends with vbCrLf instead of DIVS, so every group of settings is one line.
        e = e & C.CityCST.Use_Mtot & vbCrLf

        e = e & C.CUR.DES & DIVS
        e = e & C.CUR.CONV & DIVS
        e = e & C.Currency_AutoConvert & vbCrLf

        e = e & C.Use_Length & DIVS
        e = e & C.Exc_L & DIVS
        e = e & C.Exc_PER & DIVS
        e = e & C.Exc_Lsup & vbCrLf

        e = e & C.TimeType & DIVS
        e = e & C.TimePerStage & DIVS
        e = e & C.TimeTotal & vbCrLf

        e = e & C.C_EXC.Use_Exc_Mult & DIVS
        e = e & C.C_EXC.Exc_Mult & DIVS
        e = e & C.C_EXC.VOL_EXP & DIVS
        e = e & C.C_EXC.Use_Mcompact & DIVS
        e = e & C.C_EXC.Use_Sizefactors & DIVS
        e = e & C.C_EXC.f & DIVS
        e = e & C.C_EXC.m & vbCrLf

        e = e & C.C_EXC.ContaminationType & DIVS
        e = e & C.C_EXC.D1 & DIVS
        e = e & C.C_EXC.D2 & DIVS
        e = e & C.C_EXC.CP & DIVS
        e = e & C.C_EXC.ContaminationM & DIVS
        ' MC is read at indexes 0 to 2, so it must have at least three elements.
        e = e & C.C_EXC.MC(0) & DIVS
        e = e & C.C_EXC.MC(1) & DIVS
        e = e & C.C_EXC.MC(2) & vbCrLf

        e = e & C.C_WTR.Include & DIVS
        e = e & C.C_WTR.Include_Pumps & DIVS
        e = e & C.C_WTR.Include_wells & DIVS
        e = e & C.C_WTR.Wells_Nuser & DIVS
        e = e & C.C_WTR.Wells_ST_D & DIVS
        e = e & C.C_WTR.Pumps_Nwell & DIVS
        e = e & C.C_WTR.Pumps_Nuser & DIVS
        e = e & C.C_WTR.Pumps_User & DIVS
        e = e & C.C_WTR.Wells_SP & DIVS
        e = e & C.C_WTR.Wells_User & vbCrLf

        e = e & C.C_TB.S_Type & DIVS
        e = e & C.C_TB.Use_M_Obstruct & DIVS
        e = e & C.C_TB.M_Obstruct & DIVS
        e = e & C.C_TB.R_Type & DIVS
        e = e & C.C_TB.Use_Header & DIVS
        e = e & C.C_TB.Header & DIVS
        e = e & C.C_TB.UseSizeFactors & DIVS
        e = e & C.C_TB.f & DIVS
        e = e & C.C_TB.m & DIVS
        e = e & C.C_TB.grout_Over & vbCrLf


        e = e & C.C_SLB.Mties & DIVS
        e = e & C.C_SLB.Mtop & DIVS
        e = e & C.C_SLB.Conventional & vbCrLf

        e = e & C.C_WALE.Include & DIVS
        e = e & C.C_WALE.Use_Assume_Weight & DIVS
        e = e & C.C_WALE.W_User & vbCrLf

        e = e & C.C_WALL.SP_Type & DIVS
        e = e & C.C_WALL.SHP_Type & DIVS
        e = e & C.C_WALL.SW_Over & DIVS
        e = e & C.C_WALL.SW_M_R & DIVS
        e = e & C.C_WALL.M_Obstruct & DIVS
        e = e & C.C_WALL.Use_M_Obstruct & DIVS
        e = e & C.C_WALL.f & DIVS
        e = e & C.C_WALL.m & DIVS
        e = e & C.C_WALL.Use_SizeFactors & DIVS
        e = e & C.C_WALL.DoNotAllowLessThan1 & vbCrLf

        e = e & C.Include_MOB & DIVS
        e = e & C.Include_Over & DIVS
        e = e & C.Include_Cont & DIVS
        e = e & C.Include_MGlobal & DIVS
        e = e & C.P_MOB & DIVS
        e = e & C.P_Over & DIVS
        e = e & C.P_Cont & DIVS
        e = e & C.M_Global & DIVS
        ' This closes the twelfth and last line; the output ends with a line break.
        e = e & C.Use_total_M & vbCrLf

    End Sub

End Module
