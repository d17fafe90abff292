' Loads steel section and pipe tables from delimited text files under ParentDirectory's TXTdata
' folder into list controls, into parallel arrays or into one SteelBeam. It also computes how much
' major-axis moment a beam can still carry alongside a given axial load and minor-axis moment.
' Every steel reader opens its file with the legacy FileOpen/LineInput functions under file number
' 1 and closes number 1 in Finally, so one reader must finish before another starts. Steel rows
' are read by column position: designation, W, standard number, shape letter, then section
' properties in a fixed order. Mall_SteelBeam can convert inputs to the base unit system, run the
' code-specific check with Mx removed, ask MxALL_ASD, MxULT_LRFD_2 or the other code functions for
' the moment that fits in the unused stress ratio, recheck with the full moments and convert the
' results back.
Imports System.IO
Imports System.Math
Imports VB = Microsoft.VisualBasic

Partial Module MOD_SteelBeams

    ''' <summary>
    ''' Fills target.Items with designations from the imperial or metric steel file. Standard 0
    ''' accepts every standard; otherwise a row is kept only when its third field equals Standard.
    ''' With both flags False, Standard 2 keeps a W row of standard 2 and drops a C row of standard
    ''' 2.
    ''' </summary>
    Public Sub UpdateBeamListFromDataBase(ByRef target As Object, ByVal Standard As Integer, ByVal ReadMetricDB As Boolean, ByVal IncludeOnlyChannelsB As Boolean, ByVal IncludeAllB As Boolean)

        ' This initial path is replaced below by one chosen from ReadMetricDB before the file is
        ' opened.
        Dim ParDIR As String = ParentDirectory & "TXTdata\DATABASE_v3MOD.txt"
        Dim DataS As String
        Dim W_S, D_S As String
        Dim FileNo As Integer
        Dim FileCheck As Integer

        Dim START_I As Integer
        Dim STD As Integer
        Dim NewLine As String
        Dim CharS, CharS_Temp As String
        Dim MyNewChar As Integer
        Dim Data() As String
        Dim JJ As Integer
        Dim CAI As Integer
        Dim AddIndex As Integer
        Dim LENGTHOFDATASTRING As Integer
        Dim TempString As String

        Dim I As Integer
        Dim J, K, M As Integer
        Dim DES As String

        Dim AddThisOne As Boolean
        Dim TempStandard As Integer

        ' target is late bound, so if clearing fails the error is ignored and loading still runs.
        Try
            target.Items.Clear()
        Catch ex As Exception

        End Try

        Try


            ' FileNo is fixed at 1 to match the FileClose(1) in Finally.
            FileNo = 1
            ' --------------------------------------------------------
            ParDIR = ParentDirectory
            If ReadMetricDB = False Then
                ParDIR = ParDIR & "TXTdata\Database_v3MOD.txt"
            Else
                ParDIR = ParDIR & "TXTdata\Database_v3MODmetric.txt"
            End If
            ' --------------------------------------------------------
            FileOpen(FileNo, ParDIR, OpenMode.Input)

            CAI = -1
            AddIndex = -1

            ' Each line gets CRLF appended, and Data grows by one slot per line with ReDim
            ' Preserve, so Data holds the whole file before parsing starts.
            While Not EOF(FileNo) ' Read until end of file.
                DataS = LineInput(FileNo) ' read from file
                AddIndex = AddIndex + 1
                ReDim Preserve Data(AddIndex)

                Data(AddIndex) = DataS & vbCrLf

                Smart_DecimalStringReplace(Data(AddIndex), ".")

            End While


            ' *****************************************************
            ' DO THE PARSING OF THE DATABASE FILE
            ' *****************************************************
            For CAI = 0 To Data.GetUpperBound(0)

                ' Fields are found by walking tab positions: field 0 is the designation, field 1
                ' is skipped, field 2 goes into W_S and field 3 into D_S. For the row
                ' "D1<tab>5<tab>2<tab>W<tab>...", DES is "D1", W_S is "2" and D_S is "W".
                JJ = 0
                K = Data(CAI).IndexOf(vbTab, JJ)
                DES = Data(CAI).Substring(JJ, K - JJ)
                JJ = K + 1

                K = Data(CAI).IndexOf(vbTab, JJ)
                JJ = K + 1
                K = Data(CAI).IndexOf(vbTab, JJ)
                W_S = Data(CAI).Substring(JJ, K - JJ)
                JJ = K + 1

                K = Data(CAI).IndexOf(vbTab, JJ)
                D_S = Data(CAI).Substring(JJ, K - JJ)

                ' Rows 0 and 1 are never added, but the tab walk above still runs on them, so they
                ' also need at least four tabs or the read stops in the outer handler.
                If CAI > 1 Then

                    M = CInt(W_S)

                    Try


                        STD = CInt(W_S)
                        AddThisOne = False

                        ' Standard 0 works as a wildcard over all standards.
                        If Standard = 0 Then
                            AddThisOne = True
                        ElseIf Standard = STD Then
                            AddThisOne = True
                        End If

                        ' IncludeAllB ignores the shape letter. With IncludeOnlyChannelsB only
                        ' channels of the Standard tested above are kept.
                        If (IncludeAllB) Then
                        ElseIf (IncludeOnlyChannelsB) Then
                            If Not (D_S = "C" Or D_S = "U") Then
                                AddThisOne = False
                            End If

                        Else
                            ' When both flags are False, C and U shapes are dropped and every
                            ' other shape passes.
                            If (D_S = "C" Or D_S = "U") Then
                                AddThisOne = False
                            End If
                        End If

                        If AddThisOne = True Then

                            ' A failure of this late-bound Add is swallowed by the surrounding
                            ' Try, and that row is skipped.
                            target.Items.Add(DES)

                        End If

                    Catch ex As Exception

                    End Try

                End If
            Next CAI

        Catch ex As Exception

            ' FileCheck keeps its initial 0 in this method, so every exception caught here shows
            ' the not-found message with the path.
            If FileCheck = 0 Then

                If ReadMetricDB = False Then
                    MsgBox("Steel Database file Databasev3_MOD.txt not found." & ParDIR)
                Else
                    MsgBox("Steel Database file Databasev3_MODmetric.txt not found." & ParDIR)
                End If
            Else

            End If

        Finally
            ' Number 1 is closed whether or not the open succeeded, so the next reader can use
            ' that file number again.
            FileClose(1)
        End Try

    End Sub




    ''' <summary>
    ''' Looks up one designation, always in the imperial steel file, and fills MyBM field by field
    ''' from the first matching row. If no row matches, MyBM is not touched. A message appears only
    ''' when the failure comes before FileCheck is set.
    ''' </summary>
    Public Sub GetSteelBeamFromDataBaseOLD(ByVal MyDES As String, ByRef MyBM As SteelBeam)

        Dim ParDIR As String = ParentDirectory & "TXTdata\DATABASE_v3MOD.txt"
        Dim GetThisData As Boolean = False
        Dim DataS As String
        Dim FileNo As Integer
        Dim FileCheck As Integer

        Dim START_I As Integer
        Dim NewLine As String
        Dim CharS As String
        Dim CharS_Temp As String
        Dim MyNewChar As Integer
        Dim LENGTHOFDATASTRING As Integer
        Try
            ' ---------------------------
            FileNo = 1
            ParDIR = ParentDirectory
            ParDIR = ParDIR & "TXTdata\Database_v3MOD.txt"
            ' ---------------------------
            FileOpen(FileNo, ParDIR, OpenMode.Input)

            REM read from text file
            While Not EOF(FileNo) ' Read until end of file.
                NewLine = LineInput(FileNo) ' read from file
                ' The whole file becomes one string with CRLF after each line, so a carriage
                ' return marks the end of a row during the character scan.
                DataS = DataS & NewLine & vbCrLf
            End While

            Smart_DecimalStringReplace(DataS, ".")

            LENGTHOFDATASTRING = DataS.Length

            START_I = 0

            ' Skips the first line: START_I advances to the first CR, checking from index 1, and
            ' then moves past the CR and LF to the start of the second line.
            Do ' ignore the first line
                START_I += 1
            Loop Until DataS.Substring(START_I, 1) = Chr(13)
            START_I += 2

            ' From here on, an exception no longer produces the not-found message.
            FileCheck = 1
            CharS = ""
            CharS_Temp = ""

            Dim LineIndex As Integer = 0

            Dim True_Index As Integer

            Dim TextArrayIndex As Integer

            TextArrayIndex = 0

            ' CharS_Temp holds the current character and is appended to CharS only on the next
            ' pass. So when a tab or CR is read, CharS holds exactly the field before it: for
            ' "D1<tab>...", the tab arrives with CharS = "D1".
            For True_Index = START_I To LENGTHOFDATASTRING - 1


                CharS = CharS & CharS_Temp
                CharS_Temp = DataS.Substring(True_Index, 1)

                MyNewChar = Asc(CharS_Temp)

                ' The delimiter is blanked so it is not carried into the next field.
                If MyNewChar = 9 Or MyNewChar = 13 Then


                    CharS_Temp = ""

                End If

                If MyNewChar = 9 Or MyNewChar = 13 Then 'indicates beginning of new part of line

                    If TextArrayIndex = 0 Then 'only try to find the designation string match once for each pass

                        ' The comparison ignores case, so a lowercase request still matches an
                        ' uppercase row.
                        If StrComp(MyDES, CharS, CompareMethod.Text) = 0 Then
                            GetThisData = True
                            MyBM.DES = MyDES
                        End If

                    End If

                    ' After a match, each later field is stored by its position through implicit
                    ' conversion. A non-numeric value throws into the outer handler, which shows
                    ' no message because FileCheck is 1.
                    If TextArrayIndex > 0 And GetThisData Then

                        Select Case TextArrayIndex
                            Case 1

                                MyBM.W = (CharS)

                            Case 2

                                MyBM.Standard = (CharS)

                            Case 3

                                MyBM.IsChannel = False
                                ' Only "C" sets IsChannel here; a "U" row, which the list readers
                                ' group with channels, leaves it False.
                                If CharS = "C" Then
                                    MyBM.IsChannel = True
                                End If

                            Case 4

                                MyBM.A = (CharS)

                            Case 5

                                MyBM.D = (CharS)

                            Case 6

                                MyBM.bf = (CharS)

                            Case 7

                                MyBM.tw = (CharS)

                            Case 8

                                MyBM.tf = (CharS)

                            Case 9

                                MyBM.k = (CharS)
                                ' T is derived as soon as k arrives, because D was read earlier; D
                                ' 10 and k 0.75 give T 8.5.
                                MyBM.T = (MyBM.D - 2 * MyBM.k)

                            Case 10

                                MyBM.Ixx = (CharS)

                            Case 11

                                MyBM.Zxx = (CharS)

                            Case 12

                                MyBM.Sxx = (CharS)

                            Case 13

                                MyBM.rX = (CharS)

                            Case 14

                                MyBM.Iyy = (CharS)

                            Case 15

                                MyBM.Zyy = (CharS)

                            Case 16

                                MyBM.Syy = (CharS)

                            Case 17

                                ' rT needs Iyy, A, tw, D and k, all of which come from earlier
                                ' fields, so it is computed at field 17 and rounded to two
                                ' decimals.
                                MyBM.rY = (CharS)

                                Dim MyIyy As Double

                                Dim MyTw As Double
                                Dim MyD, MyT, MyK As Double
                                Dim MyA As Double

                                With MyBM

                                    MyIyy = .Iyy

                                    MyTw = .tw
                                    MyD = .D
                                    MyK = .k
                                    MyA = .A
                                    MyT = MyD - 2 * MyK

                                    .rT = System.Math.Round(rT_Beam(MyIyy, MyA, MyTw, MyT, MyD, MyK), 2)

                                End With

                            Case 18

                                MyBM.J = (CharS)

                            Case 19


                                MyBM.Cw = (CharS)

                                ' Field 19 is the last field read; returning here ends the scan,
                                ' and Finally still closes the file.
                                Exit Sub

                        End Select

                    End If 'If TextArrayIndex > 0 And GetThisData Then

                    ' Moves to the next field position, and CharS is cleared to collect that
                    ' field.
                    TextArrayIndex += 1

                    CharS = ""

                End If ' If MyNewChar = 9 Or MyNewChar = 13 Then 'indicates beginning of new part of line

                ' CharS_Temp was blanked when the CR was read, so in practice this tests MyNewChar
                ' alone.
                If CharS_Temp = Chr(13) Or MyNewChar = 13 Then 'beginning of new line

                    LineIndex += 1
                    ' Bumping the loop variable skips the LF after the CR, so the next pass starts
                    ' on the first character of the next row.
                    True_Index += 1
                    TextArrayIndex = 0

                    ' This is reached when the matched row ends before field 19, so the search
                    ' stops at that row instead of reading further rows.
                    If GetThisData Then

                        MyBM.Cw = (CharS)

                        Exit Sub

                    End If

                    CharS = ""
                    CharS_Temp = ""

                End If

            Next

        Catch ex As Exception


            ' Only failures while opening, reading or skipping the first line show this message.
            If FileCheck = 0 Then
                MsgBox("Steel Database file Databasev3_MOD.txt not found.")
            Else
            End If
        Finally
            FileClose(1)
        End Try

    End Sub


    ''' <summary>
    ''' Builds parallel arrays of designation, D, W, Sxx and standard, all indexed by CAI, for rows
    ''' that pass the filters. The filters are applied once field 12 (Sxx) is read, and a rejected
    ''' row's slot is removed and reused. If every parsed row reaches field 12 and is rejected, the
    ''' arrays end as Nothing, so callers must handle that.
    ''' </summary>
    Public Sub UpdateBeamListFromDataBase_ARRAY(ByRef BM_L() As String, _
                                                ByRef BM_D() As Double, _
                                                ByRef BM_W() As Double, _
                                                ByRef BM_Sxx() As Double, _
                                                ByRef BM_STD() As Integer, _
                                                ByRef Standard As Integer, _
                                                ByRef ReadMetricDB As Boolean, _
                                                ByRef IncludeType As Integer)

        ' include type = 0 include EVERYTHING
        ' include type = 1 leave out channels and U beams
        ' include type = -1 leave out WF shapes

        Dim ParDIR As String
        Dim DataS As String
        Dim FileNo As Integer

        Dim FileCheck As Integer
        Dim START_I As Integer
        Dim NewLine As String
        Dim CharS As String
        Dim CharS_Temp As String
        Dim MyNewChar As Integer
        Dim LENGTHOFDATASTRING As Integer
        Dim TempString As String
        Dim CAI As Integer
        Dim STD As Integer
        Dim M As Integer

        CAI = 0

        ' BM_INCLUDE marks channel-type rows, not rows to keep; AddThisData decides whether a row
        ' is kept.
        Dim BM_INCLUDE() As Boolean

        Dim AddThisData As Boolean

        ' ---------------------------
        Try
            ' --------------------------------------------------------
            FileNo = 1
            ' read the steel database from text file into memory
            ParDIR = ParentDirectory
            If ReadMetricDB = False Then
                ParDIR = ParDIR & "TXTdata\Database_v3MOD.txt"
            Else
                ParDIR = ParDIR & "TXTdata\Database_v3MODmetric.txt"
            End If
            FileOpen(FileNo, ParDIR, OpenMode.Input)

            REM read from text file

            Dim LineCount As Integer = -1

            While Not EOF(FileNo) ' Read until end of file.
                LineCount = LineCount + 1
                NewLine = LineInput(FileNo) ' read from file

                ' The second file line (LineCount 1) is dropped here, and the loop below drops the
                ' first line, so parsing starts at the third file line.
                If CInt(LineCount) = 1 Then

                    'DO NOTHING

                Else

                    DataS = DataS & NewLine & vbCrLf
                End If
            End While


            Smart_DecimalStringReplace(DataS, ".")

            LENGTHOFDATASTRING = DataS.Length

            START_I = 0

            Do ' ignore the first line
                START_I += 1
            Loop Until DataS.Substring(START_I, 1) = Chr(13)
            START_I += 2

            FileCheck = 1
            CharS = ""
            CharS_Temp = ""

            Dim LineIndex As Integer = 0

            Dim True_Index As Integer

            Dim TextArrayIndex As Integer

            TextArrayIndex = 0

            For True_Index = START_I To LENGTHOFDATASTRING - 1

                CharS = CharS & CharS_Temp
                CharS_Temp = DataS.Substring(True_Index, 1)

                MyNewChar = Asc(CharS_Temp)

                ' Only tabs end a field in this reader. Text after a row's last tab is never
                ' examined, so every field used, up to field 12, must be followed by a tab.
                If (MyNewChar = 9) Then 'indicates beginning of new part of line

                    If TextArrayIndex = 0 Then 'only try to find the designation string match once for each pass

                        ' When the designation ends, all six arrays are grown so they share upper
                        ' bound CAI while the row is read.
                        ReDim Preserve BM_L(CAI)
                        ReDim Preserve BM_D(CAI)
                        ReDim Preserve BM_W(CAI)
                        ReDim Preserve BM_Sxx(CAI)
                        ReDim Preserve BM_STD(CAI)
                        ReDim Preserve BM_INCLUDE(CAI)

                        BM_L(CAI) = CharS

                    End If

                    Select Case TextArrayIndex

                        Case 1

                            ' These conversions have no inner Try, so a non-numeric value ends the
                            ' whole read silently, leaving the arrays as filled so far.
                            BM_W(CAI) = (CharS)

                        Case 2

                            BM_STD(CAI) = (CharS)

                        Case 3

                            BM_INCLUDE(CAI) = False
                            ' Shape letter C or U marks the row as a channel.
                            If (CharS = "C" Or CharS = "U") Then

                                BM_INCLUDE(CAI) = True


                            End If

                        Case 4

                        Case 5

                            BM_D(CAI) = (CharS)

                        Case 6

                            'bf
                        Case 7

                            'tw
                        Case 8

                            'tf
                        Case 9

                            'k

                        Case 10

                            'Ixx

                        Case 11

                            'Zxx

                        Case 12

                            BM_Sxx(CAI) = (CharS)
                            ' determine if this one should remain in the list

                            Try

                                ' A designation beginning with C or U also counts as a channel,
                                ' whatever its shape letter.
                                If (BM_L(CAI).StartsWith("C")) Then
                                    BM_INCLUDE(CAI) = True
                                End If
                                If (BM_L(CAI).StartsWith("U")) Then
                                    BM_INCLUDE(CAI) = True
                                End If

                                ' IncludeType is tested first, and a row it does not reject must
                                ' still pass the Standard test, where 0 accepts any standard. With
                                ' IncludeType 1 and Standard 2, a W row of standard 3 fails the
                                ' final comparison and is rejected.
                                If (IncludeType = 1 AndAlso BM_INCLUDE(CAI) = True) Then ' leave out channels and U beams
                                    AddThisData = False
                                ElseIf (IncludeType = -1 AndAlso BM_INCLUDE(CAI) = False) Then ' leave out steel shapes main members (W or M)
                                    AddThisData = False
                                ElseIf (Standard = 0) Then ' check that shape is of the right standard
                                    AddThisData = True
                                Else
                                    M = BM_STD(CAI)
                                    If (BM_STD(CAI) = Standard) Then
                                        AddThisData = True
                                    Else
                                        AddThisData = False
                                    End If
                                End If

                                ' A rejected row gives back the slot it just filled. At index 0
                                ' the arrays are released and CAI becomes -1; otherwise the arrays
                                ' shrink by one. Either way, the CAI + 1 below points back at the
                                ' freed slot.
                                If Not AddThisData Then
                                    If (CAI = 0) Then
                                        BM_L = Nothing
                                        BM_W = Nothing
                                        BM_STD = Nothing
                                        BM_D = Nothing
                                        BM_Sxx = Nothing
                                        BM_INCLUDE = Nothing
                                        CAI = -1
                                    Else

                                        CAI = CAI - 1

                                        ReDim Preserve BM_L(CAI)
                                        ReDim Preserve BM_D(CAI)
                                        ReDim Preserve BM_W(CAI)
                                        ReDim Preserve BM_Sxx(CAI)
                                        ReDim Preserve BM_STD(CAI)
                                        ReDim Preserve BM_INCLUDE(CAI)

                                    End If

                                End If

                            Catch ex As Exception

                            End Try

                            ' CAI advances only after field 12, so a row that ends earlier leaves
                            ' CAI unchanged, and the next row overwrites that slot.
                            CAI = CAI + 1

                        Case 13

                            'rX

                        Case 14

                            'Iyy
                        Case 15

                            'Zyy
                        Case 16

                            'Syy

                    End Select

                    TextArrayIndex += 1

                    CharS = ""

                End If

                ' At the end of a row, the LF is skipped by advancing the loop variable, and the
                ' field position is reset for the next row.
                If CharS_Temp = Chr(13) Then 'beginning of new line

                    LineIndex += 1
                    True_Index += 1
                    TextArrayIndex = 0

                    CharS = ""
                    CharS_Temp = ""

                End If

            Next

        Catch ex As Exception


            If FileCheck = 0 Then
                If ReadMetricDB = False Then
                    MsgBox("Steel Database file Databasev3_MOD.txt not found." & ParDIR)
                Else
                    MsgBox("Steel Database file Databasev3_MODmetric.txt not found." & ParDIR)
                End If
            Else
            End If
        Finally
            FileClose(1)
        End Try


    End Sub


    ''' <summary>
    ''' Fills target.Items from lines of four DIVS-separated fields: the first and third fields are
    ''' joined, then "x" and the fourth field are added, while the second field is an integer system
    ''' code. MyUnitSystem 0 keeps every row; otherwise only rows with a matching code are kept.
    ''' Fields "A", "1", "B", "C" give the entry "ABxC" when MyUnitSystem is 0 or 1.
    ''' </summary>
    Public Sub UpdatePipeListFromDB(ByRef DIVS As String, ByRef target As Object, ByRef MyUnitSystem As Integer)

        Dim ParDIR As String = ParentDirectory & "TXTdata\PipeDatabase.txt"
        Dim DataS As String
        Dim FileNo As Integer
        Dim FileCheck As Integer

        Dim START_I As Integer
        Dim NewLine As String
        Dim CharS As String
        Dim LENGTHOFDATASTRING As Integer

        Dim I As Integer

        ' ------------------------------
        Try
            FileNo = 1
            ParDIR = ParentDirectory
            ParDIR = ParDIR & "TXTdata\PipeDatabase.txt"
            ' If the open fails, the file number is closed and the open is tried once more, which
            ' recovers when that number is still held. A second failure goes to the outer handler.
            Try
                FileOpen(FileNo, ParDIR, OpenMode.Input)
            Catch ex As Exception
                FileClose(FileNo)
                FileOpen(FileNo, ParDIR, OpenMode.Input)
            End Try

            REM read from text file
            While Not EOF(FileNo) ' Read until end of file.
                NewLine = LineInput(FileNo) ' read from file
                DataS = DataS & NewLine & vbCrLf
            End While

            Smart_DecimalStringReplace(DataS, ".")

            LENGTHOFDATASTRING = DataS.Length

            START_I = 0

            Dim STDi As Integer
            'now parse this stinkin thing
            I = 0
            While I < LENGTHOFDATASTRING

                CharS = ""
                Dim TempS As String = GetTextToChar(DataS, I, LENGTHOFDATASTRING, DIVS, True)

                CharS = CharS & TempS

                I = I + TempS.Length
                I = I + 1

                TempS = GetTextToChar(DataS, I, LENGTHOFDATASTRING, DIVS, True)

                ' A non-integer second field, including one in a header line, throws here and ends
                ' the loop in the outer handler, which shows its message. Rows already added stay
                ' in the list.
                STDi = CInt(TempS)


                I = I + TempS.Length
                I = I + 1

                TempS = GetTextToChar(DataS, I, LENGTHOFDATASTRING, DIVS, True)
                CharS = CharS & TempS
                I = I + TempS.Length
                I = I + 1


                TempS = GetTextToChar(DataS, I, LENGTHOFDATASTRING, vbCrLf, True)
                CharS = CharS & "x" & TempS
                I = I + TempS.Length

                I = I + 2

                ' only add if it is the right standard
                If MyUnitSystem = 0 Or MyUnitSystem = STDi Then
                    target.Items.Add(CharS)
                End If
            End While


        Catch ex As Exception

            If FileCheck = 0 Then
                MsgBox("Steel Database file Databasev3_MOD.txt not found." & ParDIR)
            Else

            End If
        Finally
            ' Closes FileNo whether or not the open succeeded.
            FileClose(FileNo)
        End Try

    End Sub


    ' ------------------------------------------------------------------------------
    ' This will make the FA based on WSD Check and the FA based on LRFD Check equal
    '-------------------------------------------------------------------------------
    Public Function Mall_SteelBeam(ByRef MyS As SteelBeam, ByRef MyC As Steel_Code, ByRef MyB As Beam_Check, ByVal P As Double, ByVal MyU As Integer, ByVal Mxx As Double, ByVal Myy As Double) As Double
        ' First checks the member with Mx set to 0 (MxLOAD), so MyB.StressCheck covers P and Myy
        ' only. It then asks the code's capacity function for the Mx that still fits, and finally
        ' rechecks with the full Mxx (MxLOAD2) so MyB reports the complete load. A code name that
        ' matches none of the four leaves Mall at 0, and exceptions from the checks are swallowed.
        Dim TempS As String
        Dim Mall As Double
        Dim MxLOAD As New BeamLoad
        With MxLOAD
            .P = P
            .Mx = 0
            .My = Myy
        End With
        Dim MxLOAD2 As New BeamLoad

        With MxLOAD2
            .P = P
            .Mx = Mxx
            .My = Myy
        End With

        Dim TEMPFA As Double
        Dim TEMPSTCHECK As Beam_Check
        ' MyU below 2 skips conversion; from 2 up, UnitConvert(MyU - 1) is the source system and
        ' UnitConvert(0) the target.
        If MyU < 2 Then
            GoTo SKIPUNITCONV
        End If
        ' The beam, the Mx-free load, the check and P are saved here so they can be restored after
        ' the work in base units.
        Dim TEMPBEAM As New SteelBeam
        With TEMPBEAM
            TEMPBEAM = MyS
        End With
        Dim TEMPML As New BeamLoad
        With TEMPML
            TEMPML = MxLOAD
        End With
        With TEMPSTCHECK
            TEMPSTCHECK = MyB
        End With
        TEMPFA = P
        Dim UC As UnitConversion
        UC = DetermineUnitConvertor(UnitConvert(MyU - 1), UnitConvert(0))
        ' The beam, both loads and the check are converted in place; P is ByVal, so scaling it by
        ' UC.F affects only this call.
        ModifyUnits_SteelBeam(MyS, UC, False)
        ModifyUnits_BeamLoad(MxLOAD, UC, False)
        ModifyUnits_BeamLoad(MxLOAD2, UC, False)
        ModifyUnits_BeamCheck(MyB, UC, False)
        P = P * UC.F


SKIPUNITCONV:
        Try

            If StrComp(MyC.Name, "ASD 1989") = 0 Then

                ' Order matters here: MxALL_ASD treats the StressCheck from the first check as the
                ' ratio already used. The second check then overwrites MyB with the full-load
                ' result.
                ASD_BeamCheck(MyS, MyC, MxLOAD, MyB, TempS)
                Mall = MxALL_ASD(MyS, MyC, MyB, P)
                ASD_BeamCheck(MyS, MyC, MxLOAD2, MyB, TempS)

            End If

            If StrComp(MyC.Name, "LRFD 2nd Edition 1997") = 0 Then

                LRFD_2_BeamCheck(MyS, MyC, MxLOAD, MyB, TempS)
                Mall = MxULT_LRFD_2(MyS, MyB, MyC, TempS, P)
                LRFD_2_BeamCheck(MyS, MyC, MxLOAD2, MyB, TempS)

            End If

            If StrComp(MyC.Name, "LRFD 3rd Edition 2003") = 0 Then

                LRFD_3_BeamCheck(MyS, MyC, MxLOAD, MyB, TempS)
                Mall = MxULT_LRFD_3(MyS, MyB, MyC, TempS, P)
                LRFD_3_BeamCheck(MyS, MyC, MxLOAD2, MyB, TempS)
            End If

            If StrComp(MyC.Name, "AASHTO 2000 SERVICE DESIGN") = 0 Then

                AASHTO_ALL_BeamCheck(MyS, MyC, MxLOAD, MyB, TempS)
                Mall = Mall_AASHTO_ALL(MyS, MyB, MyC, TempS, P)
                AASHTO_ALL_BeamCheck(MyS, MyC, MxLOAD2, MyB, TempS)
            End If

        Catch ex As Exception


        End Try


        ' Results are now in base units, and the steps below convert them back only when the
        ' inputs were converted.
        If MyU < 2 Then
            GoTo SKIPUNITCONV2
        End If

        With MyS
            MyS = TEMPBEAM
        End With
        With MxLOAD
            MxLOAD = TEMPML
        End With
        ' Each result is divided by the factor it was converted with, which undoes the forward
        ' conversion; with UC.M = 12, a MaX of 120 comes back as 10.
        MyB.MaX = MyB.MaX * (1 / UC.M)
        MyB.MaY = MyB.MaY * (1 / UC.M)
        MyB.Lb = MyB.Lb * (1 / UC.L)
        MyB.Lx = MyB.Lx * (1 / UC.L)
        MyB.Ly = MyB.Ly * (1 / UC.L)
        MyB.Pa = MyB.Pa * (1 / UC.F)
        MyB.Fa = MyB.Fa * (1 / UC.fc)
        MyB.Fbx = MyB.Fbx * (1 / UC.fc)
        MyB.Fby = MyB.Fby * (1 / UC.fc)
        ' Only MaX, MaY, Pa, Fa, Fbx, Fby and StressCheck are written into TEMPSTCHECK, the check
        ' saved before conversion, which then becomes MyB.
        With TEMPSTCHECK
            .MaX = MyB.MaX
            .MaY = MyB.MaY
            .Pa = MyB.Pa
            .Fa = MyB.Fa
            .Fbx = MyB.Fbx
            .Fby = MyB.Fby
            .StressCheck = MyB.StressCheck
        End With
        MyB = TEMPSTCHECK
        P = TEMPFA

        ' Mall is converted back with the moment factor, in the same way as MaX and MaY.
        Mall = Mall * (1 / UC.M)

SKIPUNITCONV2:
        Return Mall

    End Function

    ''' <summary>
    ''' Remaining ASD major-axis moment: the unused fraction 1 - StressCheck times Fbx·Sxx/12.
    ''' StressCheck 0.4, Fbx 24, Sxx 10 and P/Pa ≤ 0.15 give 0.6 × 24 × 10 / 12 = 12. A StressCheck
    ''' of 1 or more returns 0.
    ''' </summary>
    Public Function MxALL_ASD(ByRef MyS As SteelBeam, ByRef MyC As Steel_Code, ByRef MyB As Beam_Check, ByVal P As Double) As Double

        Dim MaxFA, TempD, TEMPE, MxBASED_PHIFy, MxBASED_FTB As Double

        MaxFA = 0 ' don't let it go negative

        ' P/Pa selects the interaction branch, and TEMPE is the axial stress |P/A| used in the
        ' reduction terms.
        TempD = P / MyB.Pa

        TEMPE = System.Math.Abs(P / MyS.A)

        If MyB.StressCheck < 1.0# Then

            If TempD <= 0.15 Then  '--- based on interaction equation but excluding the compression part of the
                'eq because it was considered in the Pa calc
                'used equations listed under METHOD, not the interaction method

                MxBASED_PHIFy = (1 - MyB.StressCheck) * MyB.Fbx * MyS.Sxx / 12

                MaxFA = MxBASED_PHIFy

            Else ' If P(for compression)/Pa > 0.15, Mx moment capacity is reduced based

                ' Nex follows the ASD Euler form 12π²E / (23 (Kx·Lx·12 / rX)²) and is compared
                ' with the axial stress TEMPE.
                Dim Nex As Double ' euler buckling load
                '--- based on interaction equation and including the compression part of the eq

                Nex = (12 * PI ^ 2 * MyS.E) / (23 * (MyB.Kx * MyB.Lx * 12 / MyS.rX) ^ 2)

                ' The amplified-moment bound (scaled by 1 - TEMPE/Nex and divided by CmX) is
                ' compared with the yield-based bound using 0.6 Fy, and the smaller one is used.
                MxBASED_FTB = (1 - MyB.StressCheck) * MyB.Fbx * MyS.Sxx / 12 * (1 - TEMPE / Nex) / MyB.CmX

                Dim CHECKTHIS As Double

                CHECKTHIS = (1 - TEMPE / (0.6 * MyS.Fy)) * MyB.Fbx * MyS.Sxx / 12

                MaxFA = Min(CHECKTHIS, MxBASED_FTB)

            End If

        Else

            MaxFA = 0

        End If


        ' This clamps negative results, which occur when TEMPE exceeds Nex or 0.6 Fy.
        If MaxFA < 0 Then
            MaxFA = 0
        End If

        Return MaxFA

    End Function

    ''' <summary>
    ''' LRFD remaining moment from the unused ratio 1 - StressCheck. In compression with P/Pa ≥ 0.2,
    ''' the H1-1a moment term carries 8/9, so the ratio is scaled by 9/8: StressCheck 0.5 and MaX
    ''' 200 give 0.5 × 9 × 200 / 8 = 112.5. Below 0.2, and in tension, the result is (1 -
    ''' StressCheck) × MaX.
    ''' </summary>
    Public Function MxULT_LRFD_2(ByRef MyS As SteelBeam, ByRef MyB As Beam_Check, MyC As Steel_Code, ByRef TempS As String, ByVal P As Double) As Double

        Dim MaxFA As Double
        Dim temprat As Double
        Dim TempD As Double

        MaxFA = 0 '--- don't let it go negative

        TempD = P / MyB.Pa

        temprat = System.Math.Abs(P / MyS.A)

        If MyB.StressCheck <= 1 Then

            ' Zero or positive P is treated as compression, and negative P as tension.
            If P >= 0 Then ' compression

                '--- based on Pu/phiPn
                TempD = P / MyB.Pa

                If TempD >= 0.2 Then
                    '--- based on equation H1-1a
                    MaxFA = (1 - MyB.StressCheck) * 9 * MyB.MaX / 8
                Else

                    '--- based on equation H1-1b


                    MaxFA = (1 - MyB.StressCheck) * MyB.MaX

                End If

                MxULT_LRFD_2 = MaxFA

            Else '--- tension

                MaxFA = (1 - MyB.StressCheck) * MyB.MaX

                MxULT_LRFD_2 = MaxFA

            End If

        Else

            MaxFA = 0

        End If

        ' ----------------------------------------------------
        '--- don't let it go negative
        ' ----------------------------------------------------
        MaxFA = Max(MaxFA, 0)
        Return MaxFA
    End Function


End Module
