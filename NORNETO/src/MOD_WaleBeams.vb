' Saves, loads, edits, solves and draws the wale beams of a design section. Results go to a text
' stream: WriteWalebeamResults writes a count line and then one block per beam through
' WriteWalebeamResultsTable, and ReadwalebeamResults reads the same layout back line by line
' through ReadFileLineAndResetN, so the writer and reader must keep the same rows and the same
' number of cells per row. Input data takes a separate path: WalebeamsToString and
' WalebeamsFromString wrap one record per beam, made by WaleBeam.ToString and FromString. Each
' WaleBeam keeps per-stage arrays indexed by stage number; IsActive sets the stage count that
' every loop uses. SolveWaleBeams clears the results, computes the loads of each active stage,
' then the capacities, and then the envelopes.
Imports NORNETO.ModMain
Imports NORNETO.MODgraphs
Imports NORNETO.MODprojectInfo
Imports NORNETO.MODprojectInfo.GeneralInfo
Imports System.Math
Imports NORNETO.MOD_NewDrawingFunctions
Imports NORNETO.MOD_Wales

Module MOD_WaleBeams
    ''' <summary>
    ''' Appends one beam's result block to e. The block has a "* Walebeam" name line, the upper
    ''' stage index, the section type, a column-name row, a unit row, one row per stage, a marker
    ''' line and four summary rows. ReadWalebeamResultsTable reads these lines in this order, so
    ''' adding or moving a cell here needs the same change there. D separates the cells of a row,
    ''' and every row ends with vbCrLf.
    ''' </summary>
    Public Sub WriteWalebeamResultsTable(ByRef MyW As WaleBeam, ByRef Ds As DesignSection, ByRef e As String, ByRef MyVER As Double, ByRef D As String, ByRef Name As String, ByRef wls As WaleSection)
        Dim a As Integer, Temp As Integer
        ' Unit labels from GeneralInfo fill the unit row: V heads force columns, M heads moment
        ' columns, and "-" marks ratios that have no unit.
        Dim V As String = GeneralInfo.UnitF
        Dim M As String = GeneralInfo.UnitM
        Dim L As String = GeneralInfo.UnitD
        Dim S As String = GeneralInfo.UnitS
        Dim FL As String = GeneralInfo.UnitF & "/" & GeneralInfo.UnitL
        Dim LL As String = GeneralInfo.UnitL

        e = e & "* Walebeam " & MyW.Name & vbCrLf
        Try
            ' The stage count comes from IsActive. If IsActive is Nothing, GetUpperBound throws
            ' and the catch writes -1, which the reader takes to mean that the beam has no
            ' results.
            a = MyW.IsActive.GetUpperBound(0)
            If a < 0 OrElse MyW.Mxx Is Nothing OrElse MyW.Mxx.GetUpperBound(0) < a Then
                ' A beam with no stages or no results takes the catch path and is written as -1.
                Throw New Exception
            End If
            ' a is an upper index, not a count. A beam with stages 0 to 3 writes 3 here and then 4
            ' data rows.
            e = e & a & vbCrLf
            ' The section type picks the column layout, and the reader branches on this same
            ' value. A type other than 0 or 1 writes no header, unit or stage rows but still
            ' writes the summary rows. The reader likewise skips straight to the summary rows for
            ' such a type.
            e = e & wls.Type & vbCrLf
            Select Case wls.Type
                Case 0
                    'Steel
                    e = e & "Stage" & D
                    e = e & "Paxial" & D
                    e = e & "MspanXX" & D
                    e = e & "MsupXX" & D
                    e = e & "MspanYY" & D
                    e = e & "MsupYY" & D
                    e = e & "Vxx" & D
                    e = e & "Vyy" & D
                    e = e & "Pcap" & D
                    e = e & "Mxcap" & D
                    e = e & "Mycap" & D
                    e = e & "Stresscheck" & D
                    e = e & "StresscheckM" & D
                    e = e & "StresscheckV" & vbCrLf

                    e = e & V & D
                    e = e & M & D
                    e = e & M & D
                    e = e & M & D
                    e = e & M & D
                    e = e & V & D
                    e = e & V & D
                    e = e & V & D
                    e = e & M & D
                    e = e & M & D
                    e = e & "-" & D
                    e = e & "-" & D
                    e = e & "-" & vbCrLf
                    ' Each stage row starts with the stage number, which the reader reads and
                    ' discards. The support-moment columns come from MxLLsup and MyLLsup, and the
                    ' capacity columns from PULT, MxULT and MyULT.
                    For Temp = 0 To a
                        e = e & Temp & D
                        e = e & MyW.P(Temp) & D
                        e = e & MyW.Mxx(Temp) & D
                        e = e & MyW.MxLLsup(Temp) & D
                        e = e & MyW.Myy(Temp) & D
                        e = e & MyW.MyLLsup(Temp) & D
                        e = e & MyW.Vxx(Temp) & D
                        e = e & MyW.Vyy(Temp) & D


                        e = e & MyW.PULT(Temp) & D
                        e = e & MyW.MxULT(Temp) & D
                        e = e & MyW.MyULT(Temp) & D

                        ' The last cell ends with vbCrLf instead of D. The reader matches this by
                        ' reading the last cell of a row without the separator argument.
                        e = e & MyW.StressCheck(Temp) & D
                        e = e & MyW.StressCheckM(Temp) & D
                        e = e & MyW.StressCheckV(Temp) & vbCrLf

                    Next
                Case 1
                    'concrete
                    e = e & "Stage" & D
                    e = e & "Paxial" & D
                    e = e & "MspanXX" & D
                    e = e & "MsupXX" & D
                    e = e & "MspanYY" & D
                    e = e & "MsupYY" & D
                    e = e & "Vxx" & D
                    e = e & "Vyy" & D
                    e = e & "Pult,span" & D
                    e = e & "Pult,sup" & D
                    e = e & "MxBot,span" & D
                    e = e & "MxBot,sup" & D
                    e = e & "MxTop,span" & D
                    e = e & "MxTop,sup" & D

                    e = e & "Vcap,span" & D
                    e = e & "Vcap,sup" & D

                    e = e & "FS,span" & D
                    e = e & "FS,sup" & D

                    e = e & "Stresscheck" & D
                    e = e & "StresscheckM" & D
                    e = e & "StresscheckV" & vbCrLf

                    e = e & V & D
                    e = e & M & D
                    e = e & M & D
                    e = e & M & D
                    e = e & M & D
                    e = e & V & D
                    e = e & V & D
                    e = e & V & D
                    e = e & V & D


                    e = e & M & D
                    e = e & M & D
                    e = e & M & D
                    e = e & M & D

                    e = e & V & D
                    e = e & V & D

                    e = e & "-" & D
                    e = e & "-" & D

                    e = e & "-" & D
                    e = e & "-" & D

                    e = e & "-" & vbCrLf
                    For Temp = 0 To a
                        e = e & Temp & D
                        e = e & MyW.P(Temp) & D
                        e = e & MyW.Mxx(Temp) & D
                        e = e & MyW.MxLLsup(Temp) & D
                        e = e & MyW.Myy(Temp) & D
                        e = e & MyW.MyLLsup(Temp) & D
                        e = e & MyW.Vxx(Temp) & D
                        e = e & MyW.Vyy(Temp) & D


                        ' Each span/support pair takes its value from one array: PULT twice, MxALL
                        ' four times, VxULT twice and MyFS twice. The reader reads both cells of a
                        ' pair back into that same array, so only the cell count has to match.
                        e = e & MyW.PULT(Temp) & D
                        e = e & MyW.PULT(Temp) & D

                        e = e & MyW.MxALL(Temp) & D
                        e = e & MyW.MxALL(Temp) & D
                        e = e & MyW.MxALL(Temp) & D
                        e = e & MyW.MxALL(Temp) & D

                        e = e & MyW.VxULT(Temp) & D
                        e = e & MyW.VxULT(Temp) & D

                        e = e & MyW.MyFS(Temp) & D
                        e = e & MyW.MyFS(Temp) & D

                        e = e & MyW.StressCheck(Temp) & D
                        e = e & MyW.StressCheckM(Temp) & D
                        e = e & MyW.StressCheckV(Temp) & vbCrLf

                    Next

            End Select
            ' A fixed marker line between the stage table and the summary rows. The reader reads
            ' it and discards it.
            e = e & "Write Lunbraced etc." & vbCrLf

            ' First summary row: the unbraced length and the beam's envelope stress checks, as set
            ' by SetEnvelopeStages.
            e = e & MyW.LunbracedY & D
            e = e & MyW.StressCheckmax & D
            e = e & MyW.StressCheckMmax & D
            e = e & MyW.StressCheckVmax & vbCrLf

            ' Second summary row: the critical stage index followed by the envelope maxima of
            ' moments, shears and axial load.
            e = e & MyW.iSTmaxCHK & D
            e = e & MyW.MxxMax & D
            e = e & MyW.MyyMax & D
            e = e & MyW.VxxMax & D
            e = e & MyW.VyyMax & D
            e = e & MyW.Pmax & vbCrLf

            ' Third and fourth summary rows hold the global envelopes that
            ' SetInitialGlobalEnvelopes and SetGlobalEnvelope keep across sets of results.
            e = e & MyW.MxxMaxGlobal & D
            e = e & MyW.MyyMaxGlobal & D
            e = e & MyW.VxxMaxGlobal & D
            e = e & MyW.VyyMaxGlobal & D
            e = e & MyW.PmaxGlobal & vbCrLf

            e = e & MyW.StressCheckmaxGlobal & D
            e = e & MyW.StressCheckMmaxGlobal & D
            e = e & MyW.StressCheckVmaxGlobal & vbCrLf

        Catch ex As Exception
            ' The failure path writes -1 and a notice line in place of the whole table.
            ' ReadWalebeamResultsTable reads exactly these two lines in its catch: the count that
            ' made it throw, then the notice.
            a = -1
            e = e & (a) & vbCrLf
            e = e & "* results for this wall do not exist." & vbCrLf
        End Try

    End Sub
    ''' <summary>
    ''' Reads one block written by WriteWalebeamResultsTable into an existing beam. Lines come one
    ''' at a time from file nFILE through ReadFileLineAndResetN, which also resets nC so that each
    ''' line is parsed from its start.
    ''' </summary>
    Public Sub ReadWalebeamResultsTable(ByRef MyW As WaleBeam, ByRef nC As Integer, ByRef e As String, ByRef MyVER As Double, ByRef D As String, ByRef nFILE As Integer)
        Dim n As Integer, Temp As Integer
        Dim BB As String
        Dim Sctype As Integer
        ' The "* Walebeam" name line is read into BB and not kept.
        ReadFileLineAndResetN(e, nFILE, nC)
        BB = GetTextToCharNew(e, nC)
        Try
            ReadFileLineAndResetN(e, nFILE, nC)
            ' n is the upper stage index that the writer stored. A negative value sends control to
            ' the catch, which then reads the notice line.
            n = GetTextToCharNew(e, nC)
            If n < 0 Then
                Throw New Exception
            End If
            ReadFileLineAndResetN(e, nFILE, nC)
            Sctype = GetTextToCharNew(e, nC)

            ' ResetResults replaces every result array with a zeroed one of n+1 entries before
            ' filling. Values that the file does not hold, such as MxDL, PDL or SLCHECK, are
            ' therefore 0 after loading.
            MyW.ResetResults(n)

            Select Case Sctype
                Case 0
                    ' The column-name row and the unit row are read and discarded, so their
                    ' contents do not matter to loading.
                    ReadFileLineAndResetN(e, nFILE, nC)
                    BB = GetTextToCharNew(e, nC)

                    ReadFileLineAndResetN(e, nFILE, nC)
                    BB = GetTextToCharNew(e, nC)

                    For Temp = 0 To n
                        ReadFileLineAndResetN(e, nFILE, nC)
                        ' The stage number cell is discarded. Values are placed by array index, so
                        ' rows must come in stage order 0 to n.
                        BB = GetTextToCharNew(e, nC, D)
                        MyW.P(Temp) = GetTextToCharNew(e, nC, D)
                        MyW.Mxx(Temp) = GetTextToCharNew(e, nC, D)
                        MyW.MxLLsup(Temp) = GetTextToCharNew(e, nC, D)
                        MyW.Myy(Temp) = GetTextToCharNew(e, nC, D)
                        MyW.MyLLsup(Temp) = GetTextToCharNew(e, nC, D)
                        MyW.Vxx(Temp) = GetTextToCharNew(e, nC, D)
                        MyW.Vyy(Temp) = GetTextToCharNew(e, nC, D)


                        MyW.PULT(Temp) = GetTextToCharNew(e, nC, D)
                        MyW.MxULT(Temp) = GetTextToCharNew(e, nC, D)
                        MyW.MyULT(Temp) = GetTextToCharNew(e, nC, D)

                        MyW.StressCheck(Temp) = GetTextToCharNew(e, nC, D)
                        MyW.StressCheckM(Temp) = GetTextToCharNew(e, nC, D)
                        ' The last cell of the row is read without D, matching the vbCrLf that
                        ' ends each row in the writer.
                        MyW.StressCheckV(Temp) = GetTextToCharNew(e, nC)
                    Next
                Case 1
                    ReadFileLineAndResetN(e, nFILE, nC)
                    BB = GetTextToCharNew(e, nC)

                    ReadFileLineAndResetN(e, nFILE, nC)
                    BB = GetTextToCharNew(e, nC)

                    For Temp = 0 To n
                        ReadFileLineAndResetN(e, nFILE, nC)
                        BB = GetTextToCharNew(e, nC, D)
                        MyW.P(Temp) = GetTextToCharNew(e, nC, D)
                        MyW.Mxx(Temp) = GetTextToCharNew(e, nC, D)
                        MyW.MxLLsup(Temp) = GetTextToCharNew(e, nC, D)
                        MyW.Myy(Temp) = GetTextToCharNew(e, nC, D)
                        MyW.MyLLsup(Temp) = GetTextToCharNew(e, nC, D)

                        MyW.Vxx(Temp) = GetTextToCharNew(e, nC, D)
                        MyW.Vyy(Temp) = GetTextToCharNew(e, nC, D)
                        ' The concrete row holds each span/support pair twice. The second read of
                        ' a pair overwrites the first, and both reads are still needed to keep the
                        ' later cells in position.
                        MyW.PULT(Temp) = GetTextToCharNew(e, nC, D)
                        MyW.PULT(Temp) = GetTextToCharNew(e, nC, D)

                        MyW.MxALL(Temp) = GetTextToCharNew(e, nC, D)
                        MyW.MxALL(Temp) = GetTextToCharNew(e, nC, D)
                        MyW.MxALL(Temp) = GetTextToCharNew(e, nC, D)
                        MyW.MxALL(Temp) = GetTextToCharNew(e, nC, D)

                        MyW.VxULT(Temp) = GetTextToCharNew(e, nC, D)
                        MyW.VxULT(Temp) = GetTextToCharNew(e, nC, D)

                        MyW.MyFS(Temp) = GetTextToCharNew(e, nC, D)
                        MyW.MyFS(Temp) = GetTextToCharNew(e, nC, D)

                        MyW.StressCheck(Temp) = GetTextToCharNew(e, nC, D)
                        MyW.StressCheckM(Temp) = GetTextToCharNew(e, nC, D)
                        MyW.StressCheckV(Temp) = GetTextToCharNew(e, nC)

                    Next
            End Select

            ' Skips the marker line that comes after the stage table.
            ReadFileLineAndResetN(e, nFILE, nC)
            BB = GetTextToCharNew(e, nC)

            ReadFileLineAndResetN(e, nFILE, nC)
            BB = GetTextToCharNew(e, nC)
            ' The token just read into BB is thrown away by setting nC back to 0, so the row is
            ' parsed again from its first cell with D as the separator.
            nC = 0
            MyW.LunbracedY = GetTextToCharNew(e, nC, D)
            MyW.StressCheckmax = GetTextToCharNew(e, nC, D)
            MyW.StressCheckMmax = GetTextToCharNew(e, nC, D)
            MyW.StressCheckVmax = GetTextToCharNew(e, nC)

            ReadFileLineAndResetN(e, nFILE, nC)
            BB = GetTextToCharNew(e, nC)
            nC = 0
            ' iSTmaxCHK is an Integer, so the stored stage index converts back exactly.
            MyW.iSTmaxCHK = GetTextToCharNew(e, nC, D)
            MyW.MxxMax = GetTextToCharNew(e, nC, D)
            MyW.MyyMax = GetTextToCharNew(e, nC, D)
            MyW.VxxMax = GetTextToCharNew(e, nC, D)
            MyW.VyyMax = GetTextToCharNew(e, nC, D)
            MyW.Pmax = GetTextToCharNew(e, nC)

            ReadFileLineAndResetN(e, nFILE, nC)
            BB = GetTextToCharNew(e, nC)
            nC = 0
            MyW.MxxMaxGlobal = GetTextToCharNew(e, nC, D)
            MyW.MyyMaxGlobal = GetTextToCharNew(e, nC, D)
            MyW.VxxMaxGlobal = GetTextToCharNew(e, nC, D)
            MyW.VyyMaxGlobal = GetTextToCharNew(e, nC, D)
            MyW.PmaxGlobal = GetTextToCharNew(e, nC)

            ReadFileLineAndResetN(e, nFILE, nC)
            BB = GetTextToCharNew(e, nC)
            nC = 0
            MyW.StressCheckmaxGlobal = GetTextToCharNew(e, nC, D)
            MyW.StressCheckMmaxGlobal = GetTextToCharNew(e, nC, D)
            MyW.StressCheckVmaxGlobal = GetTextToCharNew(e, nC)
        Catch ex As Exception
            ' Catch path of a block written as -1: one more line is read so that the stream stands
            ' at the next beam's block.
            n = -1
            ReadFileLineAndResetN(e, nFILE, nC)
            BB = GetTextToCharNew(e, nC)
        End Try

    End Sub
    ''' <summary>
    ''' Writes the results of all beams: a title holding the beam count, the upper index on its own
    ''' line, then one block per beam. If MyW is Nothing, GetUpperBound throws, and the catch writes
    ''' a notice line and -1 instead. Both layouts give one text line followed by the index, which
    ''' is what ReadwalebeamResults expects.
    ''' </summary>
    Public Sub WriteWalebeamResults(ByRef MyW() As WaleBeam, ByRef e As String, ByRef MyVER As Double, ByRef D As String,
                                    ByRef DS As DesignSection, ByRef wls() As WaleSection)
        Dim Temp As Integer, a As Integer, Name As String
        Try

            a = MyW.GetUpperBound(0)
            e = e & "* RESULTS FOR WALEBEAMS (" & a + 1 & ")" & vbCrLf
            e = e & a & vbCrLf

        Catch ex As Exception
            a = -1
            e = e & "* Walebeams do not exist, or results not available." & vbCrLf
            e = e & (a) & vbCrLf
        End Try
        If a < 0 Then
            Exit Sub
        End If

        For Temp = 0 To a

            ' The section for each beam is chosen by the beam's Index, so every Index must be a
            ' valid position in wls.
            WriteWalebeamResultsTable(MyW(Temp), DS, e, MyVER, D, Name, wls(MyW(Temp).Index))
        Next

    End Sub
    ''' <summary>
    ''' Reads the layout that WriteWalebeamResults writes. It fills beams that already exist in MyW
    ''' and creates none, so MyW must already hold at least a+1 beams. This happens, for example,
    ''' when the input data was loaded first.
    ''' </summary>
    Public Sub ReadwalebeamResults(ByRef MyW() As WaleBeam, ByRef nC As Integer, ByRef e As String, ByRef MyVER As Double, ByRef D As String, ByRef nFILE As Integer)
        Dim Temp As Integer, a As Integer, BB As String
        ' The title or notice line is read and discarded, then the upper index is read. An index
        ' of -1 ends reading with MyW unchanged.
        ReadFileLineAndResetN(e, nFILE, nC)
        BB = GetTextToCharNew(e, nC)
        ReadFileLineAndResetN(e, nFILE, nC)
        a = GetTextToCharNew(e, nC)
        If a < 0 Then
            Exit Sub
        End If

        For Temp = 0 To a
            ReadWalebeamResultsTable(MyW(Temp), nC, e, MyVER, D, nFILE)
        Next

    End Sub
    ''' <summary>
    ''' Rebuilds the beam array from the text made by WalebeamsToString. n is the position in e; it
    ''' is passed ByRef to every beam's FromString, so each record is parsed where the previous one
    ''' ended.
    ''' </summary>
    Public Sub WalebeamsFromString(ByRef e As String, ByRef WAB() As WaleBeam, ByRef DIVS As String, ByRef MyVER As Double, ByRef n As Integer, ByRef DS As DesignSection)
        Dim i As Integer
        Dim a As Integer
        Dim A1 As String
        ' The first token read is the start marker and is discarded. The second is the upper
        ' index.
        A1 = GetTextToCharNew(e, n)
        A1 = GetTextToCharNew(e, n)
        ' CInt throws when the token is not a number, and that error reaches the caller.
        a = CInt(A1)
        If a >= 0 Then
            ' A fresh array of new beams replaces the old one, so no earlier beam data survives a
            ' load. An index of -1 leaves WAB as Nothing.
            ReDim WAB(a)
            For i = 0 To a
                WAB(i) = New WaleBeam
                WAB(i).FromString(e, n, DIVS, MyVER)
            Next
        Else
            Try
                WAB = Nothing
            Catch ex As Exception
            End Try
        End If
        ' Reads past the end marker so that n stands after this section.
        A1 = GetTextToCharNew(e, n)

    End Sub
    ''' <summary>
    ''' Builds the input-data section for all beams: a start marker, the upper index, one ToString
    ''' record per beam and an end marker. WalebeamsFromString reads the same order.
    ''' </summary>
    Public Function WalebeamsToString(ByRef WAB() As WaleBeam, ByRef DIVS As String, ByVal MyVER As Double) As String
        Dim b As Integer
        Dim a As Integer
        Dim e As String, AA As String
        e = e & "*START DATA FOR ADDITIONAL WALE BEAMS" & vbCrLf

        Try
            ' GetUpperBound throws when WAB is Nothing, and -1 is written instead. The reader then
            ' makes no beams.
            a = WAB.GetUpperBound(0)
        Catch ex As Exception
            a = -1
        End Try
        e = e & a & vbCrLf
        If a >= 0 Then
            For b = 0 To a
                AA = WAB(b).ToString(DIVS, MyVER)
                e = e & AA
            Next
        End If
        e = e & "*END DATA FOR ADDITIONAL WALE BEAMS" & vbCrLf
        WalebeamsToString = e
    End Function
    ''' <summary>
    ''' Appends a new beam for support iSUP that is active from stage iST to the last stage.
    ''' Depending on the support type and on whether a second wall is used, it picks the wall the
    ''' beam rests on and a first x. It also writes the new index back to the support in
    ''' WaleBeamIndex or WaleBeamIndexEnd, so that DeleteWaleBeam and PassSupportCoordinates can
    ''' find the link.
    ''' </summary>
    Public Sub WaleBeam_AddNew(ByRef iST As Integer, ByRef iSUP As Integer, ByRef DS As DesignSection, ByRef Xnew As Double)
        Dim a As Integer
        Dim Xw As Double, Len2 As Double
        If DS.WaleBeams Is Nothing Then
            a = -1
        Else
            a = DS.WaleBeams.GetUpperBound(0)
        End If
        ' When DS.WaleBeams is Nothing, a becomes 0 and a one-element array is made. Otherwise
        ' ReDim Preserve keeps the existing beams and adds one slot at the end.
        a += 1
        ReDim Preserve DS.WaleBeams(a)

        ' The constructor gets the last stage index, so IsActive covers every stage and is True
        ' from iST onward. Example: iST = 2 and stages 0 to 5 give stages 2 to 5 active. x and z
        ' start at 0 and are set below.
        DS.WaleBeams(a) = New WaleBeam("Wale beam " & a, iST, 0, iSUP, DS.Stages.GetUpperBound(0), 0.0#, 0.0#)
        'Wale beam to top wall unless 2 walls on opposite side

        Xw = DS.Supports(iSUP).X
        Select Case DS.Supports(iSUP).Type
            Case 0 'Raker
                DS.WaleBeams(a).x = DS.Supports(iSUP).X
                DS.WaleBeams(a).z = DS.Supports(iSUP).Z
                ' The single-wall branch runs when the right wall is off or WallIndexEnd is below
                ' -1. With the right wall in use, a WallIndexEnd of exactly -1 takes the two-wall
                ' branch.
                If DS.UseRightWall = False Or DS.Supports(iSUP).WallIndexEnd < -1 Then
                    DS.WaleBeams(a).Wallindex = DS.Supports(iSUP).WallIndex
                    DS.Supports(iSUP).WaleBeamIndex = a
                    ' A raker steeper than 90 degrees puts the beam's x at the X of its wall.
                    If DS.Supports(iSUP).Angle > 90 Then 'raker through excavated
                        DS.WaleBeams(a).x = DS.MyWall(DS.WaleBeams(a).Wallindex).X
                    End If
                Else
                    ' Len2 is the x of the support's far end: X - Lfree * cos(angle). The beam
                    ' goes to whichever end is nearer Xnew. Example: X = 10, Lfree = 8, angle 60
                    ' degrees gives Len2 = 6. With Xnew = 7, |6 - 7| = 1 is less than |10 - 7| =
                    ' 3, so the end wall is used and WaleBeamIndexEnd is set.
                    Len2 = Xw - DS.Supports(iSUP).Lfree * Cos(DS.Supports(iSUP).Angle * PI / 180)
                    If Abs(Len2 - Xnew) < Abs(Xw - Xnew) Then
                        DS.WaleBeams(a).Wallindex = DS.Supports(iSUP).WallIndexEnd
                        DS.Supports(iSUP).WaleBeamIndexEnd = a
                    Else
                        DS.WaleBeams(a).Wallindex = DS.Supports(iSUP).WallIndex
                        DS.Supports(iSUP).WaleBeamIndex = a
                    End If
                    ' Wall 0 takes the wall's own X. Any other wall takes the first point of the
                    ' right-side surface for stage iST.
                    If DS.WaleBeams(a).Wallindex = 0 Then
                        DS.WaleBeams(a).x = DS.MyWall(DS.WaleBeams(a).Wallindex).X
                    Else
                        DS.WaleBeams(a).x = DS.StagesR(iST).SurfaceR(0).X
                    End If
                End If

            ' Types 1 and 3 follow the raker rules above. The difference is that x comes from the
            ' stage surfaces, or from MyWall(1) for a wall other than 0 in the two-wall case.
            Case 1, 3 'raker on wall
                If DS.UseRightWall = False Or DS.Supports(iSUP).WallIndexEnd < -1 Then
                    DS.WaleBeams(a).Wallindex = DS.Supports(iSUP).WallIndex
                    DS.Supports(iSUP).WaleBeamIndex = a
                    If DS.Supports(iSUP).Angle > 90 Then  'raker through wall
                        If DS.WaleBeams(a).Wallindex = 0 Then
                            DS.WaleBeams(a).x = DS.Stages(iST).SurfaceR(0).X
                        Else
                            DS.WaleBeams(a).x = DS.StagesR(iST).SurfaceR(0).X
                        End If

                    End If
                Else
                    ' Same nearest-end choice as for the raker: the end at Len2 wins only when it
                    ' is strictly nearer Xnew. A tie goes to the start wall.
                    Len2 = Xw - DS.Supports(iSUP).Lfree * Cos(DS.Supports(iSUP).Angle * PI / 180)
                    If Abs(Len2 - Xnew) < Abs(Xw - Xnew) Then
                        DS.WaleBeams(a).Wallindex = DS.Supports(iSUP).WallIndexEnd
                        DS.Supports(iSUP).WaleBeamIndexEnd = a
                    Else
                        DS.WaleBeams(a).Wallindex = DS.Supports(iSUP).WallIndex
                        DS.Supports(iSUP).WaleBeamIndex = a
                    End If

                    If DS.WaleBeams(a).Wallindex = 0 Then
                        DS.WaleBeams(a).x = DS.Stages(iST).SurfaceR(0).X
                    Else
                        DS.WaleBeams(a).x = DS.MyWall(1).X
                    End If


                End If

            ' A strut always rests on its start wall. x is set only for angles above 90 degrees;
            ' otherwise it keeps the constructor's 0.
            Case 2 'Strut
                DS.WaleBeams(a).Wallindex = DS.Supports(iSUP).WallIndex
                DS.Supports(iSUP).WaleBeamIndex = a
                If DS.Supports(iSUP).Angle > 90 Then  'raker through wall
                    If DS.WaleBeams(a).Wallindex = 0 Then
                        DS.WaleBeams(a).x = DS.Stages(iST).SurfaceR(0).X
                    Else
                        DS.WaleBeams(a).x = DS.StagesR(iST).SurfaceR(0).X
                    End If

                End If
            ' Types 4 and 5 always rest on the start wall, and x comes from the left or right
            ' stage surface with no angle test.
            Case 4, 5
                DS.WaleBeams(a).Wallindex = DS.Supports(iSUP).WallIndex
                DS.Supports(iSUP).WaleBeamIndex = a
                If DS.WaleBeams(a).Wallindex = 0 Then
                    DS.WaleBeams(a).x = DS.Stages(iST).SurfaceR(0).X
                Else
                    DS.WaleBeams(a).x = DS.StagesR(iST).SurfaceR(0).X
                End If
        End Select
        ' z is always the support's Z, whatever the case. PassSupportCoordinates later recomputes
        ' x and z from the section size and angle.
        DS.WaleBeams(a).z = DS.Supports(iSUP).Z
        DS.WaleBeams(a).Supportindex = iSUP

    End Sub
    ''' <summary>
    ''' Draws every beam of the section for stage MyN. SCL = ScaleX * ConvDX is passed as the
    ''' section scale and ScaleX as the coordinate scale. The module-level WaleSections array is
    ''' used, so the array overload of Draw is the one called. Because of On Error GoTo L0, the
    ''' first error ends drawing of the remaining beams without any message.
    ''' </summary>
    Public Sub Draw_WaleBeams(ByRef g As System.Drawing.Graphics, ByRef DS As DesignSection, ByRef MyG As GraphSetting, ByRef Xo As Integer, ByRef Zo As Integer,
                              ByRef MyN As Integer, ByRef ShowStressCheckB As Boolean, ByRef ShowStressCheckMaxB As Boolean, ByRef ShowStressCheckGlobalB As Boolean)
        On Error GoTo L0
        Dim Temp As Integer, j As Integer


        If DS.WaleBeams Is Nothing Then
            Exit Sub
        End If

        Dim SCL As Double
        SCL = MyG.ScaleX * DS.ProjectInfo.ConvDX
        j = DS.WaleBeams.GetUpperBound(0)

        For Temp = 0 To j

            DS.WaleBeams(Temp).Draw(g, MyG, SCL, MyG.ScaleX, Xo, Zo, WaleSections, DS, MyN, ShowStressCheckB, ShowStressCheckMaxB, ShowStressCheckGlobalB)

        Next
L0:
    End Sub
    ''' <summary>
    ''' Makes WEL2 an array of new WaleBeam objects holding WEL1's data, so later edits to WEL2 do
    ''' not change WEL1's beams. OptionCopyResults decides whether the per-stage results are copied
    ''' too. An empty or Nothing WEL1 makes WEL2 Nothing.
    ''' </summary>
    Public Sub CopyWaleBeams(ByVal WEL1() As WaleBeam, ByRef WEL2() As WaleBeam, ByRef OptionCopyResults As Boolean)
        Dim a As Integer, TEMP As Integer
        Try
            TEMP = WEL1.GetUpperBound(0)
        Catch ex As Exception
            TEMP = -1
        End Try

        If TEMP >= 0 Then
            ReDim WEL2(TEMP)
            For a = 0 To TEMP
                WEL2(a) = New WaleBeam
                ' copy works only on its two arguments, so the beam it is called on makes no
                ' difference.
                WEL1(a).copy(WEL1(a), WEL2(a), OptionCopyResults)
            Next
        Else
            Try
                WEL2 = Nothing
            Catch ex As Exception

            End Try
        End If


    End Sub
    ''' <summary>
    ''' Removes beam iW by copying each later beam's data one slot down and shrinking the array by
    ''' one. Each slot keeps its own object and only the data moves. Removing the last remaining
    ''' beam sets WEL to Nothing. If iW is past the end, Exit Sub returns before the supports are
    ''' touched. Supports are then re-linked, and Recheck_SupportLengths runs with its errors
    ''' ignored.
    ''' </summary>
    Public Sub DeleteWaleBeam(ByRef WEL() As WaleBeam, ByRef iW As Integer, ByRef OptionCopyResults As Boolean, ByRef DS As DesignSection)
        'DELETE A WALE BEAM
        Dim TEMP As Integer, TEMP2 As Integer, LB As Integer
        Dim ST1 As New WaleBeam
        Try
            TEMP = WEL.GetUpperBound(0)
            LB = TEMP
            If iW > TEMP Then
                Exit Sub
            ElseIf iW = TEMP Then
                'EXIT SOON
            ElseIf iW < TEMP Then
                For TEMP2 = iW To TEMP - 1
                    ' ST1 only serves as the receiver of copy. The data of slot TEMP2 + 1
                    ' overwrites slot TEMP2.
                    ST1.copy(WEL(TEMP2 + 1), WEL(TEMP2), OptionCopyResults)
                Next
            End If
            TEMP -= 1
            If TEMP >= 0 Then
                ReDim Preserve WEL(TEMP)
            Else
                WEL = Nothing
            End If
        Catch ex As Exception

        End Try

        Try
            ' Two passes are needed, and their order matters. The first pass clears the links to
            ' the deleted beam; the second lowers the links above it. Done the other way round, a
            ' link to iW + 1 would drop to iW and then be cleared. Example: deleting beam 1 of
            ' beams 0 to 3 turns links 1, 2, 3 into -1, 1, 2.
            For TEMP2 = 0 To DS.Supports.GetUpperBound(0)
                If DS.Supports(TEMP2).WaleBeamIndex = iW Then
                    DS.Supports(TEMP2).WaleBeamIndex = -1
                End If
                If DS.Supports(TEMP2).WaleBeamIndexEnd = iW Then
                    DS.Supports(TEMP2).WaleBeamIndexEnd = -1
                End If
            Next
            For TEMP2 = 0 To DS.Supports.GetUpperBound(0)
                ' The test for >= 0 skips links that are already -1, which includes those cleared
                ' in the first pass.
                If DS.Supports(TEMP2).WaleBeamIndex >= 0 Then

                    If DS.Supports(TEMP2).WaleBeamIndex > iW Then
                        DS.Supports(TEMP2).WaleBeamIndex -= 1
                    End If
                End If
                If DS.Supports(TEMP2).WaleBeamIndexEnd >= 0 Then

                    If DS.Supports(TEMP2).WaleBeamIndexEnd > iW Then
                        DS.Supports(TEMP2).WaleBeamIndexEnd -= 1
                    End If
                End If
            Next

        Catch ex As Exception

        End Try
        Try
            Recheck_SupportLengths(DS.Supports, DS.MyWall, DS.Stages, DS.ProjectInfo, DS)
        Catch ex2 As Exception

        End Try


    End Sub
    ''' <summary>
    ''' One wale beam: its input data, its placement, and per-stage load and result arrays indexed
    ''' by stage number. IsActive sets the stage count. The stage methods keep IsActive and P in
    ''' step; the result arrays are resized only by ResetResults or when results are included.
    ''' </summary>
    Public Class WaleBeam

        Public Name As String
        'EXTRA WALE WALL PARAMETERS
        Public x As Double 'coordinates
        Public z As Double 'coordinates
        ''' <summary>
        ''' Set by PassSupportCoordinates to x moved by half the section depth in the direction of
        ''' the beam's angle. Files are given this value only when the version value is at least
        ''' 8.18.
        ''' </summary>
        Public tempXface As Double
        Public TypeUnbracedY As Integer ' 0=Ls from support, 1= Ly=distance between walls, 2=user defined
        ''' <summary>
        ''' Set from SetMyUnbracedLy in CalculateWalebeamLoads. It is used as Ly and Lb in the span
        ''' checks of the capacity routines.
        ''' </summary>
        Public LunbracedY As Double
        ''' <summary>
        ''' Used as the weak-axis length when TypeUnbracedY is 2. ModifyUnits scales it as a length.
        ''' </summary>
        Public LuserY As Double
        ''' <summary>
        ''' Set to the larger of the strong-axis and weak-axis spans in CalculateWalebeamLoads, and
        ''' passed to the span checks as Ltotal.
        ''' </summary>
        Public Ltotal As Double 'Total space 
        Public Lx As Double 'space between lines of supports
        ''' <summary>
        ''' Set to 1, or to the section's nBeams, in CalculateWalebeamLoads. CalculateSteelCap may
        ''' change it again, and the steel loads are divided by it.
        ''' </summary>
        Public nBeams As Integer 'number of walebeams used (for 2 channels etc)
        ''' <summary>
        ''' SetAxialLoad compares this value with 0, 1 and 2. Any other value gives an axial load of
        ''' 0.
        ''' </summary>
        Public Ntype As Double 'type of axial load (blank, auto, use defined)
        Public Npercent As Double 'percentage of axial load on top
        Public Nuser As Double 'user defined axial load
        ''' <summary>
        ''' Chooses the coefficient case in SolveUniformLoads (0 to 8) and SolvePointLoads (0 to 5).
        ''' A value that matches no case leaves the caller's zero moments and shear in place.
        ''' </summary>
        Public BaseType As Integer ' number of supports / loading type for calculation of beam load (end beam etc)
        Public IsPointLoad As Boolean
        ''' <summary>
        ''' Position of this beam's section in the WaleSection array; every solve, draw and table
        ''' lookup goes through it.
        ''' </summary>
        Public Index As Integer ' index of the wale section
        ''' <summary>
        ''' One flag per stage. SolveWaleBeams overwrites these flags with the support's own flags
        ''' at every solve.
        ''' </summary>
        Public IsActive() As Boolean
        Public Wallindex As Integer 'support is rested on this wall
        Public Supportindex As Integer 'support is rested on this support
        ''' <summary>
        ''' In degrees. Find_Angle sets it inside PassSupportCoordinates, and the load split and the
        ''' drawing both use it.
        ''' </summary>
        Public Angle As Double
        ''' <summary>
        ''' Factored span moments per stage: the live span moment times FS_LL plus the dead-load
        ''' moment times FS_DL.
        ''' </summary>
        Public Mxx() As Double 'moment at x direction (strong axis)
        Public Myy() As Double 'moment at y direction (weak axis)
        Public P() As Double 'Axial load (+) compression, (-) tension
        Public Vxx() As Double 'Shear force on XX
        Public Vyy() As Double 'Shear force on YY
        ''' <summary>
        ''' Filled from the per-stage structural factors in CalculateCapacity and shown in the FS
        ''' columns of the tables.
        ''' </summary>
        Public MyFS() As Double 'factor of safety for the shear
        Public MxDL() As Double 'moment due to dead load
        Public MyDL() As Double
        ''' <summary>
        ''' Support moments from SolveUniformLoads or SolvePointLoads, stored with a negative sign
        ''' and without factors. The support check of the capacity routines uses them.
        ''' </summary>
        Public MxLLsup() As Double 'moment due to  live load moment on the support
        Public MyLLsup() As Double
        Public MxLLspan() As Double 'moment due to  live load moment on the span
        Public MyLLspan() As Double
        Public PDL() As Double
        Public PLL() As Double
        ''' <summary>
        ''' Steel capacities are taken from the governing check, times the number of beams and
        ''' divided by the stage factor. For concrete they come from the governing check divided by
        ''' the factor.
        ''' </summary>
        Public MxULT() As Double 'SteelBeam.MaX/FS
        Public MxALL() As Double '(steelbeam.mAX+ maY)/FS
        Public MyULT() As Double
        Public MyALL() As Double
        Public VxULT() As Double
        Public VxALL() As Double
        Public VyULT() As Double
        Public VyALL() As Double

        'for concrete walebeam only

        Public SLCHECK(,) As Concrete_Check
        Public PULT() As Double '=(N-Mxmin*abs(eY/Xmin)-Mymin{EY/XY}) FS ALLOWABLE + | X \ | / Y
        Public PALL() As Double


        'NEW RESULTS FOR WALEBEAM OPTIMIZATION 26-01-2005
        Public iSTmaxCHK As Integer
        Public StressCheck() As Double 'critical stress check of this stage
        Public StressCheckM() As Double 'critical stress check for the moment of this stage
        Public StressCheckV() As Double 'critical stress check for the shear of this stage
        Public StressCheckmax As Double 'critical stress check for this wale beam
        Public StressCheckMmax As Double 'critical stress check for the moment for this wale beam
        Public StressCheckVmax As Double 'critical stress check for the shear for this wale beam
        Public MxxMax As Double
        Public MyyMax As Double
        Public VxxMax As Double
        Public VyyMax As Double
        Public Pmax As Double
        ''' <summary>
        ''' The Global fields hold the largest values over several result sets.
        ''' SetInitialGlobalEnvelopes seeds them and SetGlobalEnvelope can only raise them.
        ''' </summary>
        Public MxxMaxGlobal As Double
        Public MyyMaxGlobal As Double
        Public VxxMaxGlobal As Double
        Public VyyMaxGlobal As Double
        Public PmaxGlobal As Double
        Public StressCheckmaxGlobal As Double
        Public StressCheckMmaxGlobal As Double
        Public StressCheckVmaxGlobal As Double
        Public DetectPath As DetectionPath
        Public IsSlave As Boolean
        Public LoadingString As String
        ''' <summary>
        ''' A blank beam has the name " " and input arrays for a single stage, index 0.
        ''' </summary>
        Public Sub New()
            Name = " "
            ResetInputStages(0)
        End Sub
        ''' <summary>
        ''' MyName, Xnew and Znew are stored as given. The arrays are sized for stages 0 to nSt, and
        ''' stages iST to nSt are marked active.
        ''' </summary>
        Public Sub New(ByVal MyName As String, ByVal iST As Integer, ByRef iWall As Integer, ByRef iSup As Integer, ByRef nSt As Integer, ByRef Xnew As Double, ByVal Znew As Double)
            Name = MyName
            x = Xnew
            z = Znew
            ResetInputStages(nSt)
            Activatefrom(iST, nSt)

        End Sub

