' Finds one steel section by its designation in a tab-separated text database, fills a SteelBeam
' with its properties and converts them to the caller's unit system. It also defines the record of
' a member check and a routine that copies it. GetSteelBeamFromDataBaseNew chooses the non-metric
' or metric file and loads it whole into one string. It then scans rows for a first field equal to
' the designation and fills the structure by column position. Last, it passes the structure to
' ModifyUnits_SteelBeam with a converter built from the UnitConvert table. The file is opened as
' file number 1, which the Finally block closes.
Imports System.Math
Imports NORNETO.ModMain


Partial Module MOD_SteelBeams

    ''' <summary>
    ''' GetSteelBeamFromDataBaseNew fills this from columns 0 to 19 of a database row and computes T
    ''' and rT. Fields with no column, such as Name, Section, Fy, the compactness flags, colour and
    ''' rotation, keep whatever the caller passed in.
    ''' </summary>
    Public Structure SteelBeam
        ' Blocco Steel----------------------------------
        Dim DES As String
        Dim Name As String
        Dim Section As String
        Dim IsPipe, IsBeam As Boolean 'false = is profile channel
        Dim IsCustom As Boolean
        Dim IsComposite As Boolean
        Dim WebIsCompact As Integer 'N.B.: 0= no verifichable ; 1 = Compact or NON-compact web, 2 = non Compact web
        Dim WebIsCompactB As Integer
        Dim FlangeIsCompact As Integer 'N.B.: 0= no verifichable ; 1 = Compact or NON-compact web, 2 = non Compact web
        Dim FlangeIsCompactB As Integer
        Dim MyColor As System.Drawing.Color ' Variables ALIAS=PROPNAME. 'Numeric data
        Dim Rotation As Double 'degrees
        Dim IsFlat As Boolean
        Dim E As Double 'mod. elastico (da aggiungere come var.ingresso nel caso del C.A.)     
        Dim Ixx As Double 'Inerzia principale relativa al lato Height
        Dim Iyy As Double 'Inerzia principale relativa al lato bf
        Dim Sxx As Double 'momento statico
        Dim Syy As Double 'momento statico
        Dim A As Double
        ''' <summary>
        ''' T is not read from the file; it is derived as D minus twice k.
        ''' </summary>
        Dim D, tP, bf, tf, tw, T, k As Double 'dimensioni elemento
        Dim Fy, Fall, Fmax As Double 'tensioni limite di snervamento
        ''' <summary>
        ''' rT is computed from other columns, never read; see the loader.
        ''' </summary>
        Dim rX, rY, rT, J, W, Cw As Double
        Dim Zxx, Zyy As Double
        Dim IsChannel As Boolean
        Dim Standard As Integer '0 = Ansaldo ; 1 = London South Bank University                
    End Structure


    ''' <summary>
    ''' June 17, 2018
    ''' </summary>
    Function GetSteelBeamFromDataBaseNew(ByVal MyDES As String, ByRef MyBM As SteelBeam, ByVal ReadMetricDB As Boolean, ByRef MyU As Integer, ByRef DoRound As Boolean) As Boolean
        GetSteelBeamFromDataBaseNew = False
        Dim PATH As String
        PATH = ParentDirectory + "TXTdata\" + "DATABASE_v3MOD.txt"
        Dim lines As String
        lines = ""
        Dim NtabData As Integer
        Dim ntabTEST As Integer
        Dim riga As String
        Dim aI As Integer
        Dim MyLineNum As Integer = -1
        ' Unit system 1 always reads the non-metric file, whatever ReadMetricDB says. The argument
        ' is ByVal, so the caller's flag is unchanged.
        If MyU = 1 Then : ReadMetricDB = 0 : End If
        Try
            NtabData = 1
            If ReadMetricDB = False Then
                PATH = ParentDirectory
                PATH = PATH + "TXTdata\" + "Database_v3MOD.txt"
            ElseIf ReadMetricDB = True Then
                PATH = ParentDirectory
                PATH = PATH + "TXTdata\" + "Database_v3MODmetric.txt"
            End If
            ' The file number is fixed at 1 to match FileClose(1) in the Finally block.
            FileOpen(NtabData, PATH, OpenMode.Input)
            MyLineNum = -1
            Do Until EOF(NtabData)
                MyLineNum = MyLineNum + 1
                riga = LineInput(NtabData)
                ' MyLineNum becomes 0 on the first line, so only the second physical line is
                ' dropped. Every kept line ends with CR LF, which the scan below uses to find row
                ' ends.
                If MyLineNum <> 1 Then
                    lines = lines + riga + vbNewLine
                End If
            Loop

            ' Runs on the whole text before any CDbl call, and CDbl parses with the current
            ' culture.
            Smart_DecimalStringReplace(lines, ".")


            Dim END1, End2 As Integer
            Dim NtabAct As Integer
            Dim MyTxt, LastLetter As String
            Dim ACTletterASC As Integer
            END1 = lines.Length
            Dim StartPos As Integer = 0
            ' Starts at index 1 and stops at the first CR; adding 2 skips the CR LF, so the first
            ' kept line is never scanned. If the text has no CR, Substring throws while aI is
            ' still 0, which gives the not-found message.
            Do
                StartPos = StartPos + 1
            Loop Until lines.Substring(StartPos, 1) = vbCr
            StartPos = StartPos + 2
            aI = 1
            MyTxt = ""
            LastLetter = ""
            ntabTEST = 0
            ' Characters enter MyTxt one step late and tabs and CRs are blanked, so at each
            ' delimiter MyTxt holds exactly the finished field. For "ABC<tab>12.5<tab>", the first
            ' tab sees MyTxt = "ABC" with NtabAct 0, which is compared with MyDES. The next tab
            ' sees "12.5" with NtabAct 1, which goes to W.
            For End2 = StartPos To END1 - 1
                MyTxt = MyTxt + LastLetter 'format TESTO
                LastLetter = lines.Substring(End2, 1) 'format TESTO
                ACTletterASC = Asc(LastLetter) 'format TESTO
                If ACTletterASC = 9 Or ACTletterASC = 13 Then LastLetter = ""
                If ACTletterASC = 13 Then
                    End2 = End2
                End If
                If ACTletterASC = 9 Or ACTletterASC = 13 Then  ' vbTab
                    If NtabAct = 0 Then
                        ' The comparison is case-insensitive and applies to the first field only.
                        ' The first matching row wins because the fill jumps to FINE.
                        If StrComp(MyDES, MyTxt, CompareMethod.Text) = 0 Then
                            GetSteelBeamFromDataBaseNew = 1 'string found in database
                            MyBM.DES = MyDES
                        End If
                    End If
                    If NtabAct > 0 And GetSteelBeamFromDataBaseNew = True Then
                        Select Case NtabAct
                            Case 1
                                MyBM.W = CDbl(MyTxt)
                            Case 2
                                MyBM.Standard = CInt(MyTxt)
                            Case 3
                                ' A column-3 value of "C" or "U" marks a channel, and anything
                                ' else marks a beam. IsPipe is always False here.
                                MyBM.IsBeam = True : MyBM.IsChannel = False : MyBM.IsPipe = False
                                If MyTxt = "C" Then MyBM.IsChannel = True
                                If MyTxt = "U" Then MyBM.IsChannel = True
                                If MyBM.IsChannel Then MyBM.IsBeam = False
                            Case 4
                                MyBM.A = CDbl(MyTxt)
                            Case 5
                                MyBM.D = CDbl(MyTxt)
                            Case 6
                                MyBM.bf = CDbl(MyTxt)
                            Case 7
                                MyBM.tw = CDbl(MyTxt)
                            Case 8
                                MyBM.tf = CDbl(MyTxt)
                            Case 9
                                MyBM.k = CDbl(MyTxt) : MyBM.T = MyBM.D - 2 * MyBM.k
                            Case 10
                                MyBM.Ixx = CDbl(MyTxt)
                            Case 11
                                MyBM.Zxx = CDbl(MyTxt)
                            Case 12
                                MyBM.Sxx = CDbl(MyTxt)
                            Case 13
                                MyBM.rX = CDbl(MyTxt)
                            Case 14
                                MyBM.Iyy = CDbl(MyTxt)
                            Case 15
                                MyBM.Zyy = CDbl(MyTxt)
                            Case 16
                                MyBM.Syy = CDbl(MyTxt)
                            Case 17
                                ' rT needs Iyy, A, tw, D and k from earlier columns, so this
                                ' column order must hold; the result is rounded to 2 decimals.
                                MyBM.rY = CDbl(MyTxt) : MyBM.rT = System.Math.Round(MOD_Struts.rT_Beam(MyBM.Iyy, MyBM.A, MyBM.tw, MyBM.D - 2 * MyBM.k, MyBM.D, MyBM.k), 2)
                            Case 18
                                MyBM.J = CDbl(MyTxt)
                            Case 19
                                ' Reading the 20th field ends the fill.
                                MyBM.Cw = CDbl(MyTxt) : GoTo FINE
                        End Select
                    End If
                    NtabAct = NtabAct + 1 : MyTxt = ""
                End If
                If LastLetter = vbCr Or ACTletterASC = 13 Then
                    aI = aI + 1
                    ' Skips the LF after the CR, so together with the loop step the scan resumes
                    ' at the next row's first character.
                    End2 = End2 + 1
                    NtabAct = 0
                    ntabTEST = ntabTEST + 1
                    If GetSteelBeamFromDataBaseNew = True Then
                        ' This is reached only when a matched row ends before a 20th field. MyTxt
                        ' was cleared at the delimiter step above, so Cw becomes 0.
                        If MyTxt <> "" Then MyBM.Cw = CDbl(MyTxt) Else MyBM.Cw = 0
                        GoTo FINE
                    Else
                        MyTxt = "" : LastLetter = ""
                    End If
                End If
            Next
