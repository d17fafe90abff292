''' <summary>
''' Keeps imported cone penetration (CPT) logs, saves and restores them as delimited text, and turns
''' them into soil and boring records. ImportFile picks an output path and calls the native
''' ExportCPTLog to write an XML file. ReadXMLcpt then streams that XML into a buffer log and
''' appends completed logs to the shared CPTlogs array, or replaces it. CPTToString and
''' CPTFromString frame each log's own ToString/FromString text between a start marker, an
''' upper-bound line and an end marker, so writer and reader must keep the same field order.
''' GenerateSoilsFromCPT appends one soil per sample and one boring per log to the caller's arrays.
''' </summary>
Module MOD_ImportCPT
    ''' <summary>
    ''' Folder that receives the "\temporary" output file when the user keeps the default output
    ''' location.
    ''' </summary>
    Public ImportCPTdirectory As String
    ''' <summary>
    ''' Shared list of logs that ImportFile fills through ReadXMLcpt and then lists. It is Nothing
    ''' while no log is stored.
    ''' </summary>
    Public CPTlogs() As CPTlog

    ''' <summary>
    ''' Reads the block written by CPTToString, starting at cursor n, which every GetTextToCharNew
    ''' call advances. Each log is built and then parsed by CPTlog.FromString in the order it was
    ''' written. On return, n points past the end marker, ready for the caller's next read.
    ''' </summary>
    Sub CPTFromString(ByRef e As String, ByRef MyCPT() As CPTlog, ByRef DIVS As String, ByRef MyVER As Double, ByRef n As Integer)
        Dim i As Integer
        Dim j As Integer
        Dim s As String
        ' For text from CPTToString, the first read skips the start-marker line and the second
        ' returns the upper bound of the saved array.
        s = GetTextToCharNew(e, n)
        s = GetTextToCharNew(e, n)
        ' Implicit string-to-Integer conversion. "2" yields three logs (indexes 0 to 2), and "-1"
        ' means none were saved.
        j = s
        If j >= 0 Then
            ReDim MyCPT(j)
            For i = 0 To j
                ' CPTlog(1) sets Units to "SI" only until FromString reads the stored units.
                MyCPT(i) = New CPTlog(1)
                MyCPT(i).FromString(e, n, DIVS, MyVER)
            Next i
        Else
            ' An upper bound below zero clears the caller's array instead of leaving earlier logs
            ' in place.
            Dim ex As Exception
            Try
                MyCPT = Nothing
            Catch ex
            End Try
        End If
        ' Consumes the end-marker line so the caller's cursor lands on the following section.
        s = GetTextToCharNew(e, n)
    End Sub

    ''' <summary>
    ''' Builds the text that CPTFromString reads back: the start marker, the array's upper bound,
    ''' each log's ToString output, then the end marker. Example: two logs give the count line "1"
    ''' followed by both logs' lines.
    ''' </summary>
    Function CPTToString(ByRef MyCPT() As CPTlog, ByRef DIVS As String, ByVal MyVER As Double) As String
        Dim s As String
        Dim sT As String
        Dim j As Integer
        Dim i As Integer
        s = "*START DATA FOR ADDITIONAL CPTS" & vbCrLf
        Dim ex As Exception
        Try
            ' A Nothing array makes GetUpperBound throw, and the Catch maps that to -1. An empty
            ' list is therefore saved as "-1" and restored as Nothing.
            j = MyCPT.GetUpperBound(0)
        Catch ex
            j = -1
        End Try
        s = s & CStr(j) & vbCrLf
        If j >= 0 Then
            For i = 0 To j
                sT = MyCPT(i).ToString(DIVS, MyVER)
                s = s & sT
            Next i
        End If
        s = s & "*END DATA FOR ADDITIONAL CPTS" & vbCrLf
        Return s
    End Function

    ''' <summary>
    ''' Native export that writes the XML file read back by ReadXMLcpt from OutputPath. The
    ''' strings go as Ansi char** (LPStr by reference): Mono has no marshalling for the Declare's
    ''' default Ansi BSTR and refuses the call.
    ''' </summary>
    Private Declare Sub ExportCPTLog Lib "geologismiki.dll" (<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByRef OutputPath As String, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByRef InputFile As String, ByVal AutoSelect As Boolean)

    ''' <summary>
    ''' Groups the import workflow, the XML parsing and the soil generation. It has no fields and
    ''' works on the module's CPTlogs and its arguments.
    ''' </summary>
    Public Class ImportCPT

        ''' <summary>
        ''' Asks for an output path and runs the native export into that file. It then asks whether
        ''' to replace or extend the stored logs, reads the XML through ReadXMLcpt, and shows every
        ''' stored log with its sample count. Any exception thrown along the way ends up in the
        ''' outer Catch and is shown in a message box.
        ''' </summary>
        Public Sub ImportFile()
            Dim InFile As String
            Try
                Dim OutputFile As String
                Dim SavFileDlg As New SaveFileDialog
                ' Every branch below either replaces this path or leaves through ExitImportFile,
                ' so this initial value never reaches the export.
                OutputFile = "C:\ZalreRel\05 Ventures\DeepParatie_Development\25 Geologismiki\TestOut"
                ' LangNumber 1 selects Italian prompts and any other value English. Both branches
                ' choose the output path the same way.
                If LangNumber <> 1 Then
                    If MsgBox("Would you like to select the Output file (recommend select no)?", MsgBoxStyle.YesNo,
                              "Option: Select output file for CPT") = MsgBoxResult.Yes Then
                        SavFileDlg.Filter = " XML Files (*.XML)|*.XML"
                        SavFileDlg.AddExtension = True
                        If SavFileDlg.ShowDialog = DialogResult.OK Then
                            OutputFile = SavFileDlg.FileName
                        Else
                            ' Cancelling the dialog jumps to the label inside the Try, so nothing
                            ' is exported and CPTlogs stays unchanged.
                            GoTo ExitImportFile
                        End If
                    Else
                        ' No extension is added. ReadXMLcpt loads exactly this path, so the name
                        ' only has to match between export and read.
                        OutputFile = ImportCPTdirectory & "\temporary"
                    End If
                Else
                    If MsgBox("Si desidera modificare il percorso in cui verrà salvato il file di output (consigliato: no)?", MsgBoxStyle.YesNo, "ParatiePlus: Avviso") = MsgBoxResult.Yes Then
                        SavFileDlg.Filter = " XML Files (*.XML)|*.XML"
                        SavFileDlg.AddExtension = True
                        If SavFileDlg.ShowDialog = DialogResult.OK Then
                            OutputFile = SavFileDlg.FileName
                        Else
                            GoTo ExitImportFile
                        End If
                    Else
                        OutputFile = ImportCPTdirectory & "\temporary"
                    End If
                End If
                Dim ex As Exception
                ' Failures of the native call are ignored here. The output of an earlier import is
                ' deleted first, so if no file was written, loading it in ReadXMLcpt throws and the
                ' outer Catch shows the exception.
                IO.File.Delete(OutputFile)
                Try
                    ExportCPTLog(OutputFile, InFile, True)
                Catch ex
                End Try
                Dim s As String
                If LangNumber = 1 Then
                    s = "Si desidera cancellare tutte le prove CPT?" & vbCrLf
                    s = s & "YES: sostituisce le prove CPT archiviate con quella importata." & vbCrLf
                    s = s & "NO: aggiunge la prova CPT importata a quelle archiviate." & vbCrLf
                Else
                    s = "Would you like to Reset all CPT logs?" & vbCrLf
                    s = s & "YES: Deletes current CPT logs and replaces them with imported CPT logs." & vbCrLf
                    s = s & "NO: Adds imported CPT logs to current CPT logs." & vbCrLf
                End If
                If LangNumber = 1 Then
                    ' Yes passes True, which clears the stored logs, but only when ReadXMLcpt
                    ' finds at least one complete log in the file.
                    If MsgBox(s, vbYesNo, "ParatiePlus: Avviso") = MsgBoxResult.Yes Then
                        ReadXMLcpt(OutputFile, CPTlogs, True)
                    Else
                        ReadXMLcpt(OutputFile, CPTlogs, False)
                    End If
                Else
                    If MsgBox(s, vbYesNo, "Option: Reset CPT logs?") = MsgBoxResult.Yes Then
                        ReadXMLcpt(OutputFile, CPTlogs, True)
                    Else
                        ReadXMLcpt(OutputFile, CPTlogs, False)
                    End If
                End If
                If LangNumber <> 1 Then
                    s = "List of CPT logs" & vbCrLf
                Else
                    s = "Lista di prove CPT" & vbCrLf
                End If
                ' Lists all stored logs, not just the newly imported ones. Each entry gives the
                ' log name and the number of samples.
                For Each c As CPTlog In CPTlogs
                    If LangNumber = 1 Then
                        s = s & c.Name & ", Punti: " & CStr(c.Number_of_Samples) & vbCrLf
                    Else
                        s = s & c.Name & ", Points: " & CStr(c.Number_of_Samples) & vbCrLf
                    End If
                Next c
                MsgBox(s)