#Region "Setting Stages"
        '0 call resetinputstages
        '1 call any variation from activatefrom etc
        '2 call addstage for every wall beam
        '3 call ondeletestage or variation
        '4 call insertstage for every wall beam
        Public Sub ResetInputStages(ByVal nSt As Integer) 'adds beam data for another IST stage
            ' ReDim Preserve keeps the existing entries of P and IsActive. Growing adds zero and
            ' False entries; shrinking drops the highest stages.
            ReDim Preserve P(nSt), IsActive(nSt)
        End Sub
        ''' <summary>
        ''' Without Preserve, every result array, SLCHECK included, is replaced by a zeroed one, so
        ''' all earlier results are lost.
        ''' </summary>
        Public Sub ResetResults(ByVal nSt As Integer) 'adds beam data for another IST stage

            ReDim Mxx(nSt), Myy(nSt), Vxx(nSt), Vyy(nSt), MyFS(nSt), MxDL(nSt), MyDL(nSt), MxLLspan(nSt), MyLLspan(nSt), MxLLsup(nSt), MyLLsup(nSt), PDL(nSt), PLL(nSt)
            ReDim MxULT(nSt), MxALL(nSt), MyULT(nSt), MyALL(nSt), VxULT(nSt), VxALL(nSt), VyULT(nSt), VyALL(nSt), PULT(nSt), PALL(nSt)
            ReDim StressCheck(nSt), StressCheckM(nSt), StressCheckV(nSt)
            ReDim SLCHECK(1, nSt)
        End Sub
        ''' <summary>
        ''' keepresults only selects this overload. ReDim Preserve keeps the existing results while
        ''' the arrays grow or shrink to nSt. This overload does not keep the first dimension of
        ''' SLCHECK; it just leaves it at 2.
        ''' </summary>
        Public Sub ResetResults(ByVal nSt As Integer, ByVal keepresults As Boolean) 'adds beam data for another IST stage

            ReDim Preserve Mxx(nSt), Myy(nSt), Vxx(nSt), Vyy(nSt), MyFS(nSt)
            ReDim Preserve VxULT(nSt), VxALL(nSt), VyULT(nSt), VyALL(nSt)
            ReDim Preserve MxDL(nSt), MyDL(nSt), MxLLspan(nSt), MyLLspan(nSt), MxLLsup(nSt), MyLLsup(nSt), PDL(nSt), PLL(nSt)
            ReDim Preserve MxULT(nSt), MxALL(nSt), MyULT(nSt), MyALL(nSt)
            ReDim Preserve PULT(nSt), PALL(nSt)
            ReDim Preserve StressCheck(nSt), StressCheckM(nSt), StressCheckV(nSt)
            ReDim Preserve SLCHECK(1, nSt)
        End Sub
        ''' <summary>
        ''' Both bounds are inclusive. An n2 above the upper bound of IsActive throws
        ''' IndexOutOfRangeException once the end of the array is passed.
        ''' </summary>
        Public Sub Activatefrom(ByVal n1 As Integer, ByVal n2 As Integer)
            Dim a As Integer

            For a = n1 To n2
                Me.IsActive(a) = True
            Next
        End Sub
        Public Sub Deactivatefrom(ByVal n1 As Integer, ByVal n2 As Integer)
            Dim a As Integer

            For a = n1 To n2
                Me.IsActive(a) = False
            Next
        End Sub
        Public Sub ActivateAll()
            Dim a As Integer
            For a = 0 To IsActive.GetUpperBound(0)
                IsActive(a) = True
            Next
        End Sub
        Public Sub DeactivateAll()
            Dim a As Integer
            For a = 0 To IsActive.GetUpperBound(0)
                IsActive(a) = False

            Next
        End Sub
        ''' <summary>
        ''' Copies W1 into W2. W2's input arrays are first resized to W1's stage count. Results are
        ''' copied only when OptionCopyResults is True, and in that case W2's results are zeroed
        ''' first. If W1 has no results, or shorter result arrays, the try stops at the first bad
        ''' stage and W2 keeps zeros from there on.
        ''' </summary>
        Public Sub copy(ByRef W1 As WaleBeam, ByRef W2 As WaleBeam, ByVal OptionCopyResults As Boolean)
            Dim a As Integer
            Dim Temp As Integer


            Temp = W1.IsActive.GetUpperBound(0)
            W2.ResetInputStages(Temp)
            W2.x = W1.x
            W2.Name = W1.Name
            W2.z = W1.z
            W2.BaseType = W1.BaseType
            W2.IsPointLoad = W1.IsPointLoad
            W2.Index = W1.Index
            W2.Angle = W1.Angle
            W2.Wallindex = W1.Wallindex
            W2.Supportindex = W1.Supportindex
            'EXTRA PARAMETERS
            W2.Ntype = W1.Ntype
            W2.Nuser = W1.Nuser
            W2.Npercent = W1.Npercent
            W2.LunbracedY = W1.LunbracedY
            W2.Ltotal = W1.Ltotal 'Total space 
            W2.Lx = W1.Lx 'space between lines of supports
            W2.LuserY = W1.LuserY
            W2.tempXface = W1.tempXface
            W2.TypeUnbracedY = W1.TypeUnbracedY
            For a = 0 To Temp
                W2.IsActive(a) = W1.IsActive(a)
                W2.P(a) = W1.P(a)
            Next

            If OptionCopyResults = True Then
                W2.ResetResults(Temp)

                Try

                    'NEW RESULTS FOR WALEBEAM OPTIMIZATION 26-01-2005

                    W2.iSTmaxCHK = W1.iSTmaxCHK
                    W2.StressCheckmax = W1.StressCheckmax
                    W2.StressCheckMmax = W1.StressCheckMmax
                    W2.StressCheckVmax = W1.StressCheckVmax
                    W2.MxxMax = W1.MxxMax
                    W2.MyyMax = W1.MyyMax
                    W2.VxxMax = W1.VxxMax
                    W2.VyyMax = W1.VyyMax
                    W2.Pmax = W1.Pmax
                    W2.MxxMaxGlobal = W1.MxxMaxGlobal
                    W2.MyyMaxGlobal = W1.MyyMaxGlobal
                    W2.VxxMaxGlobal = W1.VxxMaxGlobal
                    W2.VyyMaxGlobal = W1.VyyMaxGlobal
                    W2.PmaxGlobal = W1.PmaxGlobal
                    W2.StressCheckmaxGlobal = W1.StressCheckmaxGlobal
                    W2.StressCheckMmaxGlobal = W1.StressCheckMmaxGlobal
                    W2.StressCheckVmaxGlobal = W1.StressCheckVmaxGlobal
                    For a = 0 To Temp
                        W2.Mxx(a) = W1.Mxx(a)
                        W2.Myy(a) = W1.Myy(a)
                        W2.Vxx(a) = W1.Vxx(a)
                        W2.Vyy(a) = W1.Vyy(a)
                        W2.MyFS(a) = W1.MyFS(a)
                        W2.MxDL(a) = W1.MxDL(a)
                        W2.MyDL(a) = W1.MyDL(a)
                        W2.MxLLspan(a) = W1.MxLLspan(a)
                        W2.MyLLspan(a) = W1.MyLLspan(a)
                        W2.MxLLsup(a) = W1.MxLLsup(a)
                        W2.MyLLsup(a) = W1.MyLLsup(a)
                        W2.PDL(a) = W1.PDL(a)
                        W2.PLL(a) = W1.PLL(a)
                        W2.MxULT(a) = W1.MxULT(a)
                        W2.MxALL(a) = W1.MxALL(a)
                        W2.MyULT(a) = W1.MyULT(a)
                        W2.MyALL(a) = W1.MyALL(a)
                        W2.VxULT(a) = W1.VxULT(a)
                        W2.VyULT(a) = W1.VyULT(a)
                        W2.PULT(a) = W1.PULT(a)
                        W2.PALL(a) = W1.PALL(a)

                        W2.StressCheck(a) = W1.StressCheck(a)
                        W2.StressCheckM(a) = W1.StressCheckM(a)
                        W2.StressCheckV(a) = W1.StressCheckV(a)

                        W2.SLCHECK(0, a) = W1.SLCHECK(0, a)
                        W2.SLCHECK(1, a) = W1.SLCHECK(1, a)
                    Next
                Catch ex As Exception

                End Try
            End If

        End Sub
        ''' <summary>
        ''' Copies one stage's entries onto another within this beam. Result arrays are written only
        ''' when OptionCopyResults is True; if they are too short, the try ends the copy without an
        ''' error.
        ''' </summary>
        Public Sub copystage(ByRef n1 As Integer, ByRef n2 As Integer, ByVal OptionCopyResults As Boolean)
            Me.IsActive(n2) = IsActive(n1)
            Me.P(n2) = P(n1)
            If OptionCopyResults = True Then
                Try

                    Me.Mxx(n2) = Mxx(n1)
                    Me.Myy(n2) = Myy(n1)
                    Me.MxDL(n2) = MxDL(n1)
                    Me.MyDL(n2) = MyDL(n1)
                    Me.MxLLspan(n2) = MxLLspan(n1)
                    Me.MyLLspan(n2) = MyLLspan(n1)
                    Me.MxLLsup(n2) = MxLLsup(n1)
                    Me.MyLLsup(n2) = MyLLsup(n1)
                    Me.PDL(n2) = PDL(n1)
                    Me.PLL(n2) = PLL(n1)
                    Me.MxULT(n2) = MxULT(n1)
                    Me.MxALL(n2) = MxALL(n1)
                    Me.MyULT(n2) = MyULT(n1)
                    Me.MyALL(n2) = MyALL(n1)
                    Me.PULT(n2) = PULT(n1)
                    Me.PALL(n2) = PALL(n1)

                    Me.StressCheck(n2) = StressCheck(n1)
                    Me.StressCheckM(n2) = StressCheckM(n1)
                    Me.StressCheckV(n2) = StressCheckV(n1)

                Catch ex As Exception

                End Try
            End If


        End Sub
        ''' <summary>
        ''' Adds one stage at the end as a copy of the current last stage, with the same active flag
        ''' and P. Example: stages 0 to 4 become 0 to 5, and stage 5 equals stage 4. With
        ''' OptionIncludeResults False the result arrays are neither grown nor copied.
        ''' </summary>
        Public Sub AddStage(ByVal OptionIncludeResults As Boolean)

            Dim OldUbound As Integer, ReiArraySize As Integer
            OldUbound = Me.IsActive.GetUpperBound(0)
            ReiArraySize = OldUbound + 1
            ResetInputStages(ReiArraySize)
            If OptionIncludeResults = True Then
                ResetResults(ReiArraySize, True)
            End If
            copystage(OldUbound, ReiArraySize, OptionIncludeResults)
        End Sub
        ''' <summary>
        ''' Runs AddStage on every beam of WE. The beam this is called on is not used, but WE must
        ''' not be Nothing.
        ''' </summary>
        Public Sub AddStage(ByVal OptionIncludeResults As Boolean, ByRef WE() As WaleBeam)
            Dim n As Integer

            Dim arraysize As Integer
            arraysize = WE.GetUpperBound(0)
            For n = 0 To arraysize
                WE(n).AddStage(OptionIncludeResults)
            Next
        End Sub
        ''' <summary>
        ''' Removes stage n by shifting every later stage down by one. The arrays keep their length,
        ''' so the last slot still holds its old value after the shift.
        ''' </summary>
        Public Sub DeleteStage(ByRef n As Integer, ByVal optionDeleteResults As Boolean)
            'Deletes n stage
            Dim a As Integer, b As Integer
            Dim OldArraysize As Integer

            OldArraysize = IsActive.GetUpperBound(0)
            ' A beam with one stage keeps it, so IsActive never becomes empty through this path.
            If OldArraysize = 0 Then
                Exit Sub 'we can not delete the stage
            End If
            For a = n To OldArraysize - 1
                IsActive(a) = IsActive(a + 1)
                P(a) = P(a + 1)

            Next
            If optionDeleteResults = True Then
                Try
                    For a = n To OldArraysize - 1
                        b = a + 1
                        Mxx(a) = Mxx(b)
                        Myy(a) = Myy(b)
                        MxDL(a) = MxDL(b)
                        MyDL(a) = MyDL(b)
                        MxLLspan(a) = MxLLspan(b)
                        MyLLspan(a) = MyLLspan(b)
                        MxLLsup(a) = MxLLsup(b)
                        MyLLsup(a) = MyLLsup(b)
                        PDL(a) = PDL(b)
                        PLL(a) = PLL(b)

                        MxULT(a) = MxULT(b)
                        MxALL(a) = MxALL(b)
                        MyULT(a) = MyULT(b)
                        MyALL(a) = MyALL(b)
                        PULT(a) = PULT(b)
                        PALL(a) = PALL(b)

                        StressCheck(a) = StressCheck(b)
                        StressCheckM(a) = StressCheckM(b)
                        StressCheckV(a) = StressCheckV(b)

                    Next
                Catch ex As Exception

                End Try
            End If

        End Sub
        Public Sub DeleteStage(ByRef n As Integer, ByVal optionDeleteResults As Boolean, ByRef WE() As WaleBeam)
            'Deletes n stage
            Dim a As Integer

            For a = 0 To WE.GetUpperBound(0)
                WE(a).DeleteStage(n, optionDeleteResults)
            Next
        End Sub
        ''' <summary>
        ''' AddStage first appends a copy of the last stage. The loop then shifts stages n+1 and
        ''' above up by one. Example: stages A, B, C, D with n = 1 become A, B, B, C, D, so the new
        ''' stage at n+1 starts as a copy of stage n.
        ''' </summary>
        Public Sub InsertStage(ByRef n As Integer, ByVal optionInsertResults As Boolean)
            'Inserts n stage
            Dim a As Integer, b As Integer
            Dim OldArraysize As Integer
            AddStage(optionInsertResults)

            OldArraysize = Me.IsActive.GetUpperBound(0)

            For a = OldArraysize To n + 1 Step -1
                IsActive(a) = IsActive(a - 1)
                P(a) = P(a - 1)

            Next
            If optionInsertResults = True Then
                Try
                    ' The results are shifted over the same range as the inputs, from the top
                    ' down, so no entry is overwritten before it has been moved.
                    For a = OldArraysize To n + 1 Step -1
                        b = a - 1
                        Mxx(a) = Mxx(b)
                        Myy(a) = Myy(b)
                        MxDL(a) = MxDL(b)
                        MyDL(a) = MyDL(b)
                        MxLLspan(a) = MxLLspan(b)
                        MyLLspan(a) = MyLLspan(b)
                        MxLLsup(a) = MxLLsup(b)
                        MyLLsup(a) = MyLLsup(b)
                        PDL(a) = PDL(b)
                        PLL(a) = PLL(b)

                        MxULT(a) = MxULT(b)
                        MxALL(a) = MxALL(b)
                        MyULT(a) = MyULT(b)
                        MyALL(a) = MyALL(b)
                        PULT(a) = PULT(b)
                        PALL(a) = PALL(b)

                        StressCheck(a) = StressCheck(b)
                        StressCheckM(a) = StressCheckM(b)
                        StressCheckV(a) = StressCheckV(b)
                    Next
                Catch ex As Exception

                End Try
            End If
        End Sub
        Public Sub InsertStage(ByRef n As Integer, ByVal optionInsertResults As Boolean, ByRef WE() As WaleBeam)
            'Inserts n stage
            Dim a As Integer

            For a = 0 To WE.GetUpperBound(0)
                WE(a).InsertStage(n, optionInsertResults)
            Next
        End Sub
