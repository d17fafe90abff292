' Reads and writes soil-change records as delimited text, rescales their values between unit
' systems, and decides for a stage and side whether a soil change sets the BST/BSH state. It also
' sets PARATIE_FOLDER from a setup file, pulls the message block out of Paratie output or journal
' text while setting each design stage's calculated flags, and builds "weak material" command text
' for the material changes active in a stage. SoilChange_ToString and String_ToSoilChange use the
' same field order, and the parser moves a shared cursor n so that consecutive records can be read
' from one string. Most routines catch exceptions silently and fall back to defaults.
Partial Module MOD_PARATIE
    ' Soil Change Functions (for current Paratie method)
    Public Function RETURN_SOilChangeUND(ByRef SL() As SOIL_CHANGE, ByRef nSL As Integer, ByRef MyN As Integer, ByRef MyVAL As Boolean, ByRef DR_SIDE As Integer) As Boolean
        'Inputs:
        'SL= input soil changes matrix
        'nSL= current soil number (index)
        'MyN = nstage
        'MyVAL= BST on output
        'DR_SIDE= item in matrix to change....left side=1, Right side=2....if undrained, apply both.
        Dim i As Integer
        ' The result stays False and MyVAL is left untouched unless a matching record is found. An
        ' empty array skips the loop, and an unallocated one throws inside the Try, so both return
        ' False.
        RETURN_SOilChangeUND = False
        Try
            For i = 0 To SL.GetUpperBound(0)
                If SL(i).Soil_Index = nSL Then
                    ' The active range is inclusive at both ends: nACT=2 and nFIN=4 cover stages
                    ' 2, 3 and 4.
                    If SL(i).nACT <= MyN And SL(i).nFIN >= MyN Then
                        If SL(i).VAR = 11 Then  '==>BST
                            ' TYPE 0 applies to both sides; any other TYPE must equal DR_SIDE. The
                            ' first matching record in array order decides the result.
                            If DR_SIDE = SL(i).TYPE Or SL(i).TYPE = 0 Then  ' Left or Both 
                                MyVAL = False
                                RETURN_SOilChangeUND = True
                                Exit Function
                            End If
                        End If
                        If SL(i).VAR = 12 Then  '==>BSH
                            If DR_SIDE = SL(i).TYPE Or SL(i).TYPE = 0 Then  ' Left or Both 
                                MyVAL = True
                                RETURN_SOilChangeUND = True
                                Exit Function
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Function
#Region "Soil Change Functions"

    ''' <summary>
    ''' Writes one record as a single line ending in vbCrLf. Up to version 8.153 it has 6 fields;
    ''' later versions insert IsAppliedToLayer and nLayer before VAR. With DIVS=";", the record
    ''' 1,3,0,2.5,4,False,1,11 becomes "1;3;0;2.5;4;False;1;11".
    ''' </summary>
    Public Function SoilChange_ToString(ByRef SL As SOIL_CHANGE, ByVal DIVS As String, ByRef MyVER As Double) As String
        If MyVER <= 8.153 Then
            SoilChange_ToString = SoilChange_ToString & SL.nACT & DIVS & SL.nFIN & DIVS & SL.TYPE & DIVS & SL.VAL & DIVS & SL.Soil_Index & DIVS & SL.VAR & vbCrLf
        Else
            SoilChange_ToString = SoilChange_ToString & SL.nACT & DIVS & SL.nFIN & DIVS & SL.TYPE & DIVS & SL.VAL & DIVS & SL.Soil_Index & DIVS & SL.IsAppliedToLayer & DIVS & SL.nLayer & DIVS & SL.VAR & vbCrLf
        End If
    End Function
    ''' <summary>
    ''' n must point at the first character of a record. On return it points just past that record's
    ''' vbCrLf. Each step advances n by Buf.Length + 1, so DIVS is expected to be one character. A
    ''' missing separator makes IndexOf return -1 and Substring throw, and that exception reaches
    ''' the caller.
    ''' </summary>
    Public Sub String_ToSoilChange(ByRef SL As SOIL_CHANGE, ByRef e As String, ByRef n As Integer, ByRef DIVS As String, ByRef MyVER As Double)
        Dim eNew As Integer = e.IndexOf(DIVS, n)
        Dim Buf As String = e.Substring(n, eNew - n)
        SL.nACT = CInt(Buf)
        n = n + Buf.Length + 1
        '
        eNew = e.IndexOf(DIVS, n)
        Buf = e.Substring(n, eNew - n)
        SL.nFIN = CInt(Buf)
        n = n + Buf.Length + 1
        '
        eNew = e.IndexOf(DIVS, n)
        Buf = e.Substring(n, eNew - n)
        SL.TYPE = CInt(Buf)
        n = n + Buf.Length + 1
        '
        eNew = e.IndexOf(DIVS, n)
        Buf = e.Substring(n, eNew - n)
        SL.VAL = CDbl(Buf)
        n = n + Buf.Length + 1
        '
        eNew = e.IndexOf(DIVS, n)
        Buf = e.Substring(n, eNew - n)
        SL.Soil_Index = CInt(Buf)
        n = n + Buf.Length + 1
        '
        If MyVER >= 8.154 Then
            eNew = e.IndexOf(DIVS, n)
            Buf = e.Substring(n, eNew - n)
            SL.IsAppliedToLayer = CBool(Buf)
            n = n + Buf.Length + 1
            '
            eNew = e.IndexOf(DIVS, n)
            Buf = e.Substring(n, eNew - n)
            SL.nLayer = CInt(Buf)
            n = n + Buf.Length + 1
        Else
            SL.IsAppliedToLayer = False
            SL.nLayer = 1
        End If
        '
        eNew = e.IndexOf(vbCrLf, n)
        Buf = e.Substring(n, eNew - n)
        SL.VAR = CInt(Buf)
        n = n + Buf.Length + 2
    End Sub
    Public Sub ModifyUnits_SoilChange(ByRef S As SOIL_CHANGE, ByVal Utemp As UnitConversion, ByVal DoRound As Boolean)
        Dim CoeffV As Double
        ' The factor depends on the kind of value in VAR. VAR 4 to 7, 11 and 12 keep their value.
        ' A VAR outside 0 to 13 leaves CoeffV at 0, so VAL becomes 0.
        Select Case S.VAR
            Case 0
                CoeffV = Utemp.g
            Case 1
                CoeffV = Utemp.g
            Case 2
                CoeffV = Utemp.g
            Case 3
                CoeffV = Utemp.S
            Case 4
                CoeffV = 1
            Case 5
                CoeffV = 1
            Case 6
                CoeffV = 1
            Case 7
                CoeffV = 1
            Case 8
                CoeffV = Utemp.S
            Case 9
                CoeffV = Utemp.S
            Case 10
                ' For example, S=2 and L=4 give a factor of 0.5, so VAL 10 becomes 5.
                CoeffV = Utemp.S / Utemp.L  'SU/S
            Case 11
                CoeffV = 1 'BST
            Case 12
                CoeffV = 1 'BSH
            Case 13
                CoeffV = Utemp.L 'ksoil =AK
        End Select
        S.VAL *= CoeffV
        If DoRound Then S.VAL = Math.Round(S.VAL, 6)
    End Sub
#End Region '  End of Soil Change Functions 

#Region "Open Paratie Default Directory"
    ''' <summary>
    ''' Reads ParatieFiles\paratiefolder.txt under ParentDirectory. If its first line is True,
    ''' PARATIE_FOLDER becomes the ParatieFiles folder itself; if False, the second line is used as
    ''' the folder. Any read or parse failure leaves PARATIE_FOLDER unchanged.
    ''' </summary>
    Public Sub OpenDefault_PARATIElocation()
        '
        Try
            ' File number 100 is closed first, so that FileOpen does not fail when a previous call
            ' left it open.
            FileClose(100)
        Catch ex As Exception
        End Try
        Try
            'open setup file
            Dim InFilePa As String = ParentDirectory
            Dim InFilePaD As String = InFilePa & "ParatieFiles\"
            InFilePa = InFilePa & "ParatieFiles\" & "paratiefolder.txt"
            FileOpen(100, InFilePa, OpenMode.Input)
            Dim OutText As String
            Dim Inline As String
            Do Until EOF(100)
                Inline = LineInput(100)
                ' Every line is re-terminated with vbCrLf, so the search for the second line's end
                ' still succeeds when it is the last line of the file.
                OutText = OutText & Inline & vbCrLf
            Loop
            '
            Dim eNew As Integer = OutText.IndexOf(vbCrLf, 0)
            Dim Buf As String = OutText.Substring(0, eNew)
            Dim b1 As Boolean = CBool(Buf)
            If b1 = False Then 'write default folder
                Dim nB As Integer = eNew + 2
                eNew = OutText.IndexOf(vbCrLf, nB)
                Buf = OutText.Substring(nB, eNew - nB)
                PARATIE_FOLDER = Buf
            Else
                PARATIE_FOLDER = InFilePaD
            End If
            '
        Catch ex As Exception
        End Try
        Try
            FileClose(100)
        Catch ex As Exception
        End Try
    End Sub 'End Sub to open default Project Directory