' The label sits inside the Try, so a cancelled dialog leaves the Sub without any message.
ExitImportFile:
            Catch ex As Exception
                ' Shows the full exception text, for example when the XML file is missing because
                ' the export wrote nothing.
                MsgBox(ex.ToString)
            End Try

        End Sub

        ''' <summary>
        ''' Parses the XML written by the export. A text value is routed by the name of the element
        ''' that most recently opened and lands in the buffer log MyCPT2. Number_of_Samples sizes
        ''' the sample array, StartDepth opens each sample, and StdDevGamma of the last sample
        ''' completes a log, which is copied into MyCPT1. At the end, completed logs are appended to
        ''' MyCPTs, after clearing it when OptionResetCPTs is True.
        ''' </summary>
        Sub ReadXMLcpt(ByVal FileToOpen1 As String, ByRef MyCPTs() As CPTlog, ByRef OptionResetCPTs As Boolean)
            Dim XMLdoc As New System.Xml.XmlDocument
            ' Without a resolver, Load does not fetch external DTDs or entities named in the file.
            XMLdoc.XmlResolver = Nothing
            ' Load parses the whole file first, so a missing or malformed file throws here, before
            ' any stored log changes. The node list below is not used further.
            XMLdoc.Load(FileToOpen1)
            Dim root As System.Xml.XmlNodeList = XMLdoc.GetElementsByTagName("CPT_Logs")
            Dim S As String
            Dim V As String
            Dim lastNode, Key As String
            Dim lastNode_type As String
            Dim last_value As String
            Dim i, j, k, CPTindex As Integer
            Dim MyCPT1() As CPTlog
            ' One buffer is reused for every log. AddCPTlog deep-copies it, so the resets after
            ' each completed log do not touch stored copies. The constructor sets Units from the
            ' project unit system until a Units element overrides it.
            Dim MyCPT2 As New CPTlog(MODprojectInfo.GeneralInfo.UnitSystem)

            ' Using closes the file even when a conversion below throws.
            Using reader As New System.Xml.XmlTextReader(FileToOpen1)
            reader.XmlResolver = Nothing
            ' With the reader's default settings, whitespace between tags arrives as Whitespace
            ' nodes and falls into Case Else, so only real text values are assigned.
            Do While (reader.Read())
                Select Case reader.NodeType
                    Case Xml.XmlNodeType.XmlDeclaration
                        S = reader.ToString
                        lastNode_type = reader.NodeType.ToString
                    Case Xml.XmlNodeType.Entity
                        S = reader.ToString
                        lastNode_type = reader.NodeType.ToString
                    Case Xml.XmlNodeType.EndEntity
                        S = reader.ToString
                        lastNode_type = reader.NodeType.ToString
                    ' Remembers the most recent start tag so the following Text node can be routed
                    ' to the matching field.
                    Case Xml.XmlNodeType.Element
                        S = reader.Name.ToString
                        lastNode_type = reader.NodeType.ToString
                        If S = "CPT-01" Then
                            lastNode_type = lastNode_type
                        End If
                        If S = "CPT-02" Then
                            lastNode_type = lastNode_type
                        End If
                        lastNode = S
                    Case Xml.XmlNodeType.Text
                        last_value = reader.Value.ToString
                        ' Each value is converted implicitly from text to the field's type. Text
                        ' that cannot be converted throws, and the exception reaches ImportFile's
                        ' Catch.
                        Select Case lastNode
                            Case "CPT_Logs"

                            Case "Number_of_Samples"
                                ' Example: "12" gives k = 11, so Samples holds indexes 0 to 11,
                                ' and j = -1 makes the next StartDepth fill index 0. After a
                                ' completed log, Samples is Nothing, so ReDim Preserve starts a
                                ' fresh array.
                                MyCPT2.Number_of_Samples = last_value
                                k = MyCPT2.Number_of_Samples - 1
                                j = -1
                                ReDim Preserve MyCPT2.Samples(k)
                            Case "Test_Depth"
                                MyCPT2.Test_Depth = last_value
                            Case "GWT"
                                MyCPT2.WaterDepth = last_value
                            Case "Units"
                                MyCPT2.Units = last_value
                            Case "StartDepth"
                                ' StartDepth opens a new sample. All later sample fields write to
                                ' Samples(j), so in each sample they must follow its StartDepth.
                                j = j + 1
                                MyCPT2.Samples(j) = New CPTlogPoint
                                MyCPT2.Samples(j).StartDepth = last_value
                            Case "EndDepth"
                                MyCPT2.Samples(j).EndDepth = last_value
                            Case "Color"
                                MyCPT2.Samples(j).Color = last_value
                            Case "MeanQt"
                                MyCPT2.Samples(j).MeanQt = last_value

                            Case "StdDevQt"
                                MyCPT2.Samples(j).StdDevQt = last_value
                            Case "MeanFriction"
                                MyCPT2.Samples(j).MeanFriction = last_value

                            Case "StdDevFriction"
                                MyCPT2.Samples(j).StdDevFriction = last_value
                            Case "MeanIc"
                                MyCPT2.Samples(j).MeanIc = last_value
                            Case "SBTn"
                                MyCPT2.Samples(j).SBTn = last_value
                            Case "SBTnDescription"
                                MyCPT2.Samples(j).SBTnDescription = last_value
                            Case "MeanKsbt"
                                MyCPT2.Samples(j).MeanKsbt = last_value
                            Case "StdDevKsbt"
                                MyCPT2.Samples(j).StdDevKsbt = last_value
                            Case "MeanN60"
                                MyCPT2.Samples(j).MeanN60 = last_value
                            Case "StdDevN60"
                                MyCPT2.Samples(j).StdDevN60 = last_value
                            Case "MeanEs"
                                MyCPT2.Samples(j).MeanEs = last_value
                            Case "StdDevEs"
                                MyCPT2.Samples(j).StdDevEs = last_value
                            Case "MeanDr"
                                MyCPT2.Samples(j).MeanDr = last_value
                            Case "StdDevDr"
                                MyCPT2.Samples(j).StdDevDr = last_value
                            Case "MeanPhi"
                                MyCPT2.Samples(j).MeanPhi = last_value
                            Case "StdDevPhi"
                                MyCPT2.Samples(j).StdDevPhi = last_value
                            Case "MeanM"
                                MyCPT2.Samples(j).MeanM = last_value
                            Case "StdDevM"
                                MyCPT2.Samples(j).StdDevM = last_value
                            Case "MeanG0"
                                MyCPT2.Samples(j).MeanG0 = last_value
                            Case "StdDevG0"
                                MyCPT2.Samples(j).StdDevG0 = last_value
                            Case "MeanSu"
                                MyCPT2.Samples(j).MeanSu = last_value
                            Case "StdDevSu"
                                MyCPT2.Samples(j).StdDevSu = last_value
                            Case "MeanSuRatio"
                                MyCPT2.Samples(j).MeanSuRatio = last_value
                            Case "StdDevSuRatio"
                                MyCPT2.Samples(j).StdDevSuRatio = last_value
                            Case "MeanOCR"
                                MyCPT2.Samples(j).MeanOCR = last_value
                            Case "StdDevOCR"
                                MyCPT2.Samples(j).StdDevOCR = last_value
                            Case "MeanGamma"
                                MyCPT2.Samples(j).MeanGamma = last_value
                            Case "StdDevGamma"
                                MyCPT2.Samples(j).StdDevGamma = last_value
                                ' StdDevGamma is taken as the last field of a sample, and the log
                                ' is complete once j reaches its last index. Example:
                                ' Number_of_Samples 3 closes on the third sample (j = 2). Logs are
                                ' named CPT-1, CPT-2 and so on in file order.
                                If j = (MyCPT2.Number_of_Samples - 1) Then
                                    S = S
                                    CPTindex = CPTindex + 1
                                    MyCPT2.Name = "CPT-" & CStr(CPTindex)
                                    ' AddCPTlog grows MyCPT1 by one and deep-copies the buffer
                                    ' into the new slot.
                                    MyCPT2.AddCPTlog(MyCPT1, MyCPT2)
                                    ' Clearing Samples makes the next log's Number_of_Samples
                                    ' build a new array instead of keeping old points.
                                    MyCPT2.Samples = Nothing
                                    MyCPT2.Name = ""
                                    MyCPT2.Number_of_Samples = 0
                                    MyCPT2.Test_Depth = 0
                                End If
                            Case Else
                                S = S


                        End Select
                    Case Xml.XmlNodeType.EndElement
                        s = s
                    Case Else
                        S = S

                End Select
            Loop
            End Using

            ' If no log was completed, the reset choice is ignored and MyCPTs keeps its contents.
            If CPTindex >= 1 Then
                If OptionResetCPTs Then MyCPTs = Nothing
                ' AddCPTlogs uses only its arguments. MyCPT2 serves just as the object that calls
                ' it.
                MyCPT2.AddCPTlogs(MyCPTs, MyCPT1)
            End If

        End Sub

        ''' <summary>
        ''' For each log from Istart to Nfinish, appends one soil per sample to MyS and then one
        ''' boring to MyB whose layers point at those soils. Values are converted to the project
        ''' unit system, and Su &gt; 0 after conversion picks cohesive defaults over granular ones.
        ''' TempM shifts stiffness and scales deviations, and DoRound rounds the stored soil values.
        ''' </summary>
        Public Sub GenerateSoilsFromCPT(ByRef MyB() As ModBorings.Boring, ByRef MyS() As MODsoils.Soil,
                                        ByRef MyCPT() As CPTlog, ByRef Istart As Integer, ByRef Nfinish As Integer,
                                        ByRef H_EL As Double, ByRef DoRound As Boolean, ByRef TempM As Double)
            Dim i As Integer, j As Integer
            Dim n1 As Integer, n2 As Integer
            Dim jj As Integer
            Dim g2, k As Integer
            Dim Units As UnitConversion
            Dim kf As Integer = 1000
            ' Default converter. The loop below replaces it for each log according to that log's
            ' Units.
            Units = DetermineUnitConvertor(UnitConvert(1), UnitConvert(GeneralInfo.UnitSystem - 1))
            For g2 = Istart To Nfinish
                ' Example: MyS upper bound 4 (five soils) and a log with three samples (n2 = 2)
                ' give j = 7. The new soils go at indexes 5, 6 and 7.
                n2 = MyCPT(g2).Samples.GetUpperBound(0)
                n1 = MyS.GetUpperBound(0)
                j = n1 + n2 + 1
                ReDim Preserve MyS(j)
                ' Logs marked "SI" convert from UnitConvert(1) with factor kf 1000. Any other
                ' Units value converts from UnitConvert(0) with kf 2. kf multiplies Eoed, E, Eur,
                ' Eu and qC.
                If MyCPT(g2).Units = "SI" Then
                    kf = 1000
                    Units = DetermineUnitConvertor(UnitConvert(1), UnitConvert(GeneralInfo.UnitSystem - 1))
                Else
                    kf = 2
                    Units = DetermineUnitConvertor(UnitConvert(0), UnitConvert(GeneralInfo.UnitSystem - 1))
                End If
                For i = 0 To n2
                    jj = n1 + i + 1
                    ' Example name: "CPT 3: 0" for the first sample of log 3.
                    MyS(jj).Name = "CPT " & CStr(g2) & ": " & CStr(i)
                    Try
                        ' GetSystemColor is indexed by the soil's position. If it throws, the soil
                        ' falls back to Khaki.
                        MyS(jj).Color = GetSystemColor(jj)
                    Catch ex As Exception
                        MyS(jj).Color = Drawing.Color.Khaki
                    End Try
                    MyS(jj).gt = MyCPT(g2).Samples(i).MeanGamma * Units.g
                    MyS(jj).gd = MyCPT(g2).Samples(i).MeanGamma * Units.g
                    MyS(jj).FR = MyCPT(g2).Samples(i).MeanPhi
                    MyS(jj).Su = MyCPT(g2).Samples(i).MeanSu * Units.c
                    MyS(jj).Description = MyCPT(g2).Samples(i).SBTnDescription
                    ' Example: MeanEs 15, Units.S 1 and an SI log give Eoed = 15 * 1 * 1000 =
                    ' 15000.
                    MyS(jj).Eoed = MyCPT(g2).Samples(i).MeanEs * Units.S * kf
                    MyS(jj).Kx = MyCPT(g2).Samples(i).MeanKsbt * Units.D
                    MyS(jj).Kz = MyCPT(g2).Samples(i).MeanKsbt * Units.D
                    ' Tested on Su after unit conversion. Zero or a negative Su takes the granular
                    ' branch.
                    If MyS(jj).Su > 0.0 Then
                        'cohesive soils
                        MyS(jj).IsClay = True
                        MyS(jj).IsDrained = False
                        MyS(jj).IsRock = False
                        MyS(jj).IsSand = False
                        MyS(jj).IsSilt = False
                        MyS(jj).IsUndrained = True
                        MyS(jj).Bond = 50.0
                        MyS(jj).BondNails = 40.0
                        MyS(jj).c = 0.0
                        MyS(jj).Cc = 0.0
                        MyS(jj).Ch = 0.0
                        MyS(jj).Coefh = 0.0
                        MyS(jj).Coefv = 1.0
                        MyS(jj).Cr = 0.0
                        MyS(jj).Cv = 0.0
                        MyS(jj).e0 = 0.0
                        MyS(jj).e50 = 0.0
                        MyS(jj).f = 0.0
                        ' Cohesive soils get fixed FRcv and FRpeak of 28, while FR above keeps the
                        ' log's MeanPhi.
                        MyS(jj).FRcv = 28.0
                        MyS(jj).FRpeak = 28.0
                        MyS(jj).Ks_Nails = 0.0
                        MyS(jj).kur = 0.0
                        MyS(jj).Kwu = 0.0
                        MyS(jj).m = 1.0
                        MyS(jj).MinK = 0.0
                        MyS(jj).MinSh = 0.0
                        MyS(jj).Model = 0
                        MyS(jj).nHammer = 68.0
                        MyS(jj).nOCR = 0.5
                        MyS(jj).nSPT = MyCPT(g2).Samples(i).MeanN60
                        MyS(jj).Pa = 100.0
                        MyS(jj).PIindex = 0.0
                        MyS(jj).PL = 0.0
                        MyS(jj).Pref = 100.0
                        MyS(jj).qNK = 15.0
                        MyS(jj).SimpleClayType = 0
                        MyS(jj).SpringType = 0
                        MyS(jj).v = 0.45
                        MyS(jj).yAngle = 0.0
                    Else
                        'noncohesive soils
                        MyS(jj).IsClay = False
                        MyS(jj).IsDrained = True
                        MyS(jj).IsRock = False
                        MyS(jj).IsSand = True
                        MyS(jj).IsSilt = False
                        MyS(jj).IsUndrained = False
                        MyS(jj).Bond = 50.0
                        MyS(jj).BondNails = 40.0
                        MyS(jj).c = 0.0
                        MyS(jj).Cc = 0.0
                        MyS(jj).Ch = 0.0
                        MyS(jj).Coefh = 1.0
                        MyS(jj).Coefv = 0.0
                        MyS(jj).Cr = 0.0
                        MyS(jj).Cv = 0.0
                        MyS(jj).D50 = 0.0
                        MyS(jj).e0 = 0.0
                        MyS(jj).e50 = 0.0
                        MyS(jj).f = 0.0
                        ' Granular soils take FRcv and FRpeak straight from the log's MeanPhi.
                        MyS(jj).FRcv = MyCPT(g2).Samples(i).MeanPhi
                        MyS(jj).FRpeak = MyCPT(g2).Samples(i).MeanPhi
                        MyS(jj).Ks_Nails = 0.0
                        MyS(jj).kur = 0.0
                        MyS(jj).Kwu = 0.0
                        MyS(jj).m = 0.5
                        MyS(jj).MinK = 0.0
                        MyS(jj).MinSh = 0.0
                        MyS(jj).Model = 0
                        MyS(jj).nHammer = 68.0
                        MyS(jj).nOCR = 0.5
                        MyS(jj).nSPT = MyCPT(g2).Samples(i).MeanN60
                        MyS(jj).Pa = 100.0
                        MyS(jj).PIindex = 0.0
                        MyS(jj).PL = 0.0
                        MyS(jj).Pref = 100.0
                        MyS(jj).qNK = 15.0
                        MyS(jj).SimpleClayType = 0
                        MyS(jj).SpringType = 0
                        MyS(jj).v = 0.4
                        MyS(jj).yAngle = 0.0
                    End If
                    ' Set after the branch, so both soil kinds share these values.
                    MyS(jj).OCR = MyCPT(g2).Samples(i).MeanOCR
                    MyS(jj).DR = MyCPT(g2).Samples(i).MeanDr
                    MyS(jj).E = MyCPT(g2).Samples(i).MeanEs * Units.S * kf
                    ' Eur is three times the converted Es, computed before the TempM shift, which
                    ' only lowers E.
                    MyS(jj).Eur = MyCPT(g2).Samples(i).MeanEs * 3.0 * Units.S * kf
                    MyS(jj).N60 = MyCPT(g2).Samples(i).MeanN60
                    MyS(jj).Eu = MyCPT(g2).Samples(i).MeanEs * Units.S * kf
                    MyS(jj).qC = MyCPT(g2).Samples(i).MeanQt * Units.S * kf
                    MyS(jj).qS = MyCPT(g2).Samples(i).MeanFriction

                    ' Both branches compute the earth-pressure coefficients from the unrounded FR.
                    MyS(jj).KaCV = Rankine_Ka(MyS(jj).FR, False)
                    MyS(jj).KaP = Rankine_Ka(MyS(jj).FR, False)
                    MyS(jj).KpCV = Rankine_Kp(MyS(jj).FR, False)
                    MyS(jj).KpP = Rankine_Kp(MyS(jj).FR, False)
                    ' KoNC = 1 - sin(FR in degrees). Example: FR 30 gives 0.5.
                    MyS(jj).KoNC = 1.0 - Math.Sin(MyS(jj).FR * Math.PI / 180.0)
                    MyS(jj).UseInVariation = True

                    MyS(jj).VAR_C = True
                    MyS(jj).VAR_E = True
                    MyS(jj).VAR_FR = True
                    MyS(jj).VAR_K = True
                    MyS(jj).VAR_mE = True
                    MyS(jj).VAR_Rur = True
                    MyS(jj).VAR_Su = True

                    MyS(jj).vur = MyS(jj).v
                    MyS(jj).STD_Fr = MyCPT(g2).Samples(i).StdDevPhi
                    MyS(jj).STD_Su = MyCPT(g2).Samples(i).StdDevSu
                    MyS(jj).LIMmD_c = 3.0
                    MyS(jj).LIMmD_E = 3.0
                    MyS(jj).LIMmD_Fr = 3.0
                    MyS(jj).LIMmD_K = 3.0
                    MyS(jj).LIMmD_mE = 3.0
                    MyS(jj).LIMmD_Rur = 3.0
                    MyS(jj).LIMmD_Su = 3.0
                    MyS(jj).LIMmL_Rur = 3.0
                    MyS(jj).LIMmU_c = 3.0
                    MyS(jj).LIMmU_E = 3.0
                    MyS(jj).LIMmU_Fr = 3.0
                    MyS(jj).LIMmU_K = 3.0
                    MyS(jj).LIMmU_mE = 3.0
                    MyS(jj).LIMmU_Rur = 3.0
                    MyS(jj).LIMmU_Su = 3.0
                    MyS(jj).kReese = 3
                    MyS(jj).STD_c = 0.0
                    MyS(jj).STD_E = MyCPT(g2).Samples(i).StdDevEs
                    MyS(jj).STD_K = 0.0
                    MyS(jj).STD_Rur = 0.0
                    MyS(jj).STD_mE = 0.0
                    MyS(jj).SVeff = 100.0
                    MyS(jj).SVtot = 100.0
                    MyS(jj).Use_Percentages = True
                    MyS(jj).UseParatieResistance = False
                    ' TempM moves E down by TempM standard deviations and scales STD_Su and STD_Fr
                    ' by (1 - TempM). STD_E holds the log's StdDevEs, converted here as E is.
                    ' Example: E 10000, STD_E 2, Units.S 1, kf 1000, TempM 1 give 8000; STD_Su 5
                    ' with TempM 0.5 gives 2.5. TempM 0 leaves all three unchanged.
                    MyS(jj).E = MyS(jj).E - TempM * MyS(jj).STD_E * Units.S * kf
                    MyS(jj).STD_Su = MyS(jj).STD_Su - TempM * MyS(jj).STD_Su
                    MyS(jj).STD_Fr = MyS(jj).STD_Fr - TempM * MyS(jj).STD_Fr
                    ' Floors OCR at 1. Example: MeanOCR 0.8 is stored as 1.
                    MyS(jj).OCR = Math.Max(MyS(jj).OCR, 1.0)
                    If DoRound Then
                        MyS(jj).gt = Math.Round(MyS(jj).gt, 1)
                        MyS(jj).gd = Math.Round(MyS(jj).gd, 1)
                        MyS(jj).FR = Math.Round(MyS(jj).FR, 1)
                        MyS(jj).Su = Math.Round(MyS(jj).Su, 1)
                        MyS(jj).Eoed = Math.Round(MyS(jj).Eoed, 0)
                        MyS(jj).Kx = Math.Round(MyS(jj).Kx, 3)
                        MyS(jj).Kz = Math.Round(MyS(jj).Kz, 3)
                        MyS(jj).nSPT = Math.Round(MyS(jj).nSPT, 0)
                        MyS(jj).OCR = Math.Round(MyS(jj).OCR, 3)
                        MyS(jj).DR = Math.Round(MyS(jj).DR, 1)
                        MyS(jj).E = Math.Round(MyS(jj).E, 0)
                        MyS(jj).Eur = Math.Round(MyS(jj).Eur, 0)
                        MyS(jj).N60 = Math.Round(MyS(jj).N60, 0)
                        MyS(jj).Eu = Math.Round(MyS(jj).Eu, 0)
                        ' qC and qS are reassigned unrounded, the same values set before the
                        ' branch.
                        MyS(jj).qC = MyCPT(g2).Samples(i).MeanQt * Units.S * kf
                        MyS(jj).qS = MyCPT(g2).Samples(i).MeanFriction
                        MyS(jj).KaCV = Math.Round(MyS(jj).KaCV, 3)
                        MyS(jj).KaP = Math.Round(MyS(jj).KaP, 3)
                        MyS(jj).KpCV = Math.Round(MyS(jj).KpCV, 3)
                        MyS(jj).KpP = Math.Round(MyS(jj).KpP, 3)
                        MyS(jj).KoNC = Math.Round(MyS(jj).KoNC, 3)
                        MyS(jj).STD_Fr = Math.Round(MyS(jj).STD_Fr, 1)
                        MyS(jj).STD_Su = Math.Round(MyS(jj).STD_Su, 1)
                        MyS(jj).STD_E = Math.Round(MyS(jj).STD_E, 0)
                        MyS(jj).OCR = Math.Max(MyS(jj).OCR, 1.0)
                    End If
                Next i
                Dim ng As Double, ig As Double
                ' The new boring goes one past the current upper bound of Borings, and MyB is
                ' grown to that index.
                ng = Borings.GetUpperBound(0)
                ig = ng + 1
                ' k = n2 + 1 gives each layer array indexes 0 to n2 + 1. Layers are filled from 1,
                ' and index 0 is copied from index 1 after the loop.
                k = n2 + 1
                ReDim Preserve MyB(CInt(ig))
                'dimension
                ReDim Preserve MyB(CInt(ig)).Layers(k)
                ReDim Preserve MyB(CInt(ig)).LayerName(k)
                ReDim Preserve MyB(CInt(ig)).EL(k)
                ReDim Preserve MyB(CInt(ig)).Ko(k)
                ReDim Preserve MyB(CInt(ig)).OCR(k)
                'get data
                For i = 0 To n2
                    MyB(CInt(ig)).Layers(i + 1) = i + n1 + 1
                    MyB(CInt(ig)).LayerName(i + 1) = MyS(i + n1 + 1).Name
                    ' Elevation of the layer top. Example: H_EL 100, StartDepth 2.5 and Units.L 1
                    ' give 97.5.
                    MyB(CInt(ig)).EL(i + 1) = Math.Round(H_EL - MyCPT(g2).Samples(i).StartDepth * Units.L, 3)
                    MyB(CInt(ig)).Ko(i + 1) = Math.Round(MyS(i + n1 + 1).KoNC, 3)
                    MyB(CInt(ig)).OCR(i + 1) = Math.Round(MyS(i + n1 + 1).OCR, 3)
                    ' Nlayers equals n2 + 1, the number of samples. After the loop, X holds the
                    ' last value written, n2 + 1.
                    MyB(CInt(ig)).Nlayers = MyB(CInt(ig)).Layers.GetUpperBound(0)
                    MyB(CInt(ig)).X = i + 1
                Next i
                MyB(CInt(ig)).Y = 0.0
                MyB(CInt(ig)).Layers(0) = MyB(CInt(ig)).Layers(1)
                MyB(CInt(ig)).EL(0) = MyB(CInt(ig)).EL(1)
                MyB(CInt(ig)).Name = "CPTimport" & CStr(g2)
                MyB(CInt(ig)).Z = H_EL
            Next g2
        End Sub

    End Class

    ''' <summary>
    ''' One CPT log: header values plus an array of depth-interval samples. It also holds array
    ''' helpers that grow, deep-copy and delete log arrays passed by reference.
    ''' </summary>
    Public Class CPTlog
        Public Name As String
        Public Number_of_Samples As Integer
        Public Test_Depth As Double
        Public WaterDepth As Double
        Public Units As String
        Public Samples() As CPTlogPoint
        ''' <summary>
        ''' MyU 1 gives Units "SI", and any other value gives "EN". Copy and FromString later
        ''' overwrite it.
        ''' </summary>
        Public Sub New(ByVal MyU As Integer)
            If MyU = 1 Then
                Units = "SI"
            Else
                Units = "EN"
            End If
        End Sub

        ''' <summary>
        ''' Appends a deep copy of CPTtoAdd to C. A Nothing array becomes a one-element array, and
        ''' later changes to CPTtoAdd do not reach the stored copy.
        ''' </summary>
        Sub AddCPTlog(ByRef C() As CPTlog, ByRef CPTtoAdd As CPTlog)
            Dim n As Integer
            If C Is Nothing Then
                n = -1
            Else
                n = C.GetUpperBound(0)
            End If
            n = n + 1
            ReDim Preserve C(n)
            C(n) = New CPTlog(0)
            Copy(CPTtoAdd, C(n))
        End Sub

        ''' <summary>
        ''' Appends each log of CPTtoAdd in order. A Nothing source leaves C unchanged, and C itself
        ''' may start as Nothing.
        ''' </summary>
        Sub AddCPTlogs(ByRef C() As CPTlog, ByRef CPTtoAdd() As CPTlog)
            If CPTtoAdd Is Nothing Then Exit Sub
            Dim i, j As Integer
            j = CPTtoAdd.GetUpperBound(0)
            For i = 0 To j
                AddCPTlog(C, CPTtoAdd(i))
            Next i
        End Sub

        ''' <summary>
        ''' Copies C1's fields into the existing C2 object, whatever object calls it. C2 receives
        ''' its own Samples array and new points, so the two logs share no sample objects.
        ''' </summary>
        Sub Copy(ByVal C1 As CPTlog, ByRef C2 As CPTlog)
            C2.Name = C1.Name
            C2.Number_of_Samples = C1.Number_of_Samples
            C2.Test_Depth = C1.Test_Depth
            C2.Units = C1.Units
            C2.WaterDepth = C1.WaterDepth
            If C1.Samples Is Nothing Then
                C2.Samples = Nothing
            Else
                Dim i, l As Integer

                l = C1.Samples.GetUpperBound(0)
                ReDim C2.Samples(l)
                For i = 0 To l
                    C2.Samples(i) = New CPTlogPoint
                    C1.Samples(i).Copy(C1.Samples(i), C2.Samples(i))
                Next i
            End If
        End Sub

        ''' <summary>
        ''' Writes a header line (Name, count, Test_Depth, WaterDepth and Units separated by D),
        ''' then a line with the samples' upper bound, then one line per sample. An empty Name is
        ''' stored back as a space and empty Units as "SI", which changes this object. FromString
        ''' reads the same order.
        ''' </summary>
        Function ToString(ByRef D As String, ByRef MyVER As Double) As String
            Dim S, S2 As String
            Dim i, j As Integer
            If Name = "" Then Name = " "
            S = S & Name & D
            S = S & CStr(Number_of_Samples) & D
            S = S & CStr(Test_Depth) & D
            S = S & CStr(WaterDepth) & D
            If Units = "" Then Units = "SI"
            S = S & Units & vbCrLf
            If Samples Is Nothing Then
                j = -1
            Else
                j = Samples.GetUpperBound(0)
            End If
            S = S & CStr(j) & vbCrLf
            If j >= 0 Then
                For i = 0 To j
                    S2 = Samples(i).ToString(D, MyVER)
                    S = S & S2
                Next i
            End If
            Return S
        End Function

        ''' <summary>
        ''' Reads the layout ToString writes, advancing nST. Units and the sample upper bound are
        ''' read up to a carriage return, not D. When the bound is -1, Samples is left as it was,
        ''' which is Nothing for the fresh logs CPTFromString creates.
        ''' </summary>
        Function FromString(ByRef e1 As String, ByRef nST As Integer, ByRef D As String,
                            ByRef MyVER As Double)
            Dim i, j As Integer, S As Double
            Name = GetTextToCharNew(e1, nST, D)
            Number_of_Samples = GetTextToCharNew(e1, nST, D)
            Test_Depth = GetTextToCharNew(e1, nST, D)
            WaterDepth = GetTextToCharNew(e1, nST, D)
            Units = GetTextToCharNew(e1, nST, ControlChars.Cr)
            j = GetTextToCharNew(e1, nST, ControlChars.Cr)
            If j >= 0 Then
                ReDim Samples(j)
                For i = 0 To j
                    Samples(i) = New CPTlogPoint
                    Samples(i).FromString(e1, nST, D, MyVER)
                Next i
            End If
        End Function
        ''' <summary>
        ''' Fills a 32-row table with one column per sample, S(field, sample). The row order differs
        ''' from ToString and matches CreateCPTTableSample.
        ''' </summary>
        Function CreateCPTTable(ByRef S(,) As String)
            Dim j, i As Integer
            j = Samples.GetUpperBound(0)
            ReDim S(31, j)
            For i = 0 To j
                S(0, i) = CStr(Samples(i).StartDepth)
                S(1, i) = CStr(Samples(i).EndDepth)
                S(2, i) = Samples(i).Color
                S(3, i) = CStr(Samples(i).MeanQt)
                S(4, i) = CStr(Samples(i).MeanFriction)
                S(5, i) = CStr(Samples(i).MeanPhi)
                S(6, i) = CStr(Samples(i).MeanSu)
                S(7, i) = CStr(Samples(i).MeanGamma)
                S(8, i) = CStr(Samples(i).MeanOCR)
                S(9, i) = CStr(Samples(i).MeanEs)
                S(10, i) = CStr(Samples(i).MeanDr)
                S(11, i) = CStr(Samples(i).MeanN60)
                S(12, i) = CStr(Samples(i).MeanIc)
                S(13, i) = CStr(Samples(i).MeanG0)
                S(14, i) = CStr(Samples(i).MeanKsbt)
                S(15, i) = CStr(Samples(i).MeanSuRatio)
                S(16, i) = CStr(Samples(i).MeanM)
                S(17, i) = Samples(i).SBTnDescription
                S(18, i) = CStr(Samples(i).SBTn)
                S(19, i) = CStr(Samples(i).StdDevSu)
                S(20, i) = CStr(Samples(i).StdDevPhi)
                S(21, i) = CStr(Samples(i).StdDevDr)
                S(22, i) = CStr(Samples(i).StdDevQt)
                S(23, i) = CStr(Samples(i).StdDevOCR)
                S(24, i) = CStr(Samples(i).StdDevN60)
                S(25, i) = CStr(Samples(i).StdDevM)
                S(26, i) = CStr(Samples(i).StdDevKsbt)
                S(27, i) = CStr(Samples(i).StdDevGamma)
                S(28, i) = CStr(Samples(i).StdDevFriction)
                S(29, i) = CStr(Samples(i).StdDevG0)
                S(30, i) = CStr(Samples(i).StdDevSuRatio)
                S(31, i) = CStr(Samples(i).StdDevEs)
            Next i
        End Function
        ''' <summary>
        ''' Fills 32 strings for sample j in the same row order as CreateCPTTable. By default values
        ''' are rounded to 7 places. With DoRound, depths and gamma get 2 places, stress-like values
        ''' get GeneralInfo.RoundF places and most others get 3. MeanPhi stays at 7, and Color,
        ''' MeanIc and SBTn are never rounded. Example: StartDepth 1.23456 shows "1.23" with
        ''' DoRound.
        ''' </summary>
        Function CreateCPTTableSample(ByRef S() As String, ByRef j As Integer, ByRef DoRound As Boolean)
            Dim NrCC As Integer = 7
            Dim NrCC2 As Integer = 7
            Dim NrCC5 As Integer = 7
            Dim NrCC4 As Integer = 7
            Dim NrCC3 As Integer = 7
            Dim NrCC1 As Integer = 7
            ReDim S(31)
            S(0) = CStr(Math.Round(Samples(j).StartDepth, NrCC))
            S(1) = CStr(Math.Round(Samples(j).EndDepth, NrCC))
            S(2) = CStr(Samples(j).Color)
            S(3) = CStr(Math.Round(Samples(j).MeanQt, NrCC5))
            S(4) = CStr(Math.Round(Samples(j).MeanFriction, NrCC2))
            S(5) = CStr(Math.Round(Samples(j).MeanPhi, NrCC1))
            S(6) = CStr(Math.Round(Samples(j).MeanSu, NrCC2))
            S(7) = CStr(Math.Round(Samples(j).MeanGamma, NrCC3))
            S(8) = CStr(Math.Round(Samples(j).MeanOCR, NrCC5))
            S(9) = CStr(Math.Round(Samples(j).MeanEs, NrCC5))
            S(10) = CStr(Math.Round(Samples(j).MeanDr, 7))
            S(11) = CStr(Math.Round(Samples(j).MeanN60, 7))
            S(12) = CStr(Samples(j).MeanIc)
            S(13) = CStr(Math.Round(Samples(j).MeanG0, 7))
            S(14) = CStr(Math.Round(Samples(j).MeanKsbt, NrCC4))
            S(15) = CStr(Math.Round(Samples(j).MeanSuRatio, 7))
            S(16) = CStr(Math.Round(Samples(j).MeanM, 7))
            S(17) = Samples(j).SBTnDescription
            S(18) = CStr(Samples(j).SBTn)
            S(19) = CStr(Math.Round(Samples(j).StdDevSu, NrCC2))
            S(20) = CStr(Math.Round(Samples(j).StdDevPhi, NrCC1))
            S(21) = CStr(Math.Round(Samples(j).StdDevDr, 7))
            S(22) = CStr(Math.Round(Samples(j).StdDevQt, NrCC5))
            S(23) = CStr(Math.Round(Samples(j).StdDevOCR, 7))
            S(24) = CStr(Math.Round(Samples(j).StdDevN60, 7))
            S(25) = CStr(Math.Round(Samples(j).StdDevM, 7))
            S(26) = CStr(Math.Round(Samples(j).StdDevKsbt, NrCC4))
            S(27) = CStr(Math.Round(Samples(j).StdDevGamma, NrCC3))
            S(28) = CStr(Math.Round(Samples(j).StdDevFriction, NrCC2))
            S(29) = CStr(Math.Round(Samples(j).StdDevG0, 7))
            S(30) = CStr(Math.Round(Samples(j).StdDevSuRatio, 7))
            S(31) = CStr(Math.Round(Samples(j).StdDevEs, NrCC5))
            If DoRound Then
                S(0) = CStr(Math.Round(Samples(j).StartDepth, 2))
                S(1) = CStr(Math.Round(Samples(j).EndDepth, 2))
                S(2) = CStr(Samples(j).Color)
                S(3) = CStr(Math.Round(Samples(j).MeanQt, GeneralInfo.RoundF))
                S(4) = CStr(Math.Round(Samples(j).MeanFriction, GeneralInfo.RoundF))
                S(5) = CStr(Math.Round(Samples(j).MeanPhi, NrCC1))
                S(6) = CStr(Math.Round(Samples(j).MeanSu, GeneralInfo.RoundF))
                S(7) = CStr(Math.Round(Samples(j).MeanGamma, 2))
                S(8) = CStr(Math.Round(Samples(j).MeanOCR, GeneralInfo.RoundF))
                S(9) = CStr(Math.Round(Samples(j).MeanEs, GeneralInfo.RoundF))
                S(10) = CStr(Math.Round(Samples(j).MeanDr, 3))
                S(11) = CStr(Math.Round(Samples(j).MeanN60, 3))
                S(12) = CStr(Samples(j).MeanIc)
                S(13) = CStr(Math.Round(Samples(j).MeanG0, 3))
                S(14) = CStr(Math.Round(Samples(j).MeanKsbt, 3))
                S(15) = CStr(Math.Round(Samples(j).MeanSuRatio, 3))
                S(16) = CStr(Math.Round(Samples(j).MeanM, 3))
                S(17) = Samples(j).SBTnDescription
                S(18) = CStr(Samples(j).SBTn)
                S(19) = CStr(Math.Round(Samples(j).StdDevSu, GeneralInfo.RoundF))
                S(20) = CStr(Math.Round(Samples(j).StdDevPhi, 3))
                S(21) = CStr(Math.Round(Samples(j).StdDevDr, 3))
                S(22) = CStr(Math.Round(Samples(j).StdDevQt, GeneralInfo.RoundF))
                S(23) = CStr(Math.Round(Samples(j).StdDevOCR, 3))
                S(24) = CStr(Math.Round(Samples(j).StdDevN60, 3))
                S(25) = CStr(Math.Round(Samples(j).StdDevM, 3))
                S(26) = CStr(Math.Round(Samples(j).StdDevKsbt, 3))
                S(27) = CStr(Math.Round(Samples(j).StdDevGamma, 2))
                S(28) = CStr(Math.Round(Samples(j).StdDevFriction, GeneralInfo.RoundF))
                S(29) = CStr(Math.Round(Samples(j).StdDevG0, 3))
                S(30) = CStr(Math.Round(Samples(j).StdDevSuRatio, 3))
                S(31) = CStr(Math.Round(Samples(j).StdDevEs, GeneralInfo.RoundF))
            End If
        End Function
        ''' <summary>
        ''' Replaces C2 with a deep copy of C1, or with Nothing when C1 is Nothing. Any exception is
        ''' swallowed, which can leave C2 only partly filled.
        ''' </summary>
        Sub copyCPTlogs(ByRef C1() As CPTlog, ByRef C2() As CPTlog)
            Try
                If C1 Is Nothing Then
                    C2 = Nothing
                Else
                    Dim i, j As Integer
                    j = C1.GetUpperBound(0)
                    ReDim C2(j)
                    For i = 0 To j
                        C2(i) = New CPTlog(1)
                        C1(i).Copy(C1(i), C2(i))
                    Next i
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Removes entry n by copying each later log's fields one slot down, then shrinking the
        ''' array. Example: four logs (j = 3) and n = 1 copy 2 into 1 and 3 into 2, then keep
        ''' indexes 0 to 2. With a single log, the array becomes Nothing whatever n is.
        ''' </summary>
        Sub DeleteCPTlog(ByRef n As Integer, ByRef C1() As CPTlog)
            Dim i As Integer
            Dim j As Integer

            j = C1.GetUpperBound(0)
            If j = 0 Then
                C1 = Nothing
            Else
                For i = n To j - 1
                    Copy(C1(i + 1), C1(i))
                Next i
                ReDim Preserve C1(j - 1)
            End If
        End Sub
    End Class

    ''' <summary>
    ''' One depth interval of a log: start and end depth, colour, soil-type class and description,
    ''' and a mean and standard deviation for each measured or derived quantity.
    ''' </summary>
    Public Class CPTlogPoint
        Public StartDepth As Double
        Public EndDepth As Double
        Public Color As Integer
        Public MeanQt As Double
        Public StdDevQt As Double
        Public MeanFriction As Double
        Public StdDevFriction As Double
        Public MeanIc As Double
        Public SBTn As Integer
        Public SBTnDescription As String
        Public MeanKsbt As Double
        Public StdDevKsbt As Double
        Public MeanN60 As Double
        Public StdDevN60 As Double
        Public MeanEs As Double
        Public StdDevEs As Double
        Public MeanDr As Double
        Public StdDevDr As Double
        Public MeanPhi As Double
        Public StdDevPhi As Double
        Public MeanM As Double
        Public StdDevM As Double
        Public MeanG0 As Double
        Public StdDevG0 As Double
        Public MeanSu As Double
        Public StdDevSu As Double
        Public MeanSuRatio As Double
        Public StdDevSuRatio As Double
        Public MeanOCR As Double
        Public StdDevOCR As Double
        Public MeanGamma As Double
        Public StdDevGamma As Double

        ''' <summary>
        ''' Copies every field from C1 into the existing C2, whatever object calls it.
        ''' </summary>
        Sub Copy(ByVal C1 As CPTlogPoint, ByRef C2 As CPTlogPoint)
            C2.StartDepth = C1.StartDepth
            C2.EndDepth = C1.EndDepth
            C2.Color = C1.Color
            C2.MeanQt = C1.MeanQt
            C2.MeanFriction = C1.MeanFriction
            C2.StdDevQt = C1.StdDevQt
            C2.StdDevFriction = C1.StdDevFriction
            C2.MeanIc = C1.MeanIc
            C2.SBTn = C1.SBTn
            C2.SBTnDescription = C1.SBTnDescription
            C2.MeanKsbt = C1.MeanKsbt
            C2.StdDevKsbt = C1.StdDevKsbt
            C2.MeanN60 = C1.MeanN60
            C2.StdDevN60 = C1.StdDevN60
            C2.MeanEs = C1.MeanEs
            C2.StdDevEs = C1.StdDevEs
            C2.MeanDr = C1.MeanDr
            C2.StdDevDr = C1.StdDevDr
            C2.MeanPhi = C1.MeanPhi
            C2.StdDevPhi = C1.StdDevPhi
            C2.MeanM = C1.MeanM
            C2.StdDevM = C1.StdDevM
            C2.MeanG0 = C1.MeanG0
            C2.StdDevG0 = C1.StdDevG0
            C2.MeanSu = C1.MeanSu
            C2.StdDevSu = C1.StdDevSu
            C2.MeanSuRatio = C1.MeanSuRatio
            C2.StdDevSuRatio = C1.StdDevSuRatio
            C2.MeanOCR = C1.MeanOCR
            C2.StdDevOCR = C1.StdDevOCR
            C2.MeanGamma = C1.MeanGamma
            C2.StdDevGamma = C1.StdDevGamma
        End Sub

        ''' <summary>
        ''' Writes the 32 fields on one line, separated by D and ended with CRLF, in the order
        ''' FromString reads them. StartDepth comes after SBTnDescription. An empty description is
        ''' stored back as a space.
        ''' </summary>
        Function ToString(ByRef D As String, ByRef MyVER As Double) As String
            Dim S As String

            S = S & CStr(EndDepth) & D
            S = S & CStr(Color) & D
            S = S & CStr(MeanDr) & D
            S = S & CStr(MeanEs) & D
            S = S & CStr(MeanFriction) & D
            S = S & CStr(MeanG0) & D
            S = S & CStr(MeanGamma) & D
            S = S & CStr(MeanIc) & D
            S = S & CStr(MeanKsbt) & D
            S = S & CStr(MeanM) & D
            S = S & CStr(MeanN60) & D
            S = S & CStr(MeanOCR) & D
            S = S & CStr(MeanPhi) & D
            S = S & CStr(MeanQt) & D
            S = S & CStr(MeanSu) & D
            S = S & CStr(MeanSuRatio) & D
            S = S & CStr(SBTn) & D
            If SBTnDescription = "" Then SBTnDescription = " "
            S = S & SBTnDescription & D
            S = S & CStr(StartDepth) & D
            S = S & CStr(StdDevDr) & D
            S = S & CStr(StdDevEs) & D
            S = S & CStr(StdDevFriction) & D
            S = S & CStr(StdDevG0) & D
            S = S & CStr(StdDevGamma) & D
            S = S & CStr(StdDevKsbt) & D
            S = S & CStr(StdDevM) & D
            S = S & CStr(StdDevN60) & D
            S = S & CStr(StdDevOCR) & D
            S = S & CStr(StdDevPhi) & D
            S = S & CStr(StdDevQt) & D
            S = S & CStr(StdDevSu) & D
            S = S & CStr(StdDevSuRatio) & vbCrLf

            Return S
        End Function
        ''' <summary>
        ''' Reads the 32 fields in ToString's order, advancing nST, with implicit conversion to each
        ''' field's type. The last field is read up to a carriage return.
        ''' </summary>
        Function FromString(ByRef e1 As String, ByRef nST As Integer, ByRef D As String,
                            ByRef MyVER As Double)
            EndDepth = GetTextToCharNew(e1, nST, D)
            Color = GetTextToCharNew(e1, nST, D)
            MeanDr = GetTextToCharNew(e1, nST, D)
            MeanEs = GetTextToCharNew(e1, nST, D)
            MeanFriction = GetTextToCharNew(e1, nST, D)
            MeanG0 = GetTextToCharNew(e1, nST, D)
            MeanGamma = GetTextToCharNew(e1, nST, D)
            MeanIc = GetTextToCharNew(e1, nST, D)
            MeanKsbt = GetTextToCharNew(e1, nST, D)
            MeanM = GetTextToCharNew(e1, nST, D)
            MeanN60 = GetTextToCharNew(e1, nST, D)
            MeanOCR = GetTextToCharNew(e1, nST, D)
            MeanPhi = GetTextToCharNew(e1, nST, D)
            MeanQt = GetTextToCharNew(e1, nST, D)
            MeanSu = GetTextToCharNew(e1, nST, D)
            MeanSuRatio = GetTextToCharNew(e1, nST, D)
            SBTn = GetTextToCharNew(e1, nST, D)
            SBTnDescription = GetTextToCharNew(e1, nST, D)
            StartDepth = GetTextToCharNew(e1, nST, D)
            StdDevDr = GetTextToCharNew(e1, nST, D)
            StdDevEs = GetTextToCharNew(e1, nST, D)
            StdDevFriction = GetTextToCharNew(e1, nST, D)
            StdDevG0 = GetTextToCharNew(e1, nST, D)
            StdDevGamma = GetTextToCharNew(e1, nST, D)
            StdDevKsbt = GetTextToCharNew(e1, nST, D)
            StdDevM = GetTextToCharNew(e1, nST, D)
            StdDevN60 = GetTextToCharNew(e1, nST, D)
            StdDevOCR = GetTextToCharNew(e1, nST, D)
            StdDevPhi = GetTextToCharNew(e1, nST, D)
            StdDevQt = GetTextToCharNew(e1, nST, D)
            StdDevSu = GetTextToCharNew(e1, nST, D)
            StdDevSuRatio = GetTextToCharNew(e1, nST, ControlChars.Cr)
        End Function
    End Class
End Module