#End Region

#Region "SOLVE WALES"
        ''' <summary>
        ''' Solves every beam for every stage in three passes: loads, capacities, envelopes.
        ''' ResetResults first gives each beam zeroed results for all stages. FS_DL then holds one
        ''' structural factor per stage, and the capacity routines read these factors after all
        ''' loads are computed. WB must hold at least one beam: GetUpperBound and WB(0) are used
        ''' with no check.
        ''' </summary>
        Public Sub SolveWaleBeams(ByRef WB() As WaleBeam, ByRef DS As DesignSection, ByRef WLS() As WaleSection, ByRef SoilCodeIndex1 As Integer, ByRef nDES As Integer, ByRef MyS As Steel_Code, ByRef MyC As ConcreteCode)
            'SOLVE ALL WALES

            Dim sp As Integer, ST As Integer
            Dim SCMAX As Integer, a As Integer
            Dim tempUserCode As General_SoilCode
            Dim FS_DL() As Double
            Dim FS_DL_Found() As Boolean
            SCMAX = WB.GetUpperBound(0)
            a = DS.Stages.GetUpperBound(0)
            ReDim FS_DL(a)
            ReDim FS_DL_Found(a)
            For sp = 0 To SCMAX
                WB(sp).ResetResults(a)
            Next
            ' An error while solving one beam in one stage is logged, and the remaining beams and
            ' stages are still solved.
            Try
                For ST = 0 To a
                    Return_TempUserCode(ST, DS, SoilCodeIndex1, tempUserCode)
                    MyScratch.WriteSoilCodeCaseTable(tempUserCode, 0)
                    ' The factor starts at 1. The stage's own wall factor replaces it when
                    ' UseWallFS is set. The user code's F_Wall is checked second, so it wins when
                    ' both flags are set.
                    FS_DL(ST) = 1
                    FS_DL_Found(ST) = False
                    If DS.Stages(ST).UseWallFS = True Then
                        FS_DL_Found(ST) = True
                        FS_DL(ST) = DS.Stages(ST).FS_STR_Wall
                    End If
                    If tempUserCode.S(0).UseWallFS = True Then
                        FS_DL_Found(ST) = True
                        FS_DL(ST) = tempUserCode.S(0).F_Wall  'user safety factor
                    End If
                    For sp = 0 To SCMAX
                        ' Each beam takes its active flag from its support for this stage, so only
                        ' stages in which the support acts are solved.
                        WB(sp).IsActive(ST) = DS.Supports(WB(sp).Supportindex).IsActive(ST)
                        If WB(sp).IsActive(ST) = True Then
                            Try
                                WB(sp).SolveWaleBeam(ST, DS, WLS, tempUserCode)
                            Catch ex As Exception
                                MyScratch.WriteMSG("            " & WB(sp).Name & ", stage " & ST & ": " & ex.Message)
                            End Try
                        End If

                    Next
                Next
            Catch ex As Exception

            End Try


            Try
                For sp = 0 To SCMAX
                    Try
                        ' Concrete, Steel and RebarSteel are module-level material arrays. An
                        ' error for one beam is ignored, and that beam keeps the zeroed capacity
                        ' results from ResetResults.
                        WB(sp).CalculateCapacity(WLS(WB(sp).Index), nDES, sp, MyS, MyC, Concrete, Steel, RebarSteel, DS.ProjectInfo, DS, FS_DL)
                    Catch ex As Exception

                    End Try
                Next
            Catch ex As Exception

            End Try

            'Get worst stage and stress check

            WB(0).SetEnvelopeStages(WB)

        End Sub
        ''' <summary>
        ''' Computes one stage's loads. The dead-load factor is the user code's F_LP and the
        ''' live-load factor is fixed at 1.
        ''' </summary>
        Public Sub SolveWaleBeam(ByRef MyN As Integer, ByRef DS As DesignSection, ByRef WLS() As WaleSection, ByRef tempUserCode As General_SoilCode)

            Dim FS_DL As Double
            Dim FS_LL As Double
            Dim iQ As Integer
            iQ = DS.Stages.GetUpperBound(0)
            FS_DL = tempUserCode.S(0).F_LP
            FS_LL = 1
            CalculateWalebeamLoads(MyN, DS, WLS, FS_LL, FS_DL)

        End Sub
        ''' <summary>
        ''' Computes this beam's loads for stage MyN. The support force, divided by the support's S,
        ''' is split into strong-axis and weak-axis parts by the angle between support and beam.
        ''' These parts go to the coefficient solvers over the two spans, and dead-load moments and
        ''' shears from the section are added. Mxx, Myy, Vxx and Vyy get factored sums, the support
        ''' moments stay unfactored, and P comes from SetAxialLoad.
        ''' </summary>
        Public Sub CalculateWalebeamLoads(ByRef MyN As Integer, ByRef DS As DesignSection, ByRef WLS() As WaleSection, ByRef FS_LL As Double, ByRef FS_DL As Double)

            Dim PL_X As Double
            Dim PL_Y As Double
            Dim W_X As Double
            Dim W_Y As Double
            Dim DEAD_LOAD_AXIAL As Double
            Dim PL_AXIAL As Double
            If Me.IsActive(MyN) = False Then
                Exit Sub
            End If
            Dim Part1 As Double

            Dim S1 As Double, S2 As Double

            S1 = DS.Supports(Me.Supportindex).S
            S2 = DS.MyWall(Me.Wallindex).S

            ' With a second wall in use, the force comes from the support's end that matches this
            ' beam's wall: FxST when the beam sits on the support's WallIndex, FxEND otherwise.
            ' Abs drops the sign of the force.
            If DS.UseRightWall = False Then
                Part1 = Abs(DS.Supports(Me.Supportindex).Fx(MyN) / (S1))
            Else
                If Wallindex = DS.Supports(Supportindex).WallIndex Then
                    Part1 = Abs(DS.Supports(Me.Supportindex).FxST(MyN) / (S1))
                Else
                    Part1 = Abs(DS.Supports(Me.Supportindex).FxEND(MyN) / (S1))
                End If
            End If
            Dim Lhor As Double, LY As Double

            'convert angle to radians
            Dim AA1 As Double = (DS.Supports(Me.Supportindex).Angle - Me.Angle) * PI / 180.0
            Dim MxSupLL As Double, MxSpanLL As Double, MxDead As Double, vx As Double, VxLL As Double
            Dim Mylsup As Double, mylspan As Double, MyDead As Double, vy As Double, Vyll As Double

            Dim NumBeams As Integer
            NumBeams = 1
            ' Only a section of type 1 that is not a channel and uses multiple beams sets NumBeams
            ' above 1. NumBeams multiplies the dead-load moments only.
            If WLS(Me.Index).Type = 1 Then
                If WLS(Me.Index).IsChannel = False Then

                    If WLS(Me.Index).UseMultipleBeams Then
                        NumBeams = WLS(Me.Index).nBeams
                    End If
                Else
                End If
            End If
            Me.nBeams = NumBeams
            MyScratch.WriteMSG("            Number of walers used: " & Me.nBeams)
            MyScratch.WriteMSG("            Waler's Angle: A= " & Me.Angle)
            MyScratch.WriteMSG("            Support Angle: B= " & DS.Supports(Me.Supportindex).Angle)
            ' For a point load the span is the wall's S, and the load is Part1 times that S.
            ' Example: Part1 = 100, a support angle of 30 degrees and a beam angle of 0 give AA1 =
            ' 30 degrees, so the x part is 86.6 and the y part 50.
            If Me.IsPointLoad = True Then
                Lhor = S2
                PL_AXIAL = Part1 * S2
                MyScratch.WriteMSG("            Point Load Magnitude: R= " & PL_AXIAL)
                PL_X = PL_AXIAL * Abs(Cos(AA1))
                PL_Y = PL_AXIAL * Abs(Sin(AA1))
                MyScratch.WriteMSG("            Horizontal Point Load Magnitude: Rx= R * cos(B-A)= " & PL_X)
                MyScratch.WriteMSG("            Horizontal Point Load Magnitude: Ry= R * in(B-A)= " & PL_Y)
            Else

                ' For a uniform load the span is the support's S, and Part1 itself is the load per
                ' length before the split.
                Lhor = S1
                W_X = Part1 * Abs(Cos(AA1))
                W_Y = Part1 * Abs(Sin(AA1))
                MyScratch.WriteMSG("            Uniform Load Magnitude: w= " & Part1)
                MyScratch.WriteMSG("            Horizontal Uniform Load Magnitude: Wx= w * cos(B-A)= " & W_X)
                MyScratch.WriteMSG("            Horizontal Uniform Load Magnitude: Wy= w * sin(B-A)= " & W_Y)
            End If
            MyScratch.WriteMSG("            Safety Factors for Live and Dead Loads: FS_LL= " & FS_LL & " , FS_DL= " & FS_DL)
            Me.Lx = Lhor
            MyScratch.WriteMSG("            Horizontal Spacing: Lx= " & Lhor)
            If Me.IsPointLoad = True Then

                SolvePointLoads(PL_X, Lhor, Me.BaseType, MxSpanLL, MxSupLL, VxLL)

            Else

                SolveUniformLoads(W_X, Lhor, Me.BaseType, MxSpanLL, MxSupLL, VxLL)


            End If
            ' The same LY serves as the weak-axis span for the live load and as the span of the
            ' dead-load moments and shears below.
            LY = Me.SetMyUnbracedLy(DS)
            Me.LunbracedY = LY
            'if Ly>=Lx then running beam. otherwise support beam 
            Me.Ltotal = Max(LY, Lhor)
            DEAD_LOAD_AXIAL = SetDeadLoad(DS.ProjectInfo, WLS(Me.Index))
            MyScratch.WriteMSG("            Dead Load: wDL= " & DEAD_LOAD_AXIAL)
            MyScratch.WriteMSG("            Vertical Spacing: Ly= " & LY)
            If Me.IsPointLoad = True Then

                SolvePointLoads(PL_Y, LY, Me.BaseType, mylspan, Mylsup, Vyll)

            Else
                SolveUniformLoads(W_Y, LY, Me.BaseType, mylspan, Mylsup, Vyll)

            End If

            ' The dead load is split by the beam's own angle and treated as a simple span over LY.
            ' Example: a dead load of 0.5, an angle of 90 degrees and LY = 4 give MxDead = 0.5 * 1
            ' * 16 / 8 = 1 and MyDead close to 0.
            MxDead = DEAD_LOAD_AXIAL * Sin((Me.Angle) * PI / 180) * (LY ^ 2) / 8
            MyDead = DEAD_LOAD_AXIAL * Cos((Me.Angle) * PI / 180) * (LY ^ 2) / 8

            vx = DEAD_LOAD_AXIAL * Sin((Me.Angle) * PI / 180) * LY / 2
            vy = DEAD_LOAD_AXIAL * Cos((Me.Angle * PI / 180)) * LY / 2

            Me.MxDL(MyN) = MxDead * NumBeams
            Me.MyDL(MyN) = MyDead * NumBeams

            Me.MxLLspan(MyN) = MxSpanLL
            Me.MyLLspan(MyN) = mylspan

            Me.MxLLsup(MyN) = MxSupLL
            Me.MyLLsup(MyN) = Mylsup

            Me.PLL(MyN) = SetAxialLoad(DS, MyN)

            ' Example: MxLLspan = 20, FS_LL = 1, MxDL = 1 and FS_DL = 1.3 give Mxx = 21.3. P gets
            ' only the axial live load, without a factor.
            Me.Mxx(MyN) = Me.MxLLspan(MyN) * FS_LL + Me.MxDL(MyN) * FS_DL
            Me.Myy(MyN) = Me.MyLLspan(MyN) * FS_LL + Me.MyDL(MyN) * FS_DL
            Me.P(MyN) = Me.PLL(MyN)

            Me.Vxx(MyN) = VxLL * FS_LL + vx * FS_DL
            Me.Vyy(MyN) = Vyll * FS_LL + vy * FS_DL
        End Sub

        ''' <summary>
        ''' Returns the span moment, support moment and shear of a uniform load w over span L for
        ''' the coefficient case Type1. The support moment leaves with a negative sign. Example: w =
        ''' 10, L = 4. Case 0 gives Mspan = 20, Msup = 0 and V = 20. Case 1 gives Mspan = 11.2, Msup
        ''' = -20 and V = 25.
        ''' </summary>
        Public Sub SolveUniformLoads(ByVal w As Double, ByVal L As Double, ByVal Type1 As Integer,
                               ByRef Mspan As Double, ByRef Msup As Double, ByRef V As Double)
            Select Case Type1
                Case 0  'simply supported
                    Mspan = w * L * L / 8
                    Msup = 0.0#
                    V = w * L / 2
                    MyScratch.WriteMSG("            Mspan = w * L * L / 8 = " & Mspan)
                    ' The messages print Msup * -1 before the final sign change, so the logged
                    ' value equals the negative value that is stored.
                    MyScratch.WriteMSG("            Msup= " & Msup * -1)
                    MyScratch.WriteMSG("            V= w * L / 2 = " & V)
                Case 1  'SE1 Beam with ENDS fixed
                    Mspan = 0.07 * w * L * L
                    Msup = 0.125 * w * L * L
                    V = 5 * w * L / 8
                    MyScratch.WriteMSG("            Mspan = 0.07 * w * L * L   = " & Mspan)
                    MyScratch.WriteMSG("            Msup = 0.125 * w * L * L = " & Msup * -1)
                    MyScratch.WriteMSG("            V = 5 * w * L / 8 = " & V)
                Case 2  'SE2
                    Mspan = 0.08 * w * L * L
                    Msup = 0.1 * w * L * L
                    V = 6 * w * L / 10
                    MyScratch.WriteMSG("            Mspan = 0.08 * w * L * L  = " & Mspan)
                    MyScratch.WriteMSG("            Msup = 0.1 * w * L * L = " & Msup * -1)
                    MyScratch.WriteMSG("            V = 6 * w * L / 10 = " & V)
                Case 3  'AESC 1
                    Mspan = 0.077 * w * L * L
                    Msup = 0.107 * w * L * L
                    V = 17 * w * L / 28
                    MyScratch.WriteMSG("            Mspan = 0.077 * w * L * L  = " & Mspan)
                    MyScratch.WriteMSG("            Msup = 0.107 * w * L * L = " & Msup * -1)
                    MyScratch.WriteMSG("            V = 17 * w * L / 28 = " & V)
                Case 4  'AESC 2
                    Mspan = 0.078 * w * L * L
                    Msup = 0.105 * w * L * L
                    V = 23 * w * L / 38
                    MyScratch.WriteMSG("            Mspan = 0.078 * w * L * L  = " & Mspan)
                    MyScratch.WriteMSG("            Msup = 0.105 * w * L * L = " & Msup * -1)
                    MyScratch.WriteMSG("            V = 23 * w * L / 38 = " & V)
                Case 5  'overhanged End
                    Mspan = 0.0#
                    Msup = 0.125 * w * L * L
                    V = 0.5 * w * L
                    MyScratch.WriteMSG("            Mspan = " & Mspan)
                    MyScratch.WriteMSG("            Msup = 0.125 * w * L * L = " & Msup * -1)
                    MyScratch.WriteMSG("            V = 0.5 * w * L = " & V)
                Case 6
                    Mspan = 0.033 * w * L * L
                    Msup = 0.125 * w * L * L
                    V = 0.562 * w * L
                    MyScratch.WriteMSG("            Mspan = 0.033 * w * L * L  = " & Mspan)
                    MyScratch.WriteMSG("            Msup = 0.125 * w * L * L = " & Msup * -1)
                    MyScratch.WriteMSG("            V = 0.562 * w * L = " & V)

                Case 7
                    'V1.81 Moment for Two SPAN MIDDLE and end with uniform end "1/20 wL^2 1/8 wL^2  0.55 wL"
                    Mspan = 0.05 * w * L * L
                    Msup = 0.125 * w * L * L
                    V = 0.55 * w * L
                    MyScratch.WriteMSG("            Mspan = 0.05 * w * L * L = " & Mspan)
                    MyScratch.WriteMSG("            Msup = 0.125 * w * L * L = " & Msup * -1)
                    MyScratch.WriteMSG("            V = 0.55 * w * L = " & V)

                Case 8
                    Mspan = 0.045 * w * L * L
                    Msup = 0.125 * w * L * L
                    V = 0.554 * w * L
                    MyScratch.WriteMSG("            Mspan = 0.045 * w * L * L = " & Mspan)
                    MyScratch.WriteMSG("            Msup = 0.125 * w * L * L = " & Msup * -1)
                    MyScratch.WriteMSG("            V = 0.554 * w * L = " & V)


            End Select
            ' The sign change is applied after the Select, so every case, and also an unmatched
            ' Type1, leaves with Msup negated.
            Msup = Msup * -1
        End Sub
        ''' <summary>
        ''' Point-load version of the same outputs. Example: R = 50 and L = 2 in case 3 give Mspan =
        ''' 18.7, Msup = -50 and V = 50. Types 6 to 8 match no case here, so the outputs keep the
        ''' values they came in with and only Msup changes sign.
        ''' </summary>
        Public Sub SolvePointLoads(ByVal R As Double, ByVal L As Double, ByVal Type1 As Integer, ByRef Mspan As Double, ByRef Msup As Double, ByRef V As Double)
            Select Case Type1

                Case 0
                    Mspan = 0.5 * R * L
                    Msup = 0.0#
                    V = R
                    MyScratch.WriteMSG("             Mspan= 0.5 * R * L = " & Mspan)
                    MyScratch.WriteMSG("             Msup= " & Msup * -1)
                    MyScratch.WriteMSG("             V= R= " & V)
                Case 1  'CANTILEVERED END
                    Mspan = 0.5 * R * L
                    Msup = 0
                    V = 0.5 * R
                    MyScratch.WriteMSG("             Mspan= 0.5 * R * L = " & Mspan)
                    MyScratch.WriteMSG("             Msup= " & Msup * -1)
                    MyScratch.WriteMSG("             V= 0.5 * R= " & V)
                Case 2  'both end fixed

                    Mspan = 0.5 * R * L
                    Msup = R * L
                    V = R
                    MyScratch.WriteMSG("             Mspan= 0.5 * R * L = " & Mspan)
                    MyScratch.WriteMSG("             Msup= R * L = " & Msup * -1)
                    MyScratch.WriteMSG("             V= R= " & V)
                Case 3  'AESC1

                    Mspan = 0.187 * R * L
                    Msup = 0.5 * R * L
                    V = R
                    MyScratch.WriteMSG("             Mspan= 0.187 * R * L = " & Mspan)
                    MyScratch.WriteMSG("             Msup= 0.5 * R * L = " & Msup * -1)
                    MyScratch.WriteMSG("             V= R= " & V)
                Case 4  'AESC2

                    Mspan = 0.2 * R * L
                    Msup = 0.5 * R * L
                    V = R
                    MyScratch.WriteMSG("             Mspan= 0.2 * R * L = " & Mspan)
                    MyScratch.WriteMSG("             Msup= 0.5 * R * L = " & Msup * -1)
                    MyScratch.WriteMSG("             V= R= " & V)
                Case 5
                    Mspan = 0.164 * R * L
                    Msup = 0.5 * R * L
                    V = R
                    MyScratch.WriteMSG("             Mspan= 0.164 * R * L = " & Mspan)
                    MyScratch.WriteMSG("             Msup= 0.5 * R * L = " & Msup * -1)
                    MyScratch.WriteMSG("             V= R= " & V)
            End Select
            Msup = Msup * -1
        End Sub

        ''' <summary>
        ''' Returns the weak-axis length: the support's S for type 0, the wall's S for type 1,
        ''' LuserY for type 2. Any other type falls back to the support's S, which is set before the
        ''' Select.
        ''' </summary>
        Public Function SetMyUnbracedLy(ByRef DS As DesignSection) As Double
            Dim LS As Double
            LS = DS.Supports(Me.Supportindex).S

            Select Case Me.TypeUnbracedY
                Case 0
                    LS = DS.Supports(Me.Supportindex).S
                Case 1
                    LS = DS.MyWall(Me.Wallindex).S
                Case 2
                    LS = Me.LuserY
            End Select
            SetMyUnbracedLy = LS
        End Function
        ''' <summary>
        ''' Returns the dead load per length as the section's width value (W of BM for type 0, W of
        ''' SL for type 1). It is divided by NO_Beams and converted with ConvWLtoF. A section type
        ''' other than 0 or 1 gives 0.
        ''' </summary>
        Public Function SetDeadLoad(ByRef MyI As ProjectInformation, ByRef WLS As WaleSection) As Double
            Dim NO_Beams As Double = 1.0, Width As Double = 0.0

            Select Case WLS.Type
                Case 0
                    If WLS.Type = 1 Then
                        If WLS.IsChannel = False Then
                            If WLS.UseMultipleBeams Then
                                NO_Beams = WLS.nBeams
                            End If
                        Else
                            If WLS.UseMultipleBeams Then
                                NO_Beams = Min(WLS.nBeams, 2)
                                NO_Beams = NO_Beams * 0.5
                            End If
                        End If
                    End If
                    Width = WLS.BM.W
                Case 1
                    Width = WLS.SL.W
            End Select
            Width = Width / NO_Beams
            Width = Width * MyI.ConvWLtoF
            SetDeadLoad = Width
        End Function
        ''' <summary>
        ''' Type 1 takes a share of the support's Fx for this stage with its sign. Example: Fx = 200
        ''' and Npercent = 25 give 50. Type 2 uses Nuser, and any other value gives 0.
        ''' </summary>
        Public Function SetAxialLoad(ByRef DS As DesignSection, ByRef MyN As Integer) As Double

            Dim PL_AXIAL As Double

            Dim temp1 As Double = Me.Ntype

            If temp1 = 0 Then
                PL_AXIAL = 0.0#
            ElseIf temp1 = 1 Then
                PL_AXIAL = DS.Supports(Me.Supportindex).Fx(MyN) * Me.Npercent / 100
            ElseIf temp1 = 2 Then
                PL_AXIAL = Me.Nuser
            End If
            SetAxialLoad = PL_AXIAL
        End Function
#End Region
#Region "CALCULATE CAPACITIES"
        ''' <summary>
        ''' Fills MyFS from the per-stage factors and sends the beam to the steel or concrete
        ''' routine by section type. JobName joins iDS1, "WB" and iWB. Example: 2 and 3 give "2WB3".
        ''' MyFS must have at least as many entries as FS_STR, which ResetResults in SolveWaleBeams
        ''' ensures.
        ''' </summary>
        Public Sub CalculateCapacity(ByRef WS As WaleSection, ByRef iDS1 As Integer, ByRef iWB As Integer, ByRef MySC As Steel_Code, ByRef MyC As ConcreteCode, ByRef MCONC() As StructuralMaterial, ByRef MSTL() As StructuralMaterial, ByRef MREB() As StructuralMaterial, ByRef MyI As ProjectInformation, ByRef DS As DesignSection, ByRef FS_STR() As Double)
            Dim tempDir As String
            Dim JobName As String = iDS1 & "WB" & iWB
            ' the results For the stress For a given Hsheet
            Dim myresult As String, ISCH As Boolean

            ' Set the sizes for the arrays and the output res.

            Dim SS As Integer
            SS = DS.Stages.GetUpperBound(0)
            Dim intTemp As Integer

            ISCH = False
            ' ISCH is True only for a steel channel section that uses multiple beams with nBeams
            ' equal to 2. It is passed on as the double-channel flag.
            If WS.Type = 0 Then
                If WS.IsChannel = True Then
                    If WS.UseMultipleBeams Then
                        If WS.nBeams = 2 Then
                            ISCH = True
                        End If
                    End If
                End If
            End If

            For intTemp = 0 To FS_STR.GetUpperBound(0)
                Me.MyFS(intTemp) = FS_STR(intTemp)
            Next
            If WS.Type = 0 Then
                tempDir = SteelWorldTempFiles
                If WriteTemporaryFilesInMyDocuments = True Then
                    tempDir = SteelWorldTempFiles
                End If
                CalculateSteelCap(WS, myresult, MySC, MSTL, MyI, FS_STR, tempDir, JobName, ISCH)
            ElseIf WS.Type = 1 Then
                tempDir = CaverTempFilesDirectory
                If WriteTemporaryFilesInMyDocuments = True Then
                    tempDir = CaverTempFilesDirectory
                End If
                'concrete
                CalculateConcreteCap(WS, myresult, MyC, MCONC, MREB, MyI, FS_STR, DS, tempDir, JobName)
            End If


        End Sub
        ''' <summary>
        ''' Builds two checks per stage, a span check at even index 2J and a support check at odd
        ''' index 2J+1. The checks run either as files for SteelWorld or one by one through
        ''' Analyze_SteelBeamComb. For each active stage the results of the governing check are then
        ''' stored. Example: stages 0 to 3 give 8 checks; stage 2 uses check 4 for the span and
        ''' check 5 for the support.
        ''' </summary>
        Public Sub CalculateSteelCap(ByRef WS As WaleSection, ByRef MyResult As String, ByRef MyC As Steel_Code, ByRef MSTL() As StructuralMaterial, ByRef MyI As ProjectInformation, ByRef FS_DL() As Double, ByVal tempDir As String, ByVal JobName As String, ByRef IsDoubleChannelB As Boolean)
            ' With multiple beams, nBeams comes from the section and is at least 1. A double
            ' channel analysed by SteelWorld counts as one beam, because the pair is passed as one
            ' section with IsDoubleChannelB.
            If WS.UseMultipleBeams Then
                nBeams = Max(WS.nBeams, 1)
                If MyC.UsesSteelWorld = True Then
                    If IsDoubleChannelB Then
                        nBeams = 1
                    End If
                End If
            End If
            'get the allowable stresses
            Dim aa() As SteelBeam, ck() As Beam_Check, bll() As BeamLoad
            Dim SC() As String
            Dim nsteel() As Integer, indexMATA() As Integer
            Dim J As Integer, T As Integer, T2 As Integer, R As Integer, Lsu As Integer, Lst As Integer

            'INITIALIZATIONS
            Lst = nBeams
            Lsu = IsActive.GetUpperBound(0)
            R = 2 * (Lsu + 1) - 1

            ReDim aa(R), ck(R), bll(R), nsteel(R), indexMATA(R)


            ReDim SC(R)
            Dim tempResult As String
            Dim FSJ As Double

            '=====================================================
            For J = 0 To Lsu
                T = J * 2
                aa(T) = WS.BM
                aa(T).E = Steel(WS.SteelMatIndex).E 'E
                aa(T).Fy = Steel(WS.SteelMatIndex).Ft(0) 'fy
                SC(T) = "SPAN" & J
                nsteel(T) = WS.SteelMatIndex
                indexMATA(T) = T
                FSJ = FS_DL(J)
                If MyC.IsService = True Then
                    ' The factor of 1 is kept in FSJ, so the caller's factor array, which later
                    ' beams in SolveWaleBeams also use, keeps the original value.
                    If MyC.UsesSteelWorld = False Then FSJ = 1
                End If
                'LOADS
                bll(T).Mx = FSJ * Mxx(J) / Lst
                bll(T).My = FSJ * Myy(J) / Lst
                bll(T).P = FSJ * P(J) / Lst
                bll(T).Vx = FSJ * Vxx(J) / Lst
                bll(T).Vy = FSJ * Vyy(J) / Lst
                ck(T).Ltotal = Ltotal
                ck(T).Ly = LunbracedY 'to avoid torsional effects
                ck(T).Lx = Lx
                ck(T).Lb = LunbracedY
                ck(T).Kx = 1
                ck(T).Ky = 1
                ck(T).IncludeWeight = False
                ck(T).SteelCode = MyC.Index
                ck(T).SteelIndex = WS.SteelMatIndex
                ck(T).UseAngleA = False
                ck(T).AnA = 0.0#
                ck(T).AnB = 0.0#
                ck(T).Cb = 1
                ck(T).CmX = 1
                ck(T).CmY = 1
                aa(T).DES = "W" & T
                aa(T).Name = aa(T).DES
                aa(T).Section = aa(T).Name

                'for the support

                T = T + 1
                aa(T) = WS.BM
                aa(T).E = Steel(WS.SteelMatIndex).E
                aa(T).Fy = Steel(WS.SteelMatIndex).Ft(0)
                nsteel(T) = WS.SteelMatIndex
                indexMATA(T) = T
                SC(T) = "SUP" & J
                ' The support check uses the unfactored support moments MxLLsup and MyLLsup. The
                ' axial load and the shears are the same as in the span check.
                bll(T).Mx = FSJ * MxLLsup(J) / Lst
                bll(T).My = FSJ * MyLLsup(J) / Lst
                bll(T).P = FSJ * P(J) / Lst
                bll(T).Vx = FSJ * Vxx(J) / Lst
                bll(T).Vy = FSJ * Vyy(J) / Lst
                ' The support check uses 0.5 for all four lengths, while the span check uses the
                ' beam's Ltotal, LunbracedY and Lx.
                ck(T).Ltotal = 0.5
                ck(T).Ly = 0.5 'to avoid torsional effects
                ck(T).Lx = 0.5
                ck(T).Lb = 0.5
                ck(T).Kx = 1
                ck(T).Ky = 1
                ck(T).IncludeWeight = False
                ck(T).SteelCode = MyC.Index
                ck(T).SteelIndex = WS.SteelMatIndex
                ck(T).UseAngleA = False
                ck(T).AnA = 0.0#
                ck(T).AnB = 0.0#
                ck(T).Cb = 1
                ck(T).CmX = 1
                ck(T).CmY = 1
                aa(T).DES = "W" & T
                aa(T).Name = aa(T).DES
                aa(T).Section = aa(T).Name

            Next
            'ANALYSIS--------------
            If MyC.UsesSteelWorld = True Then
                Dim MyS As New SteelWorld
                MyS.GenerateFiles_MultipleBeams(MyC.Index, bll, aa, MSTL, MyI, tempDir, SC, JobName, ck, "Wale beam capacity calculations for one beam in: " & Name & "(No of beams=" & nBeams & ")", nsteel, indexMATA, IsDoubleChannelB)

            Else
                For J = 0 To aa.GetUpperBound(0)

                    Analyze_SteelBeamComb(aa(J), bll(J), ck(J), tempResult, MyC, MyI.UnitSystem, nsteel(J), IsDoubleChannelB)
                Next
            End If
            'OK GET THE RESULTS---------------------------------

            'the results of the stress check
            Dim tta As Double
            Dim TR11 As Integer

            For J = 0 To Lsu

                If IsActive(J) = True Then
                    tta = FS_DL(J)
                    If MyC.IsService = True Then
                        If MyC.UsesSteelWorld = False Then tta = 1
                    End If
                    T = J * 2
                    T2 = T + 1
                    ' The check with the larger stress ratio governs the stage, and on a tie the
                    ' span check wins. Its capacities are multiplied by nBeams and divided by the
                    ' factor, giving whole-set values on the same basis as Mxx and P. Example: Pa
                    ' = 300, nBeams = 2 and tta = 1.5 give PULT = 400.
                    If ck(T).StressCheck >= ck(T2).StressCheck Then
                        TR11 = T
                    Else
                        TR11 = T2
                    End If
                    StressCheck(J) = ck(TR11).StressCheck
                    PULT(J) = ck(TR11).Pa * nBeams / tta
                    MxULT(J) = ck(TR11).MaX * nBeams / tta
                    MyULT(J) = ck(TR11).MaY * nBeams / tta
                    VxULT(J) = ck(TR11).VcapXX * nBeams / tta
                    VyULT(J) = ck(TR11).VcapYY * nBeams / tta
                    ' A capacity of zero leaves its ratio at 100. Example: Mxx = 50 and MxULT =
                    ' 200 give 0.25; the larger of the two axis ratios becomes StressCheckM.
                    Dim stt1 As Double = 100.0, stt2 As Double = 100.0
                    If MxULT(J) <> 0 Then stt1 = Abs((Mxx(J)) / (MxULT(J)))
                    If MyULT(J) <> 0 Then stt2 = Abs((Myy(J)) / (MyULT(J)))
                    StressCheckM(J) = Max(stt1, stt2)
                    ' The shear ratio is chosen on its own, so it may come from the other check
                    ' than the stress ratio.
                    If ck(T).StressCheckV >= ck(T2).StressCheckV Then
                        TR11 = T
                    Else
                        TR11 = T2
                    End If
                    StressCheckV(J) = ck(TR11).StressCheckV

                Else
                    StressCheck(J) = 0.0#
                    StressCheckM(J) = 0.0#
                    StressCheckV(J) = 0.0#
                End If
            Next J 'Next Support (each line)

        End Sub
        ''' <summary>
        ''' Concrete version of the capacity steps. Here nBeams is a local fixed at 1, not the
        ''' field. Loads always take the stage factor, and the strong-axis moment is negated. Checks
        ''' run only when the code uses Caver; otherwise ck keeps its default values.
        ''' </summary>
        Public Sub CalculateConcreteCap(ByRef WS As WaleSection, ByRef MyResult As String, ByRef MyC As ConcreteCode, ByRef MC() As StructuralMaterial, ByRef MREB() As StructuralMaterial, ByRef MyI As ProjectInformation, ByRef FS_DL() As Double, ByRef DS As DesignSection, ByVal tempDir As String, ByVal JobName As String)

            Dim J As Integer, T As Integer, T2 As Integer, R As Integer, Lsu As Integer, nBeams As Integer = 1

            'INITIALIZATIONS
            Lsu = IsActive.GetUpperBound(0)
            R = 2 * (Lsu + 1) - 1
            Dim SL() As SteelBeam
            Dim cck As Concrete_Check, ck() As Concrete_Check
            Dim bll() As BeamLoad
            Dim SC() As String
            Dim nsteel() As Integer, indexMATA() As Integer
            ReDim SL(R), ck(R), bll(R), nsteel(R), indexMATA(R)
            ReDim SC(R)

            '=====================================================
            For J = 0 To Lsu
                T = J * 2
                SL(T) = WS.BM
                SC(T) = "SPAN" & J
                nsteel(T) = WS.SteelMatIndex
                indexMATA(T) = T
                'LOADS
                bll(T).Mx = -FS_DL(J) * Mxx(J) / nBeams
                bll(T).My = FS_DL(J) * Myy(J) / nBeams
                bll(T).P = FS_DL(J) * P(J) / nBeams
                bll(T).Vx = FS_DL(J) * Vxx(J) / nBeams
                bll(T).Vy = FS_DL(J) * Vyy(J) / nBeams
                ck(T).Ltotal = Ltotal
                ck(T).Ly = LunbracedY 'to avoid torsional effects
                ck(T).Lx = Lx
                ck(T).Kx = 1
                ck(T).Ky = 1
                ck(T).IncludeWeight = False
                ck(T).UseAngleA = False
                ck(T).AnA = 0.0#
                ck(T).AnB = 0.0#

                T = T + 1
                SL(T) = WS.BM

                nsteel(T) = WS.SteelMatIndex
                indexMATA(T) = T
                SC(T) = "SUP" & J
                bll(T).Mx = -FS_DL(J) * MxLLsup(J) / nBeams
                bll(T).My = FS_DL(J) * MyLLsup(J) / nBeams
                bll(T).P = FS_DL(J) * P(J) / nBeams
                bll(T).Vx = FS_DL(J) * Vxx(J) / nBeams
                bll(T).Vy = FS_DL(J) * Vyy(J) / nBeams
                ck(T).Ltotal = 0.5
                ck(T).Ly = 0.5 'to avoid torsional effects
                ck(T).Lx = 0.5
                ck(T).Kx = 1
                ck(T).Ky = 1
                ck(T).IncludeWeight = False
                ck(T).UseAngleA = False
                ck(T).AnA = 0.0#
                ck(T).AnB = 0.0#
            Next
            'ANALYSIS--------------
            If MyC.UseCaver = True Then
                Dim MyS As New CaverConcrete
                'CHECK ALL SPANS------
                MyS.GenerateFiles_OneSlabGeneral(WS.SL, False, False, bll, cck, ck, False, False, 1, 0, 0, MC, MREB, MyC, MyI, tempDir, JobName)
            End If

            'OK GET THE RESULTS---------------------------------

            'the results of the stress check

            Dim stt1 As Double, stt2 As Double, tr2 As Integer
            For J = 0 To Lsu
                If IsActive(J) = True Then
                    T = J * 2
                    T2 = T + 1
                    ' Capacities are divided by the stage factor so that they compare with the
                    ' factored loads. FS_DL is 1 for stages that set no factor.
                    ck(T).Pcap = ck(T).Pcap / FS_DL(J)
                    ck(T).McapXbot = ck(T).McapXbot / FS_DL(J)
                    ck(T).McapXtop = ck(T).McapXtop / FS_DL(J)
                    ck(T).VcapX = ck(T).VcapX / FS_DL(J)
                    ck(T).VcapY = ck(T).VcapY / FS_DL(J)
                    ck(T2).Pcap = ck(T2).Pcap / FS_DL(J)
                    ck(T2).McapXbot = ck(T2).McapXbot / FS_DL(J)
                    ck(T2).McapXtop = ck(T2).McapXtop / FS_DL(J)
                    ck(T2).VcapX = ck(T2).VcapX / FS_DL(J)
                    ck(T2).VcapY = ck(T2).VcapY / FS_DL(J)

                    ' Both checks are kept in SLCHECK for the results table. The larger stress
                    ' ratio picks the governing check, while the shear ratio is the larger VX
                    ' ratio of the two.
                    SLCHECK(0, J) = ck(T) 'span
                    SLCHECK(1, J) = ck(T2) 'sup
                    If ck(T).StressCheck >= ck(T2).StressCheck Then
                        tr2 = T
                    Else
                        tr2 = T2
                    End If
                    StressCheck(J) = ck(tr2).StressCheck
                    StressCheckV(J) = Max(ck(T).StressCheckVX, ck(T2).StressCheckVX)
                    PULT(J) = ck(tr2).Pcap
                    MxULT(J) = ck(tr2).McapXbot
                    ' McapYbot is not divided above, so it is divided by the factor here.
                    MyULT(J) = ck(tr2).McapYbot / FS_DL(J)
                    stt1 = 100.0
                    stt2 = 100.0
                    If MxULT(J) <> 0 Then stt1 = Abs((Mxx(J)) / (MxULT(J)))
                    If MyULT(J) <> 0 Then stt2 = Abs((Myy(J)) / (MyULT(J)))
                    StressCheckM(J) = Max(stt1, stt2)
                    ' For concrete the moment ratio is folded into StressCheck, so the overall
                    ' ratio is never below the moment ratio.
                    StressCheck(J) = Max(StressCheck(J), StressCheckM(J))
                Else
                    StressCheck(J) = 0.0#
                    StressCheckM(J) = 0.0#
                    StressCheckV(J) = 0.0#
                End If
            Next J 'Next Support (each line)


        End Sub
        ''' <summary>
        ''' Returns the beam's angle in degrees for the support type and wall layout. For steel the
        ''' start value is the support's angle when Auto_Angle is set, or wls.Beta otherwise. Most
        ''' support types then replace it with 0, 180 or an offset from it. Concrete uses only the
        ''' sign of cos(support angle) and the wall layout; Auto_Angle and Beta play no part.
        ''' </summary>
        Public Function Find_Angle(ByRef DS As DesignSection, ByRef wls As WaleSection) As Double
            'Angle with the +X axis+ * adds length

            Dim DA1 As Double, A2 As Double
            Dim ISup As Integer
            Dim A4 As Double, cos2 As Double
            ISup = Me.Supportindex

            ' Cos(A2) is positive for support angles below 90 degrees, such as 60, and zero or
            ' negative from 90 to 270 degrees. Most branches below use this sign to choose between
            ' 0 and 180.
            A2 = DS.Supports(ISup).Angle * PI / 180.0
            If wls.Type = 0 Then 'steel
                If wls.Auto_Angle Then
                    DA1 = DS.Supports(ISup).Angle
                Else
                    DA1 = wls.Beta
                End If
                A4 = DA1 * PI / 180.0
                cos2 = Cos(A4)
                Select Case DS.Supports(ISup).Type

                    Case 0  'raker
                        'ANGLE=0 IF LEFT SIDE, 180 IF RIGHT SIDE
                        If DS.UseRightWall = True Then
                            ' With two different walls at the support's ends, a steel raker gets
                            ' 180 on wall 0 and 0 on the other wall. The jump to label_1 then
                            ' skips the remaining raker rules.
                            If DS.Supports(ISup).WallIndex >= 0 And DS.Supports(ISup).WallIndexEnd >= 0 And DS.Supports(ISup).WallIndex <> DS.Supports(ISup).WallIndexEnd Then
                                'LEFT OR RIGHT WALL
                                If Wallindex = 0 Then
                                    DA1 = 180.0

                                Else
                                    DA1 = 0.0
                                End If
                                GoTo label_1
                            End If
                        End If
                        ' Multiple beams with an nBeams other than 1 keep the start angle
                        ' unchanged. nBeams equal to 1 goes on to the single-section rules at L0.
                        If wls.UseMultipleBeams = True Then
                            If wls.nBeams = 1 Then
                                GoTo L0
                            End If
                            GoTo label_1


                        End If
L0:
                        If wls.IsChannel = False Then
                            If cos2 > 0 Then
                                DA1 = 0.0#
                            Else
                                DA1 = 180.0
                            End If
                        Else 'channel
                            ' A single channel is turned by -90 degrees from the start angle
                            ' whatever the sign of the cosine. Example: 30 becomes -60.
                            If cos2 > 0 Then
                                DA1 = DA1 - 90.0
                            Else
                                DA1 = DA1 - 90.0#
                            End If
                        End If

label_1:
                        'it is either left or right wall
                    Case 1 'line of walebeam
                        ' Example: a support angle of 120 gives -60. The two-wall rule that
                        ' follows replaces this with 0 or 180.
                        DA1 = DS.Supports(ISup).Angle - 180.0
                        If DS.UseRightWall = True Then
                            If DS.Supports(ISup).WallIndex >= 0 And DS.Supports(ISup).WallIndex <> DS.Supports(ISup).WallIndexEnd And DS.Supports(ISup).WallIndexEnd >= 0 Then
                                If Wallindex = 0 Then
                                    DA1 = 0.0#
                                Else
                                    DA1 = 180.0#
                                End If
                            End If
                        End If
                    Case 2 'strut
                        'ANGLE=0 IF LEFT SIDE, 180 IF RIGHT SIDE
                        If Cos(A2) > 0 Then
                            DA1 = 180.0#
                        Else
                            DA1 = 0.0#
                        End If


                    Case 3
                        'raker on wall
                        If Cos(A2) > 0 Then
                            DA1 = 180.0#
                        Else
                            DA1 = 0.0#
                        End If
                        If DS.UseRightWall = True Then
                            If DS.Supports(ISup).WallIndex >= 0 And DS.Supports(ISup).WallIndexEnd >= 0 And DS.Supports(ISup).WallIndex <> DS.Supports(ISup).WallIndexEnd Then
                                If Wallindex = 0 Then
                                    DA1 = 0.0#
                                Else
                                    DA1 = 180.0#
                                End If
                            End If
                        End If
                    Case 4 'Strut CABLE ANCHOR
                        If Cos(A2) > 0 Then
                            DA1 = 180.0#
                        Else
                            DA1 = 0.0#
                        End If
                    ' Type 5 keeps the steel start angle.
                    Case 5
                        'angle is kept
                End Select
            Else 'concrete
                Select Case DS.Supports(ISup).Type

                    Case 0  'raker
                        'ANGLE=0 IF LEFT SIDE, 180 IF RIGHT SIDE
                        If DS.UseRightWall = False Or DS.Supports(ISup).WallIndexEnd < -1 Then
                            If Cos(A2) > 0 Then
                                DA1 = 0.0#
                            Else
                                DA1 = 180.0#
                            End If

                        Else
                            ' Only for concrete: a raker with two distinct end walls gets 180 on
                            ' wall 0, and otherwise the cosine sign decides.
                            If DS.Supports(ISup).WallIndex >= 0 And DS.Supports(ISup).WallIndexEnd >= 0 And DS.Supports(ISup).WallIndex <> DS.Supports(ISup).WallIndexEnd Then
                                'LEFT OR RIGHT WALL
                                If Me.Wallindex = 0 Then
                                    DA1 = 180.0

                                Else
                                    DA1 = 0.0
                                End If

                            Else
                                If Cos(A2) > 0 Then
                                    DA1 = 0.0#
                                Else
                                    DA1 = 180.0#
                                End If

                            End If
                        End If

                    Case 1 'line of walebeam
                        If DS.UseRightWall = False Or DS.Supports(ISup).WallIndexEnd < -1 Then
                            If Cos(A2) > 0 Then
                                DA1 = 180.0#
                            Else
                                DA1 = 0.0#
                            End If

                        Else
                            If DS.Supports(ISup).WallIndex >= 0 And DS.Supports(ISup).WallIndexEnd >= 0 And DS.Supports(ISup).WallIndex <> DS.Supports(ISup).WallIndexEnd Then
                                If Wallindex = 0 Then
                                    DA1 = 0.0#
                                Else
                                    DA1 = 180.0#
                                End If


                            Else
                                If Cos(A2) > 0 Then
                                    DA1 = 180
                                Else
                                    DA1 = 0
                                End If
                            End If
                        End If
                    Case 2 'strut
                        'ANGLE=0 IF LEFT SIDE, 180 IF RIGHT SIDE
                        If Cos(A2) > 0 Then
                            DA1 = 180.0#
                        Else
                            DA1 = 0.0#
                        End If


                    Case 3
                        'raker on wall
                        If DS.UseRightWall = False Or DS.Supports(ISup).WallIndexEnd < -1 Then
                            If Cos(A2) > 0 Then
                                DA1 = 180.0#
                            Else
                                DA1 = 0.0#
                            End If

                        Else
                            If DS.Supports(ISup).WallIndex >= 0 And DS.Supports(ISup).WallIndexEnd >= 0 And DS.Supports(ISup).WallIndex <> DS.Supports(ISup).WallIndexEnd Then
                                If Wallindex = 0 Then
                                    DA1 = 0.0#
                                Else
                                    DA1 = 180.0#
                                End If


                            Else
                                If Cos(A2) > 0 Then
                                    DA1 = 180.0#
                                Else
                                    DA1 = 0.0#
                                End If
                            End If
                        End If
                    Case 4 'Strut CABLE ANCHOR
                        If Cos(A2) > 0 Then
                            DA1 = 180.0#
                        Else
                            DA1 = 0.0#
                        End If
                        'ANGLE=0 IF LEFT SIDE, 180 IF RIGHT SIDE
                    Case 5
                        If DS.UseRightWall = False Or DS.Supports(ISup).WallIndexEnd < -1 Then
                            If Cos(A2) > 0 Then
                                DA1 = 0.0#
                            Else
                                DA1 = 180.0#
                            End If

                        Else
                            If DS.Supports(ISup).WallIndex >= 0 And DS.Supports(ISup).WallIndexEnd >= 0 And DS.Supports(ISup).WallIndex <> DS.Supports(ISup).WallIndexEnd Then
                                If Wallindex = 0 Then
                                    DA1 = 180.0#
                                Else
                                    DA1 = 0.0#
                                End If


                            Else
                                If Cos(A2) > 0 Then
                                    DA1 = 0.0#
                                Else
                                    DA1 = 180.0#
                                End If
                            End If

                        End If

                End Select

            End If
            ' DA1 is returned in degrees. Callers convert it to radians where needed.
            Find_Angle = DA1
        End Function

#End Region

        '1. Set the height on the proper stage
        '2. Fix the horizontal displacement
        Public Sub PassSupportCoordinates(ByRef DS As DesignSection, ByRef iSt As Integer, ByRef wls() As WaleSection, ByRef WBindex As Integer)
            ' Places the beam next to its support. The angle is set by Find_Angle. EE2 is the
            ' distance from the support point to the beam's centre along that angle, made of half
            ' the depth plus the half-width of the group of beams times |tan(angle)|. x then comes
            ' from a wall or surface reference plus EE2 * cos(angle), and z from the support's Z
            ' plus EE2 * sin(angle). Finally this beam's index WBindex is written onto the
            ' support.
            Dim AA As Double
            Dim ACTW As Integer

            Dim OS As Double
            Dim BB As Double, DD As Double, EE As Double, FF As Double
            Dim EB As Double, EA As Double, FF1 As Double, EE2 As Double
            Dim ck As Integer
            ACTW = wls(Me.Index).nBeams

            ck = Me.Supportindex

            Dim BB9 As Double
            'find angle
            BB9 = DS.Supports(ck).Angle * PI / 180
            ' Cclear and the section sizes are multiplied by ConvDX so that they are in drawing
            ' distance units before being added to coordinates.
            OS = wls(Me.Index).Cclear
            'find support coordinates
            If wls(Me.Index).Type = 0 Then 'STEEL
                DD = wls(Me.Index).BM.bf
                EE = wls(Me.Index).BM.d

            ElseIf wls(Me.Index).Type = 1 Then
                DD = wls(Me.Index).SL.Bf
                EE = wls(Me.Index).SL.D
            End If
            DD = DD * DS.ProjectInfo.ConvDX
            EE = EE * DS.ProjectInfo.ConvDX
            OS = OS * DS.ProjectInfo.ConvDX ' in distance units
            Me.Angle = Find_Angle(DS, wls(Me.Index)) 'in degrees
            '****************************
            EA = Me.Angle

            AA = 90 - EA
            AA = AA * PI / 180
            BB = EA * PI / 180


            EB = EE / 2 * Cos(BB)  'x-diff for depth
            FF = DD / 2 * Sin(BB)  'z-diff for depth

            ' Half the width of the group: the half-gaps between beams plus half of one beam.
            ' Example: two beams, DD = 0.2 and OS = 0.1 give 0.5 * 0.3 + 0.1 = 0.25.
            FF1 = (ACTW - 1) * (DD + OS) / 2 + DD / 2 ' half lengths of beam and half the space inbetween 

            ' At an angle of 0, EE2 is only half the depth. Example: EE = 0.4 gives 0.2, so the
            ' beam's x is the reference plus 0.2, or minus 0.2 at 180 degrees.
            EE2 = FF1 * Abs(Tan(BB)) + EE / 2
            Dim MyP2 As Dpoint, MyS As Dpoint

            ' MyS is the first point of the left stage surface. MyP2 gets the right one only when
            ' a second wall is used; otherwise it stays at its default unless the slave branch
            ' sets its X.
            MyS = DS.Stages(iSt).SurfaceR(0)
            If DS.UseRightWall = True Then
                MyP2 = DS.StagesR(iSt).SurfaceR(0)
            End If
            Dim WXX As Double
            WXX = DS.MyWall(Me.Wallindex).X
            ' For a slave support, the support's own X replaces both the wall X and the left
            ' surface X. For a beam on the end wall, WXX becomes the far end of the support: X -
            ' Lfree * cos(angle).
            If DS.Supports(Me.Supportindex).IsSlave = True Then
                WXX = DS.Supports(Me.Supportindex).X
                MyS.X = WXX
                Select Case DS.Supports(Me.Supportindex).Type
                    Case 3, 1, 0
                        If DS.Supports(Me.Supportindex).WallIndexEnd >= 0 Then
                            'could be left or right wall
                            If Me.Wallindex = DS.Supports(Me.Supportindex).WallIndexEnd Then
                                WXX = DS.Supports(Me.Supportindex).X - DS.Supports(Me.Supportindex).Lfree * Cos(DS.Supports(Me.Supportindex).Angle * PI / 180)
                            End If
                            MyP2.X = DS.Supports(Me.Supportindex).X - DS.Supports(Me.Supportindex).Lfree * Cos(DS.Supports(Me.Supportindex).Angle * PI / 180)
                        End If
                End Select
            End If

            '-------------------------------------------------------
            Select Case DS.Supports(ck).Type

                Case 0, 5  'raker
                    'angles all in radians
                    'ANGLE=0 IF LEFT SIDE, 180 IF RIGHT SIDE
                    If DS.UseRightWall = False Or DS.Supports(ck).WallIndexEnd < -1 Then
                        If Cos(BB9) < 0.0# Then
                            Me.x = WXX + EE2 * Cos(BB)
                        Else
                            Me.x = MyS.X + EE2 * Cos(BB)
                        End If
                    Else
                        If DS.Supports(ck).WallIndex >= 0 And DS.Supports(ck).WallIndexEnd >= 0 And DS.Supports(ck).WallIndex <> DS.Supports(ck).WallIndexEnd Then
                            'LEFT OR RIGHT WALL
                            If Me.Wallindex = 0 Then
                                Me.x = WXX + EE2 * Cos(BB)

                            Else
                                Me.x = MyP2.X + EE2 * Cos(BB)
                            End If


                        Else
                            If Cos(BB9) < 0.0# Then
                                Me.x = WXX + EE2 * Cos(BB)
                            Else
                                If Me.Wallindex = 0 Then
                                    Me.x = MyS.X + EE2 * Cos(BB)
                                Else
                                    Me.x = MyP2.X + EE2 * Cos(BB)
                                End If

                            End If
                        End If
                    End If
                Case 1 'line of walebeam

                    If DS.UseRightWall = False Or DS.Supports(ck).WallIndexEnd < -1 Then
                        If Cos(BB9) > 0.0# Then
                            Me.x = WXX + EE2 * Cos(BB)
                        Else
                            Me.x = MyS.X + EE2 * Cos(BB)
                        End If

                    Else
                        If DS.Supports(Me.Supportindex).WallIndex >= 0 And DS.Supports(Me.Supportindex).WallIndexEnd >= 0 And DS.Supports(ck).WallIndex <> DS.Supports(Me.Supportindex).WallIndexEnd Then
                            'LEFT OR RIGHT WALL
                            If Me.Wallindex = 0 Then
                                Me.x = MyS.X + EE2 * Cos(BB)


                            Else
                                Me.x = WXX + EE2 * Cos(BB)
                            End If


                        Else
                            If Cos(BB9) > 0.0# Then
                                Me.x = WXX + EE2 * Cos(BB)
                            Else
                                Me.x = MyS.X + EE2 * Cos(BB)
                            End If
                        End If

                    End If


                Case 2, 4 'Strut
                    'ANGLE=0 IF LEFT SIDE, 180 IF RIGHT SIDE
                    If Cos(BB9) > 0.0# Then
                        Me.x = WXX + EE2 * Cos(BB)
                    Else
                        If Me.Wallindex = 0 Then
                            Me.x = MyS.X + EE2 * Cos(BB)
                        Else
                            Me.x = MyP2.X + EE2 * Cos(BB)
                        End If
                    End If
                Case 3 'raker on wall
                    'it could be either the left or the right wall
                    If DS.UseRightWall = False Or DS.Supports(ck).WallIndexEnd < -1 Then
                        If Cos(BB9) > 0.0# Then
                            Me.x = WXX + EE2 * Cos(BB)
                        Else
                            Me.x = MyS.X + EE2 * Cos(BB)
                        End If

                    Else
                        If DS.Supports(Me.Supportindex).WallIndex >= 0 And DS.Supports(Me.Supportindex).WallIndexEnd >= 0 And DS.Supports(Me.Supportindex).WallIndex <> DS.Supports(Me.Supportindex).WallIndexEnd Then
                            'LEFT OR RIGHT WALL
                            If Me.Wallindex = 0 Then
                                Me.x = MyS.X + EE2 * Cos(BB)
                            Else
                                Me.x = WXX + EE2 * Cos(BB)
                            End If


                        Else
                            If Cos(BB9) > 0.0# Then
                                Me.x = WXX + EE2 * Cos(BB)
                            Else
                                If Me.Wallindex = 0 Then
                                    Me.x = MyS.X + EE2 * Cos(BB)
                                Else
                                    Me.x = MyP2.X + EE2 * Cos(BB)
                                End If
                            End If
                        End If
                    End If
            End Select
            ' A concrete section with Auto_Internal on a wall of type 4 puts x at the wall's X
            ' plus half its W, replacing the x chosen above.
            If wls(Me.Index).Type = 1 Then
                If wls(Me.Index).Auto_Internal = True Then
                    If DS.MyWall(Me.Wallindex).WallType = 4 Then
                        Me.x = DS.MyWall(Me.Wallindex).X + DS.MyWall(Me.Wallindex).W / 2
                    End If

                End If
            End If

            Me.z = DS.Supports(ck).Z + EE2 * Sin(BB)

            ' tempXface moves x by half the depth toward the sign of cos(angle). Example: 0
            ' degrees gives x + EE / 2, and 180 degrees gives x - EE / 2.
            Me.tempXface = Me.x + EE * Cos(BB) / Abs(Cos(BB)) / 2
            Try
                ' The link goes to the support end that matches this beam's wall. If the wall
                ' matches neither end, nothing is written.
                If Wallindex = DS.Supports(Supportindex).WallIndex Then
                    DS.Supports(Supportindex).WaleBeamIndex = WBindex
                ElseIf Wallindex = DS.Supports(Supportindex).WallIndexEnd Then
                    DS.Supports(Supportindex).WaleBeamIndexEnd = WBindex
                End If
            Catch ex As Exception

            End Try

        End Sub
        ''' <summary>
        ''' Draws the beam for stage MyN at screen coordinates. x and z are mapped with Xo, Zo,
        ''' Xmin, Ymax and the two scales; z is flipped because screen rows grow downward. Steel
        ''' beams are drawn one section per beam with the angle in degrees, while channels and
        ''' concrete sections are drawn once. Any error jumps to L0 and the beam is skipped with no
        ''' message.
        ''' </summary>
        Public Sub Draw(ByRef g As System.Drawing.Graphics, ByRef MyG As GraphSetting, ByRef SCLP As Double, ByRef SCL As Double, ByRef Xo As Integer, ByRef Zo As Integer,
                        ByRef WLS() As WaleSection, ByRef DS As DesignSection, ByRef MyN As Integer, ByRef ShowStressCheckB As Boolean, ByRef ShowSTRmaxB As Boolean,
                        ByRef ShowSTRmaxGlobalB As Boolean)
            On Error GoTo L0
            Dim PColor As System.Drawing.Color = Color.LightGray
            Dim BorderColor As System.Drawing.Color = Color.Black
            ' The fill colour comes from the largest stress ratio chosen by ReturnMaxSTR, only for
            ' an active stage that has been calculated. Steel beams also use that colour for the
            ' border.
            If ShowStressCheckB = True Then
                If Me.IsActive(MyN) = True Then
                    If DS.Stages(MyN).IsCalculated = True Then
                        Dim SR As Double = Me.ReturnMaxSTR(MyN, ShowSTRmaxB, ShowSTRmaxGlobalB)
                        PColor = ModMain.interpolatedColor(SR)
                        If WLS(Me.Index).Type = 0 Then
                            BorderColor = PColor
                        End If
                    End If
                End If
            End If

            Dim X2 As Double, YO As Double, H2 As Double
            Dim XV1() As Double, YV1() As Double, dx As Double, dy As Double, tx As Double
            Dim atemp As Double, [ON] As Integer
            Dim gt As Double

            Dim nBeams As Integer
            nBeams = Me.nBeams
            If WLS(Me.Index).UseMultipleBeams = False Then nBeams = 1

            Dim cl As Double = WLS(Me.Index).Cclear
            cl = cl * DS.ProjectInfo.ConvDX
            If WLS(Index).Type = 0 Then
                H2 = WLS(Me.Index).BM.bf
            End If
            H2 = H2 * DS.ProjectInfo.ConvDX

            Dim ShowStressCheck As Boolean = False
            ' An inactive stage is drawn with an empty fill and a dark gray border, and
            ' ShowStressCheck is passed as True.
            If Me.IsActive(MyN) = False Then
                PColor = System.Drawing.Color.Empty
                BorderColor = Color.DarkGray
                ShowStressCheck = True

            End If

            Dim C1 As Integer
            C1 = Me.Index

            ' Example: Xo = 10, x = 5, Xmin = 1 and SCL = 20 give X2 = 10 + 4 * 20 = 90.
            X2 = Xo + (x - MyG.Xmin) * SCL
            YO = Zo + (MyG.Ymax - z) * MyG.ScaleY
            ReDim XV1(nBeams - 1), YV1(nBeams - 1)
            XV1(0) = x
            YV1(0) = z
            '*************************************
            atemp = Angle 'It is in degrees not radians
            gt = Angle * PI / 180
            ' The angle is corrected for unequal horizontal and vertical scales: atan(ScaleY *
            ' tan(angle) / SCL). With equal scales it is unchanged.
            gt = Math.Atan(MyG.ScaleY * Math.Tan(gt) / SCL)
            tx = (nBeams - 1) * (H2 + cl) / 2

            dx = tx * Cos(gt)
            dy = tx * Sin(gt)

            If WLS(C1).Type = 0 Then
                If nBeams > 1 Then
                    ' Several steel beams are spaced by one width plus the clear gap across the
                    ' corrected angle. The first one is offset from x and z, and each next one
                    ' steps by dx and -dy.
                    dx = (cl + H2) * Sin(gt)
                    dy = (cl + H2) * Cos(gt)
                    XV1(0) = x - dy
                    YV1(0) = z + dx
                    For [ON] = 1 To nBeams - 1
                        XV1([ON]) = XV1([ON] - 1) + dx
                        YV1([ON]) = YV1([ON] - 1) - dy
                    Next
                End If
            End If


            Select Case WLS(C1).Type

                Case 0

                    gt = Angle
                    If WLS(C1).IsChannel = True Then
                        ' These flags are written onto the shared section's BM before drawing, so
                        ' the section keeps them after this call. A pair of channels is drawn as
                        ' one section, with the clear gap passed as the bolt width.
                        WLS(C1).BM.IsBeam = False
                        WLS(C1).BM.IsChannel = True
                        If WLS(C1).nBeams = 2 And WLS(C1).UseMultipleBeams = True Then
                            Dim bolwidth As Double
                            Dim BOLCHECK As Boolean
                            BOLCHECK = True
                            bolwidth = WLS(C1).Cclear

                            Draw_SteelBeamSection(WLS(C1).BM, gt, g, SCLP, X2, YO, PColor, PColor, BOLCHECK, bolwidth, ShowStressCheck, BorderColor)
                        Else 'just one channel
                            Draw_SteelBeamSection(WLS(C1).BM, gt, g, SCLP, X2, YO, PColor, PColor, False, 0, ShowStressCheck, BorderColor)
                        End If
                    Else
                        WLS(C1).BM.IsBeam = True
                        WLS(C1).BM.IsChannel = False
                        For [ON] = 0 To nBeams - 1
                            X2 = Xo + (XV1([ON]) - MyG.Xmin) * SCL
                            YO = Zo + (MyG.Ymax - YV1([ON])) * MyG.ScaleY
                            Draw_SteelBeamSection(WLS(C1).BM, gt, g, SCLP, X2, YO, PColor, PColor, False, 0, ShowStressCheck, BorderColor)
                        Next
                    End If


                Case 1
                    Draw_SlabSection(g, WLS(C1).SL, atemp, X2, YO, SCLP, PColor, BorderColor, ShowStressCheck)


            End Select
