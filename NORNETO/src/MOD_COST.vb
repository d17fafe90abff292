Option Strict Off
Option Explicit On
Imports System.Math
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.FileIO

Partial Module MOD_COST

    ''' <summary>
    ''' Copies fixed-position fields of a "~"-separated text into C, tempCUR and MyI. The text is
    ''' parsed as 37 rows of at least six fields; rows past the 37th are read but never parsed. A
    ''' field's meaning comes only from how many fields precede it. Adding, dropping or reordering a
    ''' read below, or a field in the file, shifts every later value. If the file cannot be opened
    ''' or read, a message is shown and C, tempCUR and MyI are left as passed in.
    ''' </summary>
    Public Sub Open_Default_GeneralCost(ByRef C As COST,
                                        ByVal FileLocation2 As String,
                                        ByRef tempCUR As Currency,
                                        ByRef MyI As Integer)

        ' The delimiter is one character long, and every advance below adds exactly 1 after a
        ' field for that reason. A longer delimiter would leave its tail at the start of every
        ' following field.
        Dim ws As String = "~"
        Dim FileLocation As String
        ' FileNum is declared outside the Try, so the close at AFTER_Input names the same channel
        ' on both the normal path and the error path.
        Dim FileNum As Integer
        Dim TextLine As String
        ' Buff collects the whole file as one string. Every index held in NextStart and NextEnd
        ' points into it, so once the first field has been cut, Buff may only change in ways that
        ' keep its length.
        Dim Buff As String
        ' NUMLines receives the character count of Buff, not a number of rows.
        Dim NUMLines As Integer
        ' NextStart is the index of the first character of the field being cut. After each field
        ' it is moved past that field and one delimiter character.
        Dim NextStart As Integer
        ' NextEnd is the index of the delimiter that closes the current field, found by searching
        ' forward from NextStart, so NextEnd minus NextStart is the field's length.
        Dim NextEnd As Integer
        ' A_string holds the field just cut, and its length is what moves NextStart on. Anything
        ' that changed its length before the next advance would shift every later field.
        Dim A_string As String

        ' The same path is used to open the file and in the error message.
        FileLocation = FileLocation2
        '' open file
        Try
            ' Open file.
            FileNum = 1
            Try
                ' File number 1 is fixed. If that number is already open the call fails, so it is
                ' closed and the open is tried once more. A second failure goes to the outer
                ' handler.
                FileOpen(FileNum, FileLocation, OpenMode.Input)
            Catch ex As Exception
                ' Closing number 1 releases whatever channel holds it, so the second FileOpen can
                ' take that number.
                FileClose(FileNum)
                ' If this retry also fails, the exception leaves the inner Try and reaches the
                ' outer handler, which shows the not-found message whatever the cause was.
                FileOpen(FileNum, FileLocation, OpenMode.Input)
            End Try

            ' EOF is tested before each read, so an empty file performs no LineInput and Buff
            ' stays Nothing.
            Do While Not EOF(FileNum) ' Loop until end of file.
                TextLine = LineInput(FileNum) ' Read line into variable.
                ' LineInput strips the file's own line terminators, so every row is rejoined with
                ' vbCrLf here whatever the file used. The vbCrLf searches below rely on this. Buff
                ' starts as Nothing, which & treats as an empty string.
                Buff = Buff & TextLine & vbCrLf
            Loop
            ' The file is closed as soon as it has been read, and all parsing below works only on
            ' the in-memory Buff.
            FileClose(FileNum)

            ' For an empty file Buff is still Nothing, so reading Length throws inside this Try.
            ' The handler then shows the not-found message and skips all parsing, leaving C,
            ' tempCUR and MyI unchanged.
            NUMLines = Buff.Length
        Catch ex As Exception
            ' ERROR
            MsgBox("FILE NOT FOUND:" & FileLocation)
            ' The jump passes over every assignment below, which is why a failed open or read
            ' leaves all three ByRef arguments as the caller passed them.
            GoTo AFTER_Input
        End Try

        ' Parsing starts at index 0, the first character of row 1. Row 1 is the only row whose
        ' first field does not begin with a leftover line feed.
        NextStart = 0
        ' When no "~" remains, IndexOf returns -1 and the Substring length goes negative. A
        ' truncated file therefore throws ArgumentOutOfRangeException at the first missing field;
        ' this is outside the Try blocks and reaches the caller. An empty file leaves Buff as
        ' Nothing and fails here with NullReferenceException.
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' The length NextEnd minus NextStart stops just before the delimiter, so a cut field never
        ' contains the "~" that closes it.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' DES is stored before the separator rewrite below, so it keeps its original "." and ","
        ' characters.
        tempCUR.DES = A_string

        ' The +1 steps over the single "~" delimiter. For Buff "ABC~1.5~..." the first field is
        ' "ABC" with NextEnd 3, and NextStart becomes 0 + 3 + 1 = 4, the index of "1".
        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        '...depending on local, change "." for "," or vice versa
        Try

            ' FirstD starts at -1 and then takes IndexOf's result, so any value of 0 or above
            ' means the mark occurs somewhere in Buff.
            Dim FirstD As Integer = -1
            Dim Sep As String
            '...first look for "."
            FirstD = Buff.IndexOf(".")

            ' Which mark to rewrite is decided by presence alone. If a "." appears anywhere in the
            ' text, including labels and DES, only "." is rewritten and any "," are left
            ' unchanged. "," is considered only when no "." exists. The swap is one character for
            ' one, so Buff keeps its length and NextStart stays valid.
            If FirstD >= 0 Then
                ' Formatting 0.1 with the current culture gives "0.1" or "0,1", and the character
                ' at index 1 is the decimal separator. Under a culture that writes "0,1", a file
                ' value "1.25" becomes "1,25" here.
                Sep = (0.1).ToString      ' find the separator currently in use
                Sep = Sep.Substring(1, 1)
                ' No rewrite happens when the text already uses the culture's separator. A file
                ' holding "1.25" read under a culture that writes "0.1" passes through unchanged.
                If Sep <> "." Then
                    ' Replace works on the whole text without regard to field boundaries. A "."
                    ' inside a label, or inside any text field stored later, becomes "," as well.
                    Buff = Buff.Replace(".", ",")             ' If is not set, then change it (on all strings)
                    ' A_string already holds the CONV field cut from the unconverted Buff, so it
                    ' is rewritten separately to match.
                    A_string = A_string.Replace(".", ",")
                End If
            Else
                '...if "." not found, then look for ","
                FirstD = -1
                ' This search runs only when the text contains no "." at all.
                FirstD = Buff.IndexOf(",")
                If FirstD >= 0 Then
                    ' As in the "." branch, the separator comes from how the current culture
                    ' formats 0.1.
                    Sep = (0.1).ToString      ' find the separator currently in use
                    Sep = Sep.Substring(1, 1)
                    ' Under a culture that writes "0.1", a file value "1,25" becomes "1.25". Under
                    ' a culture that writes "0,1", nothing changes.
                    If Sep <> "," Then
                        ' Every "," is swapped, including any inside labels, so the text keeps its
                        ' length and every field boundary stays where it was.
                        Buff = Buff.Replace(",", ".")         ' If is not set, then change it (on all strings)
                        ' This keeps CONV in step with the rewritten Buff, as in the "." branch.
                        A_string = A_string.Replace(",", ".")
                    End If
                Else
                    '...if both "," or "." not found, then keep it as it is...do nothing
                End If
            End If
            ' Assigning NextStart to itself leaves it unchanged.
            NextStart = NextStart
        Catch ex As Exception
            ' ERROR
        End Try


        ' CONV receives the field after the separator rewrite, unlike DES.
        tempCUR.CONV = A_string

        ' Fields 3 and 5 of row 1 are read only to advance; field 4 goes to MyI.
        NextStart = NextStart + A_string.Length + 1
        ' Field 3 of row 1 is cut from the rewritten Buff, as is every later field, so all values
        ' from here on carry the rewritten separator.
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' MyI is an Integer, so under Option Strict Off this converts the text at run time with
        ' the current culture, rounding a fraction as CInt does. Text that is not a number throws
        ' InvalidCastException to the caller.
        MyI = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        ' The last field of each row is cut at the line break, not at "~". A row with more than
        ' six fields folds the extras into this field, and the next row still starts in step. A
        ' row with fewer than six fields lets the "~" search run into the following row and
        ' misaligns everything after it.
        NextEnd = Buff.IndexOf(vbCrLf, NextStart)
        ' For a row "a~b~c~d~e~f" followed by vbCrLf, this cuts "f". The carriage return is at
        ' NextEnd and the line feed directly after it.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' Only one character of the two-character vbCrLf is skipped here, so the next row's first
        ' field starts with the line feed. That field is always read and dropped, and its length,
        ' line feed included, is what moves NextStart on, so later positions stay aligned.
        NextStart = NextStart + A_string.Length + 1
        ' Worked example: for Buff "a~b~c~d~e~f" & vbCrLf & "x~...", field 6 "f" starts at 10 and
        ' the CR is at 11. NextStart becomes 10 + 1 + 1 = 12, the LF, so row 2's first field is LF
        ' plus "x", and the next start is 12 + 2 + 1 = 15.
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        '' active walls
        NextStart = NextStart + A_string.Length + 1
        ' ReDim without Preserve replaces SP_INST with two new elements, 0 and 1, filled from rows
        ' 2 and 3. Whatever C held there before is lost.
        ReDim C.C_WALL.SP_INST(1)
        ' The ReDim does not touch Buff, so this search still finds the end of field 2 of row 2.
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' Under Option Strict Off the text is converted at run time to the element type, using the
        ' current culture, which the separator rewrite above was matched to. If a conversion
        ' throws, the exception reaches the caller, and every value already stored in C stays
        ' changed, because C is ByRef.
        C.C_WALL.SP_INST(0) = A_string

        ' INSTISTU
        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' SP_ST_D is set from row 2 alone. The matching field of row 3 is read and dropped.
        C.C_WALL.SP_ST_D = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Fields 5 and 6 of row 2 are cut only to move the position; their text is discarded.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(vbCrLf, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Row 3 starts here, beginning with the line feed left over from row 2.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' Row 3's third field fills index 1, completing the two-element array created before row 2
        ' was stored.
        C.C_WALL.SP_INST(1) = A_string

        ' INSTISTU
        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Field 4 of row 3 is read only to move past it.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(vbCrLf, NextStart)
        ' Field 6 of row 3 is cut at its carriage return, leaving NextStart to land on the line
        ' feed.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Row 4 starts here. Its first field is dropped, like the first field of every row after
        ' row 1.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' The ReDim lines below do not touch Buff, so this position still points at field 2 of row
        ' 4.
        NextStart = NextStart + A_string.Length + 1
        ' SHP_MAT and SHP_INST each get elements 0 and 1, filled from rows 4 and 5.
        ReDim C.C_WALL.SHP_MAT(1)
        ' Both arrays are replaced with fresh two-element arrays before row 4 stores into index 0.
        ReDim C.C_WALL.SHP_INST(1)
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' Within a row, the second field feeds the _MAT values, the third the _INST values and the
        ' fourth the ST_D values. Rows 2 and 3 read their second field without storing it.
        C.C_WALL.SHP_MAT(0) = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' SHP_INST(0) comes from field 3 of row 4.
        C.C_WALL.SHP_INST(0) = A_string

        ' INSTISTU
        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' SHP_ST_D comes from row 4 alone. Row 5's field 4 is read and dropped.
        C.C_WALL.SHP_ST_D = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(vbCrLf, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Row 5 starts here.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' Row 5's field 2 fills the second element of SHP_MAT.
        C.C_WALL.SHP_MAT(1) = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' Row 5's field 3 fills the second element of SHP_INST.
        C.C_WALL.SHP_INST(1) = A_string

        ' INSTISTU
        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(vbCrLf, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Row 6 starts here. Its first two fields are dropped.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' SCP_INST elements 0 and 1 come from rows 6 and 7; row 6 also supplies SCP_ST_D.
        ReDim C.C_WALL.SCP_INST(1)
        ' The array is created after field 3 of row 6 has been cut. That order is harmless,
        ' because ReDim changes neither A_string nor the read position.
        C.C_WALL.SCP_INST(0) = A_string

        ' INSTISTU
        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' SCP_ST_D comes from row 6 alone. Row 7's field 4 is dropped.
        C.C_WALL.SCP_ST_D = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(vbCrLf, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Row 7 starts here.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' Field 3 of row 7 fills the second SCP_INST element.
        C.C_WALL.SCP_INST(1) = A_string

        ' INSTISTU
        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(vbCrLf, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Row 8 starts here.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' SW_Trench_SOIL takes field 3 of row 8. Field 2 of this row is read and dropped.
        C.C_WALL.SW_Trench_SOIL = A_string

        ' INSTISTU
        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' SW_ST_D comes from field 4 of row 8. Row 9's field 4 is not stored.
        C.C_WALL.SW_ST_D = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(vbCrLf, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Row 9 starts here.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' SW_Trench_ROCK takes field 3 of row 9.
        C.C_WALL.SW_Trench_ROCK = A_string

        ' INSTISTU
        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(vbCrLf, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Row 10 starts here.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' Unlike rows 6 to 9, row 10 stores its second field. grout_MAT comes from field 2 and
        ' grout_INST from field 3.
        C.C_TB.grout_MAT = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        C.C_TB.grout_INST = A_string

        ' INSTISTU
        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Row 10's field 4 is read and dropped.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(vbCrLf, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Row 11 starts here.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' RC gets three elements, 0 to 2, filled out of index order. This row, row 11, supplies
        ' RC(1), row 12 supplies RC(0) and row 13 supplies RC(2).
        ReDim C.C_TB.RC(2)
        ' Row order and index order differ here. Reordering the RC elements means changing these
        ' indices, not moving the reads, which must stay in file order.
        C.C_TB.RC(1) = A_string

        ' INSTISTU
        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' Row 14 assigns C.C_TB.ST_D again further down, and that later value is the one left in
        ' C.
        C.C_TB.ST_D = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(vbCrLf, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Row 12 starts here.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' Row 12 fills RC(0), the element passed over when row 11 was stored.
        C.C_TB.RC(0) = A_string

        ' INSTISTU
        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(vbCrLf, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Row 13 starts here.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' Row 13 fills RC(2), the last of the three elements.
        C.C_TB.RC(2) = A_string

        ' INSTISTU
        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Row 13's field 4 is read and dropped, so only rows 11 and 14 write C.C_TB.ST_D.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(vbCrLf, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Row 14 starts here.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' SC elements 0 to 2 come from rows 14, 15 and 16.
        ReDim C.C_TB.SC(2)
        ' SC is replaced with three new elements just before this store, so any SC contents the
        ' caller passed in are lost.
        C.C_TB.SC(0) = A_string

        ' INSTISTU
        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' Replaces the C.C_TB.ST_D value read from row 11.
        C.C_TB.ST_D = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(vbCrLf, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Row 15 starts here.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' SC(1) comes from field 3 of row 15.
        C.C_TB.SC(1) = A_string

        ' INSTISTU
        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(vbCrLf, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Row 16 starts here.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' SC(2) comes from field 3 of row 16, completing the array.
        C.C_TB.SC(2) = A_string

        ' INSTISTU
        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Fields 4 to 6 of row 16 are cut only to move the position.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(vbCrLf, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Row 17 starts here.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' Strand_MAT elements 0 to 3 come from the second field of rows 17 to 20, whereas RC and
        ' SC take the third field.
        ReDim C.C_TB.Strand_MAT(3)
        ' Strand_MAT(0) comes from field 2 of row 17. Fields 3 to 6 of rows 17 to 20 are all read
        ' and dropped.
        C.C_TB.Strand_MAT(0) = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(vbCrLf, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Row 18 starts here.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' Strand_MAT(1) comes from field 2 of row 18.
        C.C_TB.Strand_MAT(1) = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(vbCrLf, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Row 19 starts here.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' Strand_MAT(2) comes from field 2 of row 19.
        C.C_TB.Strand_MAT(2) = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(vbCrLf, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Row 20 starts here.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' Strand_MAT(3) comes from field 2 of row 20, filling the last of the four elements.
        C.C_TB.Strand_MAT(3) = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(vbCrLf, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Row 21 starts here.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' Steel_C_36 comes from field 2 of row 21.
        C.C_STR.Steel_C_36 = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' C.C_STR.INST is assigned again from row 22, and only that later value remains in C.
        C.C_STR.INST = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Fields 4 to 6 of row 21 are dropped.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(vbCrLf, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Row 22 starts here.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' Steel_C_50 comes from field 2 of row 22.
        C.C_STR.Steel_C_50 = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' Row 22's field 3 overwrites the INST value taken from row 21.
        C.C_STR.INST = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(vbCrLf, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Row 23 starts here.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' C_SLB.C_MAT comes from field 2 of row 23, and C_INST from field 3 just below.
        C.C_SLB.C_MAT = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        C.C_SLB.C_INST = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(vbCrLf, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Row 24 starts here.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' R_MAT and R_INST come from fields 2 and 3 of row 24, the same layout as row 23.
        C.C_SLB.R_MAT = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        C.C_SLB.R_INST = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(vbCrLf, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' Row 25 is read only to move past it; none of its six fields is stored.
        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(vbCrLf, NextStart)
        ' Row 25's last field is cut at its carriage return like any other row, which keeps row 26
        ' in step even though nothing from row 25 is stored.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Row 26 starts here.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' Cost_MAT_36 comes from field 2 of row 26.
        C.C_WALE.Cost_MAT_36 = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' C_WALE.INST is set from row 26 alone. Row 27's field 3 is read and dropped.
        C.C_WALE.INST = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(vbCrLf, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Row 27 starts here.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' Cost_MAT_50 comes from field 2 of row 27.
        C.C_WALE.Cost_MAT_50 = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(vbCrLf, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Row 28 starts here.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' B_M and B_L come from fields 2 and 3 of row 28.
        C.C_EXC.B_M = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        C.C_EXC.B_L = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(vbCrLf, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Row 29 starts here.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' C_M and C_L come from fields 2 and 3 of row 29, the same layout as row 28.
        C.C_EXC.C_M = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        C.C_EXC.C_L = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(vbCrLf, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Row 30 starts here.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' Row 30 is shifted one field right of rows 28 and 29. Its field 2 is dropped, S_L comes
        ' from field 3 and ST_D from field 4.
        C.C_EXC.S_L = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        C.C_EXC.ST_D = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(vbCrLf, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Row 31 starts here.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' R_L comes from field 3 of row 31. Its fields 2, 4, 5 and 6 are dropped.
        C.C_EXC.R_L = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(vbCrLf, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Row 32 starts here.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' H_E comes from field 3 of row 32.
        C.C_EXC.H_E = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(vbCrLf, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Row 33 starts here.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' Row 33 stores three fields in turn: Wells_MAT from field 2, Wells_INST from field 3 and
        ' Wells_ST_D from field 4.
        C.C_WTR.Wells_MAT = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        C.C_WTR.Wells_INST = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        C.C_WTR.Wells_ST_D = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(vbCrLf, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Row 34 starts here.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' Pumps_INST comes from field 3 of row 34. Field 2 is dropped.
        C.C_WTR.Pumps_INST = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(vbCrLf, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Row 35 starts here.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' SP_Lagging_M and SP_Lagging_I come from fields 2 and 3 of row 35 and are assigned
        ' directly, not by index.
        C.C_WALL.SP_Lagging_M = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        C.C_WALL.SP_Lagging_I = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(vbCrLf, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Row 36 starts here.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' SW_Tremie_MAT and SW_Tremie_INST come from fields 2 and 3 of row 36.
        C.C_WALL.SW_Tremie_MAT = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        C.C_WALL.SW_Tremie_INST = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(vbCrLf, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        ' Row 37, the last row parsed, starts here.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' C.C_TB.Header takes field 3 of row 37.
        C.C_TB.Header = A_string

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(ws, NextStart)
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        NextStart = NextStart + A_string.Length + 1
        NextEnd = Buff.IndexOf(vbCrLf, NextStart)
        ' The last parsed row needs a carriage return after field 6. One is present even when the
        ' file's final line has no terminator, because the read loop appended vbCrLf to every
        ' line.
        A_string = Buff.Substring(NextStart, NextEnd - NextStart)

        ' This last advance leaves NextStart on the line feed that ends row 37.
        NextStart = NextStart + A_string.Length + 1

' Both the normal path and the error jump arrive at this label, so the close below runs either
' way.
AFTER_Input:

        ' Close file.
        Try
            ' This close has its own Try because the error path can arrive here without the
            ' channel ever having been opened.
            FileClose(FileNum)
        Catch ex As Exception
        End Try

    End Sub


End Module