#End Region '  End of Paratie.DEF functions

    ''' <summary>
    ''' For .out files, the message is the text after the line holding the last form feed. For
    ''' journal files, it is built from one line per stage. When PassToDScalcStateB is set, the
    ''' per-stage answers also set SpringIsCalculated and IsCalculated on DS.
    ''' </summary>
    Public Function PARATIE_getOutFileMessages(ByRef MyFileToOpen As String, ByRef DS As DesignSection, ByRef PassToDScalcStateB As Boolean, ByRef IsJOUfileB As Boolean) As String
        Dim nEnd As Integer, OutText As String
        Dim nEnd0 As Integer
        Try
            OutText = FileToString(MyFileToOpen, 19)
            ' Empty text skips all parsing and leaves the stage flags untouched, so the fallback
            ' message is returned.
            If OutText = "" Then GoTo BuildMessage
            If IsJOUfileB = True Then
                OutText = OutText & vbCrLf
            Else
                nEnd = OutText.LastIndexOf(vbFormFeed)
                ' nEnd0 marks the end of the line holding the last form feed; for journal files it
                ' stays 0, so parsing starts at the top.
                nEnd = OutText.IndexOf(vbCrLf, nEnd + 1)
                nEnd0 = nEnd
                nEnd = nEnd + 2
                Dim nL As Integer = OutText.Length
                ' Subtracting 1 drops the final character of the text.
                PARATIE_getOutFileMessages = OutText.Substring(nEnd, nL - nEnd - 1) ' takes out last vbcrlf
            End If
        Catch ex As Exception
        End Try ' close OutMessageB
        If PassToDScalcStateB = True Then
            Dim ResponseB As Boolean = False
            Try
                'set line to where info starts
                Dim n1, n2 As Integer
                n1 = nEnd0
                ' The loop runs n2+1 times, skipping 15 line breaks in .out text and 9 in journal
                ' text to reach the first stage line.
                n2 = 14
                If IsJOUfileB = True Then n2 = 8
                Dim i As Integer = 0
                Do While i <= n2
                    nEnd = OutText.IndexOf(vbCrLf, n1)
                    n1 = nEnd + 1
                    i = i + 1
                Loop
                'initialize to false
                Dim n3 As Integer = DS.Stages.GetUpperBound(0) 'do for each stage
                ' All flags are cleared first. StagesR is indexed with the same indices as Stages,
                ' so it needs at least as many entries.
                For i = 0 To n3
                    DS.Stages(i).SpringIsCalculated = False
                    If DS.UseRightWall = True Then DS.StagesR(i).SpringIsCalculated = False
                Next
                'do for each stage
                Dim mybuf As String
                For ndsstage As Integer = 0 To n3
                    ' The answer is read from just after the first colon on the stage line.
                    nEnd = OutText.IndexOf(":", n1)
                    If ResponseB Then
                        mybuf = OutText.Substring(nEnd + 1, 2)
                    Else
                        mybuf = OutText.Substring(nEnd + 1, 3)
                    End If
                    ' These answers mean the model collapsed; the replaced text is not "YES", so
                    ' the stage is marked as not calculated.
                    If mybuf = " pa" Or mybuf = "  J" Then
                        mybuf = " Model collapses, please perform intergrity check"
                    End If
                    nEnd = OutText.IndexOf(vbCrLf, n1)
                    n1 = nEnd + 1
                    If ResponseB Then 'back calculation
                        If mybuf = "SI" Then
                            DS.Stages(ndsstage).SpringIsCalculated = True
                        Else
                            DS.Stages(ndsstage).SpringIsCalculated = False
                            DS.Stages(ndsstage).IsCalculated = False
                            If DS.UseRightWall = True Then DS.StagesR(ndsstage).IsCalculated = False
                        End If
                    Else    ' repond straight anyalsis 
                        ' "YES" sets only SpringIsCalculated and leaves IsCalculated as it was.
                        ' Any other answer clears both flags, and clears the right wall's
                        ' IsCalculated too.
                        If mybuf = "YES" Then
                            DS.Stages(ndsstage).SpringIsCalculated = True
                        Else
                            DS.Stages(ndsstage).SpringIsCalculated = False
                            DS.Stages(ndsstage).IsCalculated = False
                            If DS.UseRightWall = True Then DS.StagesR(ndsstage).IsCalculated = False
                        End If
                    End If
                    If DS.UseRightWall = True Then
                        DS.StagesR(ndsstage).SpringIsCalculated = DS.Stages(ndsstage).SpringIsCalculated
                    End If
                    If IsJOUfileB = True Then
                        ' For example, this adds "Paratie Analysis Stage 0 converged: YES".
                        PARATIE_getOutFileMessages = PARATIE_getOutFileMessages & "Paratie Analysis Stage " & CStr(ndsstage) & " converged: " & mybuf & vbCrLf
                    End If
                Next
            Catch ex As Exception
            End Try  ' close PassToDScalcStateB
        End If
BuildMessage:
        ' An exception part-way through keeps the stages already processed and the text already
        ' built.
        If PARATIE_getOutFileMessages = "" Then
            PARATIE_getOutFileMessages = "Paratie output data could not be retrieved." & vbCrLf
        Else
            PARATIE_getOutFileMessages = PARATIE_getOutFileMessages & vbCrLf
        End If
    End Function  'Function to put together front info in out or jou file

    ''' <summary>
    ''' Emits "weak material &lt;name&gt; &lt;value&gt;" for each MaterialChange whose ActStage
    ''' equals MyN. The value is Enew*ConvE as text: Enew=30000, ConvE=0.001 and MSS(2)="Clay" give
    ''' "weak material Clay 30". With no match, or after any exception, the result is Nothing and
    ''' partial text is discarded.
    ''' </summary>
    Public Function PAR_AddWeakMaterialCommand(ByRef MyN As Integer, ByRef MSS() As String, ByRef MCS() As String, ByRef MRS() As String, ByRef MUS() As String, ByVal MCHANGE() As MaterialChange, ByRef MyI As MODprojectInfo.ProjectInformation) As String
        '
        Dim i, mindex, nUB As Integer
        Dim BoolFound As Boolean = False ' to execute the "weak material " command or not
        Dim OUTTEXT As String, SOILvalue As String, MaterialName As String
        Try
            For i = 0 To MCHANGE.GetUpperBound(0)
                If MCHANGE(i).ActStage = MyN Then
                    mindex = MCHANGE(i).MatIndex
                    ' BoolFound is set before the index check, so the header is still emitted when
                    ' every matching index is out of range.
                    BoolFound = True
                    SOILvalue = CStr(MCHANGE(i).Enew * MyI.ConvE)
                    ' MatType selects which name list MatIndex refers to. An index beyond that
                    ' list's upper bound skips the record.
                    Select Case MCHANGE(i).MatType
                        Case 0 ' soil
                            nUB = MSS.GetUpperBound(0)
                            If mindex > nUB Then
                                Continue For
                            End If
                            MaterialName = MSS(mindex)
                        Case 1 ' Concrete
                            nUB = MCS.GetUpperBound(0)
                            If mindex > nUB Then
                                Continue For
                            End If
                            MaterialName = MCS(mindex)
                        Case 2 ' Rebar
                            nUB = MRS.GetUpperBound(0)
                            If mindex > nUB Then
                                Continue For
                            End If
                            MaterialName = MRS(mindex)
                        Case 3 ' User Defined 
                            nUB = MUS.GetUpperBound(0)
                            If mindex > nUB Then
                                Continue For
                            End If
                            MaterialName = MUS(mindex)
                    End Select
                    OUTTEXT = OUTTEXT & "weak material " & MaterialName & " " & SOILvalue & vbCrLf
                End If
            Next
        Catch ex As Exception
            BoolFound = False
        End Try
        If BoolFound = True Then
            ' The comment header goes before the commands, so it starts the stage's
            ' material-change block.
            MaterialName = "*Specify material changes for this stage" & vbCrLf
            OUTTEXT = MaterialName & OUTTEXT
            PAR_AddWeakMaterialCommand = OUTTEXT
        Else
        End If
    End Function  '*************End Function
End Module