L0:
        End Sub
        ''' <summary>
        ''' Same steps as the array overload, with the section passed directly. Changes to either
        ''' overload need the same change in the other.
        ''' </summary>
        Public Sub Draw(ByRef g As System.Drawing.Graphics, ByRef MyG As GraphSetting, ByRef SCLP As Double, ByRef SCL As Double, ByRef Xo As Integer, ByRef Zo As Integer,
                        ByRef WLS As WaleSection, ByRef DS As DesignSection, ByRef MyN As Integer, ByRef ShowStressCheckB As Boolean, ByRef ShowSTRmaxB As Boolean,
                        ByRef ShowSTRmaxGlobalB As Boolean)
            On Error GoTo L0
            Dim PColor As System.Drawing.Color = Color.LightGray
            Dim BorderColor As System.Drawing.Color = Color.Black
            If ShowStressCheckB = True Then
                If Me.IsActive(MyN) = True Then
                    If DS.Stages(MyN).IsCalculated = True Then
                        Dim SR As Double = Me.ReturnMaxSTR(MyN, ShowSTRmaxB, ShowSTRmaxGlobalB)
                        PColor = ModMain.interpolatedColor(SR)
                        If WLS.Type = 0 Then
                            BorderColor = PColor

                        End If
                    End If
                End If
            End If


            Dim X2 As Double, YO As Double, H2 As Double
            Dim XV1() As Double, YV1() As Double, dx As Double, dy As Double, tx As Double
            Dim atemp As Double, [ON] As Integer
            Dim gt As Double

            Dim nBeams As Integer
            nBeams = Me.nBeams
            If WLS.UseMultipleBeams = False Then nBeams = 1

            Dim cl As Double = WLS.Cclear
            cl = cl * DS.ProjectInfo.ConvDX
            If WLS.Type = 0 Then
                H2 = WLS.BM.bf
            End If
            H2 = H2 * DS.ProjectInfo.ConvDX
            Dim ShowStressCheck As Boolean = False
            If Me.IsActive(MyN) = False Then
                PColor = System.Drawing.Color.Empty
                BorderColor = Color.DarkGray
                ShowStressCheck = True

            End If
            Dim C1 As Integer
            C1 = Me.Index

            X2 = Xo + (x - MyG.Xmin) * SCL
            YO = Zo + (MyG.Ymax - z) * MyG.ScaleY
            ReDim XV1(nBeams - 1), YV1(nBeams - 1)

            XV1(0) = x
            YV1(0) = z
            '*************************************
            atemp = Angle 'It is in degrees not radians
            gt = Angle * PI / 180

            gt = System.Math.Atan(MyG.ScaleY * Math.Tan(gt) / SCL)

            tx = (nBeams - 1) * (H2 + cl) / 2

            dx = tx * Cos(gt)
            dy = tx * Sin(gt)

            If WLS.Type = 0 Then
                If nBeams > 1 Then
                    dx = (cl + H2) * Sin(gt)
                    dy = (cl + H2) * Cos(gt)
                    XV1(0) = x - dy
                    YV1(0) = z + dx
                    For [ON] = 1 To nBeams - 1
                        XV1([ON]) = XV1([ON] - 1) + dx
                        YV1([ON]) = YV1([ON] - 1) - dy
                    Next
                End If
            End If

            Select Case WLS.Type

                Case 0

                    gt = Angle
                    If WLS.IsChannel = True Then
                        WLS.BM.IsBeam = False
                        WLS.BM.IsChannel = True
                        If WLS.nBeams = 2 And WLS.UseMultipleBeams = True Then
                            Dim bolwidth As Double
                            Dim BOLCHECK As Boolean
                            BOLCHECK = True
                            bolwidth = WLS.Cclear

                            Draw_SteelBeamSection(WLS.BM, gt, g, SCLP, X2, YO, PColor, PColor, BOLCHECK, bolwidth, ShowStressCheck, BorderColor)
                        Else 'just one channel
                            Draw_SteelBeamSection(WLS.BM, gt, g, SCLP, X2, YO, PColor, PColor, False, 0, ShowStressCheck, BorderColor)
                        End If
                    Else
                        WLS.BM.IsBeam = True
                        WLS.BM.IsChannel = False
                        For [ON] = 0 To nBeams - 1
                            X2 = Xo + (XV1([ON]) - MyG.Xmin) * SCL
                            YO = Zo + (MyG.Ymax - YV1([ON])) * MyG.ScaleY
                            Draw_SteelBeamSection(WLS.BM, gt, g, SCLP, X2, YO, PColor, PColor, False, 0, ShowStressCheck, BorderColor)
                        Next
                    End If


                Case 1
                    Draw_SlabSection(g, WLS.SL, atemp, X2, YO, SCLP, PColor, BorderColor, ShowStressCheck)


            End Select