FINE:       'ALTRIMENTI arriva alla fine del file database
        Catch ex As Exception
            ' aI becomes 1 only when scanning starts, so the message appears only for failures
            ' while opening or reading the file. Later errors show nothing, and the result is
            ' False.
            GetSteelBeamFromDataBaseNew = False
            If aI = 0 Then
                If ReadMetricDB = False Then
                    MsgBox("Steel Database file Databasev3_MOD.txt not found.")
                Else
                    MsgBox("Steel Database file Databasev3_MODmetric.txt not found.")
                End If
            End If
        Finally
            'pulisce la memoria
            FileClose(1)
        End Try

        ' MyU is a 1-based index into UnitConvert. Non-metric data starts in UnitConvert(0) units
        ' and metric data in UnitConvert(1) units. For example, MyU = 3 with the metric file
        ' converts from UnitConvert(1) to UnitConvert(2). Nothing is converted when no row
        ' matched.
        If GetSteelBeamFromDataBaseNew Then
            If ReadMetricDB = False Then
                If MyU <> 1 Then
                    Dim TEMPconverter As UnitConversion
                    TEMPconverter = DetermineUnitConvertor(UnitConvert(0), UnitConvert(MyU - 1))
                    ModifyUnits_SteelBeam(MyBM, TEMPconverter, DoRound)
                Else
                    'lascio tutto cosi.... ho gia importato le unità di misura americane nel rispetto di quelle "generali" MyU
                End If
            Else

                ' MyU = 1 cannot reach this branch, because the metric flag was cleared at the
                ' start.
                If MyU <> 2 Then
                    Dim TEMPconverter As UnitConversion
                    TEMPconverter = DetermineUnitConvertor(UnitConvert(1), UnitConvert(MyU - 1))
                    ModifyUnits_SteelBeam(MyBM, TEMPconverter, DoRound)
                End If
            End If
        End If
    End Function


    ''' <summary>
    ''' Groups a member check's lengths and factors with its results: stresses, allowable values,
    ''' moment and shear capacities.
    ''' </summary>
    Public Structure Beam_Check
        Dim S As MOD_Struts.Strut
        Dim AnA, AnB As Double
        Dim UseAngleA As Boolean
        Dim IncludeWeight As Boolean
        Dim Lx, Ly, Lb, Ltotal As Double
        Dim Cb As Double
        Dim CmX, CmY As Double
        Dim Kx, Ky As Double
        Dim StressCheck As Double
        Dim Fa, Fbx, Fby, Pa As Double
        Dim MaX, MaY As Double
        Dim SteelCode As String
        Dim SteelIndex As Integer
        Dim VcapXX, VcapYY As Double
        Dim StressCheckV As Double
    End Structure


    ''' <summary>
    ''' B1 is only read even though it is passed ByRef. S, AnA, AnB, UseAngleA and IncludeWeight are
    ''' never copied, so B2 keeps its own values for them.
    ''' </summary>
    Sub CopyBeamCheck(ByRef B1 As Beam_Check, ByRef B2 As Beam_Check, ByRef CopyOnlyResults As Boolean)
        If CopyOnlyResults = False Then
            B2.Lx = B1.Lx : B2.Ly = B1.Ly : B2.Lb = B1.Lb : B2.Ltotal = B1.Ltotal
            B2.Cb = B1.Cb : B2.CmX = B1.CmX : B2.CmY = B1.CmY
            B2.Kx = B1.Kx : B2.Ky = B1.Ky
            B2.SteelCode = B1.SteelCode : B2.SteelIndex = B1.SteelIndex
        End If
        B2.StressCheck = B1.StressCheck : B2.Fa = B1.Fa : B2.Fbx = B1.Fbx : B2.Fby = B1.Fby : B2.Pa = B1.Pa
        B2.MaX = B1.MaX : B2.MaY = B1.MaY
        B2.VcapXX = B1.VcapXX : B2.VcapYY = B1.VcapYY
        B2.StressCheckV = B1.StressCheckV

    End Sub

End Module