L0:
        End Sub
        ''' <summary>
        ''' Returns the ratio that sets the beam's colour. The global option takes precedence over
        ''' the envelope option, and with neither, the current stage's ratios are used. Example:
        ''' stage ratios of 0.8 overall, 0.9 moment and 0.5 shear give 0.9. The envelope values
        ''' already include the moment ratio through SetEnvelopeStages.
        ''' </summary>
        Public Function ReturnMaxSTR(ByRef MyN As Integer, ByRef Show_ENV As Boolean, ByRef Show_GlobalB As Boolean) As Double
            Dim STR As Double
            If Show_GlobalB = True Then
                STR = Max(Me.StressCheckVmaxGlobal, Me.StressCheckmaxGlobal)
                STR = Max(Me.StressCheckVmaxGlobal, STR)

            Else
                If Show_ENV = True Then
                    STR = Max(Me.StressCheckVmax, Me.StressCheckmax)
                    STR = Max(Me.StressCheckVmax, STR)
                Else
                    STR = Max(Me.StressCheckM(MyN), Me.StressCheck(MyN))
                    STR = Max(Me.StressCheckV(MyN), STR)
                End If

            End If


            Return STR
        End Function
        ''' <summary>
        ''' Writes one input record on a single line, fields separated by D. After it come a line
        ''' with the upper stage index and one line per IsActive flag. Example: three stages write 2
        ''' and then three flags. FromString reads the same order, and tempXface appears only for
        ''' version values of at least 8.18 on both sides.
        ''' </summary>
        Public Function ToString(ByRef D As String, ByRef MyVER As Double) As String
            ' An empty name is stored as a single space, so the record never starts with an empty
            ' field.
            If Name = "" Then
                Name = " "
            End If
            Dim e As String

            e = e & Name & D
            e = e & x & D
            e = e & z & D
            e = e & Angle & D
            e = e & TypeUnbracedY & D
            e = e & LunbracedY & D
            e = e & LuserY & D
            e = e & Ntype & D
            e = e & Npercent & D
            e = e & Nuser & D
            e = e & BaseType & D
            e = e & IsPointLoad & D
            e = e & Index & D


            If MyVER >= 8.18 Then

                e = e & tempXface & D

            End If

            e = e & Wallindex & D
            e = e & Supportindex & vbCrLf
            Dim b As Integer, a As Integer
            a = IsActive.GetUpperBound(0)
            e = e & a & vbCrLf
            For b = 0 To a
                e = e & IsActive(b) & vbCrLf

            Next

            Return e
        End Function
        ''' <summary>
        ''' Reads a record written by ToString, advancing nST through e. ResetInputStages sizes
        ''' IsActive and P from the stored upper index before the flags are filled. Result arrays
        ''' are not created here.
        ''' </summary>
        Public Function FromString(ByRef e1 As String, ByRef nST As Integer, ByRef D As String, ByRef MyVER As Double)
            Dim a As Integer, Temp As Integer
            Name = GetTextToCharNew(e1, nST, D)
            x = GetTextToCharNew(e1, nST, D)
            z = GetTextToCharNew(e1, nST, D)

            Angle = GetTextToCharNew(e1, nST, D)
            TypeUnbracedY = GetTextToCharNew(e1, nST, D)
            LunbracedY = GetTextToCharNew(e1, nST, D)
            LuserY = GetTextToCharNew(e1, nST, D)
            Ntype = GetTextToCharNew(e1, nST, D)
            Npercent = GetTextToCharNew(e1, nST, D)
            Nuser = GetTextToCharNew(e1, nST, D)

            BaseType = GetTextToCharNew(e1, nST, D)
            IsPointLoad = GetTextToCharNew(e1, nST, D)
            Index = GetTextToCharNew(e1, nST, D)

            If MyVER >= 8.18 Then

                tempXface = GetTextToCharNew(e1, nST, D)

            End If

            Wallindex = GetTextToCharNew(e1, nST, D)
            Supportindex = GetTextToCharNew(e1, nST)
            a = GetTextToCharNew(e1, nST)
            ResetInputStages(a)

            For Temp = 0 To a
                IsActive(Temp) = GetTextToCharNew(e1, nST)
            Next
        End Function
#Region "solve envelope"
        ''' <summary>
        ''' LineInput returns the line without its terminator, so vbCrLf is added back to match the
        ''' text the writer made, and n is reset to 0 so that parsing starts at the beginning of the
        ''' new line.
        ''' </summary>
        Public Sub ReadFileLineAndResetN(ByRef e As String, ByRef nFILE As Integer, ByRef n As Integer)
            e = LineInput(nFILE) & vbCrLf
            n = 0
        End Sub
#End Region
#Region "Envelope SUB: Setting the Envelope stage"
        ''' <summary>
        ''' Builds this beam's envelope from its active stages only. All maxima restart at 0, so an
        ''' inactive beam ends with zeros. Moment maxima take the absolute values of both span and
        ''' support moments. An error, for example missing result arrays, ends the loop and keeps
        ''' whatever was reached so far.
        ''' </summary>
        Public Sub SetEnvelopeStages()
            StressCheckMmax = 0
            StressCheckmax = 0
            StressCheckVmax = 0
            MxxMax = 0
            MyyMax = 0
            VxxMax = 0
            VyyMax = 0
            Pmax = 0
            Try


                Dim a As Integer, MaxCheck As Double, b As Integer

                b = IsActive.GetUpperBound(0)
                iSTmaxCHK = 0
                Dim empCheck As Double
                For a = 0 To b
                    If IsActive(a) = True Then
                        StressCheckMmax = Max(StressCheckMmax, StressCheckM(a))
                        StressCheckmax = Max(StressCheckmax, StressCheck(a))
                        ' The overall maximum also takes in the moment maximum, so StressCheckmax
                        ' is never below StressCheckMmax.
                        StressCheckmax = Max(StressCheckmax, StressCheckMmax)
                        StressCheckVmax = Max(StressCheckVmax, StressCheckV(a))

                        empCheck = Max(StressCheck(a), StressCheckM(a))
                        empCheck = Max(empCheck, StressCheckV(a))
                        ' MaxCheck starts at 0 and >= lets ties move forward, so the latest stage
                        ' with the largest combined ratio wins. Example: ratios 0.5, 0.9, 0.9 give
                        ' stage 2. If every ratio is 0, the last active stage is chosen.
                        If empCheck >= MaxCheck Then
                            MaxCheck = empCheck
                            iSTmaxCHK = a
                        End If

                        '------------------------
                        MxxMax = Max(MxxMax, Abs(Mxx(a)))
                        MxxMax = Max(MxxMax, Abs(MxLLsup(a)))
                        MyyMax = Max(MyyMax, Abs(Myy(a)))
                        MyyMax = Max(MyyMax, Abs(MyLLsup(a)))
                        VxxMax = Max(VxxMax, Abs(Vxx(a)))
                        VyyMax = Max(VyyMax, Abs(Vyy(a)))
                        Pmax = Max(Pmax, Abs(P(a)))
                        MyyMax = Max(MyyMax, Abs(MyLLsup(a)))

                    End If
                Next
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Builds the envelope of every beam in W. An error in one beam does not stop the others.
        ''' The beam this is called on is not used.
        ''' </summary>
        Public Sub SetEnvelopeStages(ByRef W() As WaleBeam)
            Dim a As Integer

            Try
                For a = 0 To W.GetUpperBound(0)
                    Try
                        W(a).SetEnvelopeStages()
                    Catch ex As Exception

                    End Try
                Next
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Copies each beam's current envelope into its Global fields. This gives SetGlobalEnvelope
        ''' a starting value that it then only raises.
        ''' </summary>
        Public Sub SetInitialGlobalEnvelopes(ByRef W1() As WaleBeam)
            Dim iT As Integer
            Dim sc As Integer = W1.GetUpperBound(0)
            For iT = 0 To sc
                W1(iT).StressCheckmaxGlobal = W1(iT).StressCheckmax
                W1(iT).StressCheckMmaxGlobal = W1(iT).StressCheckMmax
                W1(iT).StressCheckVmaxGlobal = W1(iT).StressCheckVmax
                W1(iT).PmaxGlobal = W1(iT).Pmax

                W1(iT).MxxMaxGlobal = W1(iT).MxxMax
                W1(iT).VxxMaxGlobal = W1(iT).VxxMax

                W1(iT).MyyMaxGlobal = W1(iT).MyyMax
                W1(iT).VyyMaxGlobal = W1(iT).VyyMax

            Next


        End Sub
        ''' <summary>
        ''' Raises each global value of W1 to the larger of itself and the matching envelope value
        ''' of W2. Beams are matched by position. If W2 is shorter, the error ends the loop and the
        ''' rest of W1 stays unchanged.
        ''' </summary>
        Public Sub SetGlobalEnvelope(ByRef W1() As WaleBeam, ByRef W2() As WaleBeam)
            Dim iT As Integer
            Dim sc As Integer = W1.GetUpperBound(0)
            Try

                sc = W1.GetUpperBound(0)
                For iT = 0 To sc
                    W1(iT).StressCheckmaxGlobal = Max(W1(iT).StressCheckmaxGlobal, W2(iT).StressCheckmax)
                    W1(iT).StressCheckMmaxGlobal = Max(W1(iT).StressCheckMmaxGlobal, W2(iT).StressCheckMmax)
                    W1(iT).StressCheckVmaxGlobal = Max(W1(iT).StressCheckVmaxGlobal, W2(iT).StressCheckVmax)

                    W1(iT).PmaxGlobal = Max(W1(iT).PmaxGlobal, W2(iT).Pmax)

                    W1(iT).MxxMaxGlobal = Max(W1(iT).MxxMaxGlobal, W2(iT).MxxMax)
                    W1(iT).VxxMaxGlobal = Max(W1(iT).VxxMaxGlobal, W2(iT).VxxMax)

                    W1(iT).MyyMaxGlobal = Max(W1(iT).MyyMaxGlobal, W2(iT).MyyMax)
                    W1(iT).VyyMaxGlobal = Max(W1(iT).VyyMaxGlobal, W2(iT).VyyMax)
                Next
            Catch ex As Exception

            End Try

        End Sub
#End Region
#Region "Tables"

        ''' <summary>
        ''' Fills S with one column per quantity and one row per stage. Row 0 holds the headings and
        ''' stage a goes to row a + 1. Steel uses 13 columns and concrete 21; any other section type
        ''' leaves S as it was. Inactive stages show "N/A" in every cell except the stage label.
        ''' </summary>
        Public Sub CreateResultsTable(ByRef S(,) As String, ByRef WLS() As WaleSection)
            Dim Index As Integer = Me.Index
            Dim N As Integer = IsActive.GetUpperBound(0)

            Dim a As Integer, b As Integer
            Dim F As String = GeneralInfo.UnitF
            Dim M As String = GeneralInfo.UnitM
            Dim L As String = GeneralInfo.UnitL
            Select Case WLS(Index).Type
                Case 0
                    ReDim S(12, N + 1)
                    S(0, 0) = "Stage"
                    S(1, 0) = " Paxial " & F
                    S(2, 0) = "MspanXX " & M
                    S(3, 0) = "MsupXX " & M
                    S(4, 0) = "MspanYY " & M
                    S(5, 0) = "MsupYY " & M
                    S(6, 0) = "Vxx " & F
                    S(7, 0) = "Vyy " & F
                    S(8, 0) = "Lunbraced " & L
                    S(9, 0) = "Stress Check "

                    S(10, 0) = " Pcap " & F
                    S(11, 0) = " Mxcap " & M
                    S(12, 0) = " Mycap " & M
                    For a = 0 To N
                        b = a + 1
                        S(0, b) = "Stage: " & a
                        If IsActive(a) = True Then
                            S(1, b) = Math.Round(P(a), GeneralInfo.RoundF)
                            S(2, b) = Math.Round((Mxx(a)), GeneralInfo.RoundM)
                            S(3, b) = Math.Round((MxLLsup(a)), GeneralInfo.RoundM)
                            S(4, b) = Math.Round((Myy(a)), GeneralInfo.RoundM)
                            S(5, b) = Math.Round((MyLLsup(a)), GeneralInfo.RoundM)
                            S(6, b) = Math.Round((Vxx(a)), 3)
                            S(7, b) = Math.Round((Vyy(a)), 3)
                            S(8, b) = Math.Round((LunbracedY), 3)
                            S(9, b) = Math.Round((StressCheck(a)), 3)

                            S(10, b) = Math.Round((PULT(a)), GeneralInfo.RoundM)
                            S(11, b) = Math.Round((MxULT(a)), GeneralInfo.RoundM)
                            S(12, b) = Math.Round((MyULT(a)), GeneralInfo.RoundM)
                        Else
                            S(1, b) = "N/A"
                            S(2, b) = "N/A"
                            S(3, b) = "N/A"
                            S(4, b) = "N/A"
                            S(5, b) = "N/A"
                            S(6, b) = "N/A"
                            S(7, b) = "N/A"
                            S(8, b) = "N/A"
                            S(9, b) = "N/A"
                            S(10, b) = "N/A"
                            S(11, b) = "N/A"
                            S(12, b) = "N/A"
                        End If
                    Next
                Case 1
                    ReDim S(20, N + 1)
                    S(0, 0) = "Stage"
                    S(1, 0) = " Paxial " & F
                    S(2, 0) = "MspanXX " & M
                    S(3, 0) = "MsupXX " & M
                    S(4, 0) = "MspanYY " & M
                    S(5, 0) = "MsupYY " & M
                    S(6, 0) = "Vxx " & F
                    S(7, 0) = "Vyy " & F
                    S(8, 0) = "Lunbraced " & L
                    S(9, 0) = "Stress Check "
                    S(10, 0) = "Stress Check V "
                    S(11, 0) = " Pult,span " & F
                    S(12, 0) = " Pult,sup " & F
                    S(13, 0) = " MxBot,span " & M
                    S(14, 0) = " MxBot,sup " & M
                    S(15, 0) = " MxTop,span " & M
                    S(16, 0) = " MxTop,sup " & M
                    S(17, 0) = "Vcap,span " & F
                    S(18, 0) = " Vcap,sup " & F
                    S(19, 0) = "FS,span "
                    S(20, 0) = " FS,sup "
                    For a = 0 To N
                        b = a + 1
                        S(0, b) = "Stage: " & a
                        If IsActive(a) = True Then
                            S(1, b) = Math.Round((P(a)), GeneralInfo.RoundF)
                            S(2, b) = Math.Round((Mxx(a)), GeneralInfo.RoundM)
                            S(3, b) = Math.Round((MxLLsup(a)), GeneralInfo.RoundM)
                            S(4, b) = Math.Round((Myy(a)), GeneralInfo.RoundM)
                            S(5, b) = Math.Round((MyLLsup(a)), GeneralInfo.RoundM)
                            S(6, b) = Math.Round((Vxx(a)), 3)
                            S(7, b) = Math.Round((Vyy(a)), 3)
                            S(8, b) = Math.Round((LunbracedY), 3)
                            S(9, b) = Math.Round((StressCheck(a)), 3)
                            S(10, b) = Math.Round((StressCheckV(a)), 3)
                            ' The concrete capacity columns come from the span and support checks
                            ' stored in SLCHECK. The two FS columns both show MyFS.
                            S(11, b) = Math.Round((SLCHECK(0, a).Pcap), GeneralInfo.RoundF)
                            S(12, b) = Math.Round((SLCHECK(1, a).Pcap), GeneralInfo.RoundF)
                            S(13, b) = Math.Round((SLCHECK(0, a).McapXbot), GeneralInfo.RoundM)
                            S(14, b) = Math.Round((SLCHECK(1, a).McapXbot), GeneralInfo.RoundM)
                            S(15, b) = Math.Round((SLCHECK(0, a).McapXtop), GeneralInfo.RoundM)
                            S(16, b) = Math.Round((SLCHECK(1, a).McapXtop), GeneralInfo.RoundM)
                            S(17, b) = Math.Round((SLCHECK(0, a).VcapX), GeneralInfo.RoundF)
                            S(18, b) = Math.Round((SLCHECK(1, a).VcapX), GeneralInfo.RoundF)
                            S(19, b) = Math.Round((MyFS(a)), 3)
                            S(20, b) = Math.Round((MyFS(a)), 3)

                        Else
                            S(1, b) = "N/A"
                            S(2, b) = "N/A"
                            S(3, b) = "N/A"
                            S(4, b) = "N/A"
                            S(5, b) = "N/A"
                            S(6, b) = "N/A"
                            S(7, b) = "N/A"
                            S(8, b) = "N/A"
                            S(9, b) = "N/A"
                            S(10, b) = "N/A"
                            S(11, b) = "N/A"
                            S(12, b) = "N/A"
                            S(13, b) = "N/A"
                            S(14, b) = "N/A"
                            S(15, b) = "N/A"
                            S(16, b) = "N/A"
                            S(17, b) = "N/A"
                            S(18, b) = "N/A"
                            S(19, b) = "N/A"
                            S(20, b) = "N/A"
                        End If
                    Next
            End Select

        End Sub
        ''' <summary>
        ''' Shows CreateResultsTable in a grid. Row 0 of S becomes the column headings, and the
        ''' other rows are copied one row up into grid rows. Columns are read-only and cannot be
        ''' sorted, and any existing columns are cleared first.
        ''' </summary>
        Public Sub GenerateGrid(ByRef D As DataGridView, ByRef WLS() As WaleSection)
            Dim S(,) As String
            CreateResultsTable(S, WLS)
            Dim i As Integer, j As Integer, k As Integer
            Dim UBx As Integer = S.GetUpperBound(0)
            Dim UBy As Integer = S.GetUpperBound(1)

            D.Columns.Clear()
            For i = 0 To UBx
                D.Columns.Add("col" & i, S(i, 0))
                D.Columns(i).Width = 60
                D.Columns(i).ReadOnly = True
                D.Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable

            Next
            D.Rows.Add(UBy)
            For j = 1 To UBy
                k = j - 1
                For i = 0 To UBx
                    D.Item(i, k).Value = S(i, j)
                Next
            Next

        End Sub
        ''' <summary>
        ''' Builds a summary with one row per beam and 19 columns; LangNumber 1 gives Italian
        ''' headings. The stage count is taken from the first beam and used for all beams. A beam
        ''' that is active in no stage shows "Not used" as its loading type and "N/A" from the
        ''' length columns onward.
        ''' </summary>
        Public Sub CreateResultsTableAllWalesCurrentDS(ByRef W1() As WaleBeam, ByRef S(,) As String, ByRef WLS() As WaleSection, ByRef DS As DesignSection)
            Dim Temp As Integer, iT As Integer, Wall As Integer, sc As Integer
            Dim FN, LN As Integer, BB As Boolean = False

            If W1 Is Nothing Then
                Wall = -1
            Else
                Wall = W1.GetUpperBound(0)
                FN = W1(0).IsActive.GetUpperBound(0)
            End If

            Dim TempF As String = " (" & GeneralInfo.UnitF & ")"
            Dim TempM As String = " (" & GeneralInfo.UnitM & ")"
            Dim TempL As String = " (" & GeneralInfo.UnitL & ")"
            ReDim S(18, Wall + 1)
            If LangNumber = 1 Then

                S(0, 0) = "Wale beam"
                S(1, 0) = "X " & TempL
                S(2, 0) = "Z " & TempL
                S(3, 0) = "Angolo (°)"
                S(4, 0) = "Sezione"
                S(5, 0) = "Support index"
                S(6, 0) = "Paratia"
                S(7, 0) = "Tipo di carico"
                S(8, 0) = "Lunbraced strong" & TempL
                S(9, 0) = "Lunbraced weak" & TempL


                S(10, 0) = "Fase critica"
                S(11, 0) = "TSF STR critico"
                S(12, 0) = "TSF momento"
                S(13, 0) = "TSF taglio"

                S(14, 0) = "Momento max XX" & TempM
                S(15, 0) = "Momento max YY" & TempM
                S(16, 0) = "N max " & TempF
                S(17, 0) = "Taglio massimo XX" & TempF
                S(18, 0) = "Taglio massimo YY" & TempF

            Else

                S(0, 0) = "Wale beam"
                S(1, 0) = "X " & TempL
                S(2, 0) = "Z " & TempL
                S(3, 0) = "Angle (deg)"
                S(4, 0) = "Wale section"
                S(5, 0) = "Support index"
                S(6, 0) = "Wall supported"
                S(7, 0) = "Loading type"
                S(8, 0) = "Lunbraced strong" & TempL
                S(9, 0) = "Lunbraced weak" & TempL

                S(10, 0) = "Critical stage"
                S(11, 0) = "Critical STR Ratio"
                S(12, 0) = "RAT Moment"
                S(13, 0) = "RAT Shear"

                S(14, 0) = "Max. Moment XX" & TempM
                S(15, 0) = "Max. Moment YY" & TempM
                S(16, 0) = "Max. Axial" & TempF
                S(17, 0) = "Max. Shear XX" & TempF
                S(18, 0) = "Max. Shear YY" & TempF
            End If

            If Wall < 0 Then Exit Sub

            For Temp = 0 To Wall

                iT = Temp + 1
                BB = False
                For sc = 0 To FN
                    If W1(Temp).IsActive(sc) = True Then
                        BB = True
                        Exit For
                    End If
                Next
                S(0, iT) = W1(Temp).Name
                S(1, iT) = Math.Round(W1(Temp).x, 3)
                S(2, iT) = Math.Round(W1(Temp).z, 3)
                S(3, iT) = Math.Round(W1(Temp).Angle, 2)
                S(4, iT) = WLS(W1(Temp).Index).Name
                S(5, iT) = W1(Temp).Supportindex
                S(6, iT) = DS.MyWall(W1(Temp).Wallindex).Name
                S(7, iT) = "Not used"
                If BB = True Then
                    If W1(Temp).IsPointLoad = False Then
                        S(7, iT) = "Uniform " & W1(Temp).BaseType
                    Else
                        S(7, iT) = "Point " & W1(Temp).BaseType
                    End If
                    S(8, iT) = Math.Round(W1(Temp).Lx, 3)
                    S(9, iT) = Math.Round(W1(Temp).LunbracedY, 3)

                    ' The critical stage is shown as its index followed by that stage's name from
                    ' DS.
                    S(10, iT) = W1(Temp).iSTmaxCHK & ": " & DS.Stages(W1(Temp).iSTmaxCHK).Name
                    S(11, iT) = Math.Round(W1(Temp).StressCheckmax, 3)
                    S(12, iT) = Math.Round(W1(Temp).StressCheckMmax, 3)
                    S(13, iT) = Math.Round(W1(Temp).StressCheckVmax, 3)

                    S(14, iT) = Math.Round(W1(Temp).MxxMax, GeneralInfo.RoundM)
                    S(15, iT) = Math.Round(W1(Temp).MyyMax, GeneralInfo.RoundM)

                    S(16, iT) = Math.Round(W1(Temp).Pmax, GeneralInfo.RoundM)
                    S(17, iT) = Math.Round(W1(Temp).VxxMax, GeneralInfo.RoundM)
                    S(18, iT) = Math.Round(W1(Temp).VyyMax, GeneralInfo.RoundM)


                Else
                    For LN = 8 To S.GetUpperBound(0)
                        S(LN, iT) = "N/A"
                    Next
                End If

            Next
        End Sub
#End Region
        ''' <summary>
        ''' Converts the stored input lengths with U.L and Nuser with U.F, rounding to U.rL or U.rF
        ''' when DoRound is True. Results, LunbracedY, Ltotal and Lx are not converted here.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversion, ByVal DoRound As Boolean)
            x *= U.L
            z *= U.L
            LuserY *= U.L
            Nuser *= U.F
            tempXface *= U.L

            If DoRound = True Then
                x = Math.Round(x, U.rL)
                z = Math.Round(z, U.rL)
                LuserY = Math.Round(LuserY, U.rL)
                Nuser = Math.Round(Nuser, U.rF)
                tempXface = Math.Round(tempXface, U.rL)

            End If

        End Sub
    End Class


End Module
