' Builds the text that passes wall forces to an external concrete-section run, and reads slab
' moment and axial envelopes back from that run's files, all keyed by tempDIR and a job name. The
' wall methods scale each stage's element results by unit and load factors and split each element
' into a two-point record. They pass that record to SetElementActionNoPOS, which returns a
' fixed-column ELEM block, and they join the blocks into one returned string. On the way back,
' ReadMomentAxialEnvelope parses 100 axial and moment rows per slab from the job's .COU file into
' 101-entry envelopes. ReadSlabResults then rescales those envelopes from UnitConvert(1) units
' into the units chosen by MyU. File and parse errors are caught and ignored throughout, so a
' failure leaves data partly filled or unchanged rather than raising an exception.
Partial Module MOD_Caver
    Partial Public Class CaverConcrete


        ''' <summary>
        ''' Tries each of ten extensions in turn. tempDIR is joined to Jobname with no separator, so
        ''' it must already end in one. Each delete has its own Try, so if DeleteFile throws for a
        ''' missing or locked file, the remaining extensions are still attempted.
        ''' </summary>
        Public Sub DeleteJobnameFiles(ByRef tempDIR As String, ByRef Jobname As String)

            Dim fileName As String
            Try
                fileName = tempDIR & Jobname & ".act"
                My.Computer.FileSystem.DeleteFile(fileName)
            Catch ex As Exception

            End Try
            Try
                fileName = tempDIR & Jobname & ".cde"
                My.Computer.FileSystem.DeleteFile(fileName)
            Catch ex As Exception

            End Try

            Try
                fileName = tempDIR & Jobname & ".cel"
                My.Computer.FileSystem.DeleteFile(fileName)
            Catch ex As Exception

            End Try

            Try
                fileName = tempDIR & Jobname & ".ces"
                My.Computer.FileSystem.DeleteFile(fileName)
            Catch ex As Exception

            End Try

            Try
                fileName = tempDIR & Jobname & ".cin"
                My.Computer.FileSystem.DeleteFile(fileName)
            Catch ex As Exception

            End Try

            Try
                fileName = tempDIR & Jobname & ".cms"
                My.Computer.FileSystem.DeleteFile(fileName)
            Catch ex As Exception

            End Try

            Try
                fileName = tempDIR & Jobname & ".cou"
                My.Computer.FileSystem.DeleteFile(fileName)
            Catch ex As Exception

            End Try

            Try
                fileName = tempDIR & Jobname & ".cse"
                My.Computer.FileSystem.DeleteFile(fileName)
            Catch ex As Exception

            End Try

            Try
                fileName = tempDIR & Jobname & ".cso"
                My.Computer.FileSystem.DeleteFile(fileName)
            Catch ex As Exception

            End Try

            Try
                fileName = tempDIR & Jobname & ".rat"
                My.Computer.FileSystem.DeleteFile(fileName)
            Catch ex As Exception

            End Try

        End Sub


        ''' <summary>
        ''' Returns one ELEM block. Its header holds the element name left-justified in 19 columns,
        ''' with longer names cut, followed by icase and iflag in 10 columns each. After the header
        ''' comes one line per index of N: a 5-column point number and seven 12-column values. Every
        ''' other array must be at least as long as N.
        ''' </summary>
        Public Function SetElementAction(ByRef ename As String, ByVal icase As Integer, ByVal iflag As Integer, ByRef N() As Double, ByRef Vy() As Double, ByRef Vx() As Double _
        , ByRef MT() As Double, ByRef MX() As Double, ByRef MYY() As Double, ByRef POS() As Double) As String
            Dim act As String
            Dim fields(7) As String
            Dim blnk As String
            Dim le, total As String
            Dim j As Integer
            ' blnk is twelve spaces. Appending it and cutting with Substring left-justifies a
            ' value and truncates anything longer, so icase 3 becomes "3" plus nine spaces. The
            ' cut never runs past the end because the pad is never shorter than the field.
            blnk = "            "
            total = ename & blnk & blnk
            le = total.Substring(0, 19)
            fields(0) = icase & blnk
            fields(0) = fields(0).Substring(0, 10)
            fields(1) = iflag & blnk
            fields(1) = fields(1).Substring(0, 10)

            act = act & "*        1         2         3         4" & vbCrLf
            act = act & "*234567890123456789012345678901234567890" & vbCrLf
            act = act & "ELEM      " & le & " " & fields(0) & fields(1) & vbCrLf
            act = act & "*        1         2         3         4         5         6         7         8" & vbCrLf
            act = act & "*2345678901234567890123456789012345678901234567890123456789012345678901234567890123456789" & vbCrLf
            act = act & "*ipt       N        T2=Vy       T3= Vx       MT        M2=MX         M3=MY      POS      " & vbCrLf
            act = act & "*---|-----------|-----------|-----------|-----------|-----------|-----------|-----------|" & vbCrLf
            For j = 0 To N.GetUpperBound(0)
                ' NaN entries are overwritten with 0 in the arrays themselves, so the caller's
                ' arrays see the change too.
                If Double.IsNaN(N(j)) Then N(j) = 0.0
                If Double.IsNaN(Vx(j)) Then Vx(j) = 0.0
                If Double.IsNaN(Vy(j)) Then Vy(j) = 0.0
                If Double.IsNaN(MX(j)) Then MX(j) = 0.0
                If Double.IsNaN(MYY(j)) Then MYY(j) = 0.0
                If Double.IsNaN(MT(j)) Then MT(j) = 0.0
                fields(0) = j + 1
                fields(0) = fields(0) & blnk
                fields(0) = fields(0).Substring(0, 5)
                ' The axial force is printed with its sign flipped, so N = 12.3456 prints as
                ' "-12.346" padded to 12 columns; the shear and torsion columns print magnitudes
                ' only.
                fields(1) = Math.Round(-N(j), 3) & blnk
                fields(1) = fields(1).Substring(0, 12)
                fields(2) = Math.Round(Math.Abs(Vx(j)), 3) & blnk
                fields(2) = fields(2).Substring(0, 12)
                fields(3) = Math.Round(Math.Abs(Vy(j)), 3) & blnk
                fields(3) = fields(3).Substring(0, 12)
                fields(4) = Math.Round(Math.Abs(MT(j)), 3) & blnk
                fields(4) = fields(4).Substring(0, 12)
                ' MX keeps its sign only when its magnitude exceeds 1; otherwise the field is
                ' always 1. For example, 0.4 and -0.9 both print as 1, while -2.5 prints as -2.5.
                If Math.Abs(MX(j)) > 1.0 Then
                    fields(5) = Math.Round(MX(j), 3) & blnk
                    fields(5) = fields(5).Substring(0, 12)
                Else
                    fields(5) = Math.Round(Math.Abs(1), 3) & blnk
                    fields(5) = fields(5).Substring(0, 12)
                End If

                fields(6) = Math.Round(Math.Abs(MYY(j)), 3) & blnk
                fields(6) = fields(6).Substring(0, 12)
                ' POS is the only column after N printed with its own sign, rounded to 3 decimals
                ' like the rest.
                fields(7) = Math.Round(POS(j), 3) & blnk
                fields(7) = fields(7).Substring(0, 12)
                act = act & fields(0) & fields(1) & fields(2) & fields(3) & fields(4) & fields(5) & fields(6) & fields(7) & vbCrLf
            Next


            Return act

        End Function

        ''' <summary>
        ''' Same layout and padding as SetElementAction, but the POS column is left out, so each
        ''' data line carries seven fields instead of eight.
        ''' </summary>
        Public Function SetElementActionNoPOS(ByRef ename As String, ByVal icase As Integer, ByVal iflag As Integer, ByRef N() As Double, ByRef Vy() As Double, ByRef Vx() As Double _
      , ByRef MT() As Double, ByRef MX() As Double, ByRef MYY() As Double) As String
            Dim act As String
            Dim fields(7) As String
            Dim blnk As String
            Dim le, total As String
            Dim j As Integer
            blnk = "            "
            total = ename & blnk & blnk
            le = total.Substring(0, 19)
            fields(0) = icase & blnk
            fields(0) = fields(0).Substring(0, 10)
            fields(1) = iflag & blnk
            fields(1) = fields(1).Substring(0, 10)

            act = act & "*        1         2         3         4" & vbCrLf
            act = act & "*234567890123456789012345678901234567890" & vbCrLf
            act = act & "ELEM      " & le & " " & fields(0) & fields(1) & vbCrLf
            act = act & "*        1         2         3         4         5         6         7         8" & vbCrLf
            act = act & "*2345678901234567890123456789012345678901234567890123456789012345678901234567890123456789" & vbCrLf
            act = act & "*ipt       N        T2=Vy       T3= Vx       MT        M2=MX         M3=MY   " & vbCrLf
            act = act & "*---|-----------|-----------|-----------|-----------|-----------|-----------|" & vbCrLf
            For j = 0 To N.GetUpperBound(0)
                If Double.IsNaN(N(j)) Then N(j) = 0.0
                If Double.IsNaN(Vx(j)) Then Vx(j) = 0.0
                If Double.IsNaN(Vy(j)) Then Vy(j) = 0.0
                If Double.IsNaN(MX(j)) Then MX(j) = 0.0
                If Double.IsNaN(MYY(j)) Then MYY(j) = 0.0
                If Double.IsNaN(MT(j)) Then MT(j) = 0.0
                fields(0) = j + 1
                fields(0) = fields(0) & blnk
                fields(0) = fields(0).Substring(0, 5)
                fields(1) = Math.Round(-N(j), 3) & blnk
                fields(1) = fields(1).Substring(0, 12)
                fields(2) = Math.Round(Math.Abs(Vx(j)), 3) & blnk
                fields(2) = fields(2).Substring(0, 12)
                fields(3) = Math.Round(Math.Abs(Vy(j)), 3) & blnk
                fields(3) = fields(3).Substring(0, 12)
                fields(4) = Math.Round(Math.Abs(MT(j)), 3) & blnk
                fields(4) = fields(4).Substring(0, 12)
                ' The test here is >= rather than >, so an MX of exactly 1.0 or -1.0 prints as
                ' itself, sign included.
                If Math.Abs(MX(j)) >= 1.0 Then
                    fields(5) = Math.Round(MX(j), 3) & blnk
                    fields(5) = fields(5).Substring(0, 12)
                Else
                    fields(5) = Math.Round(Math.Abs(1), 3) & blnk
                    fields(5) = fields(5).Substring(0, 12)
                End If

                fields(6) = Math.Round(Math.Abs(MYY(j)), 3) & blnk
                fields(6) = fields(6).Substring(0, 12)
                act = act & fields(0) & fields(1) & fields(2) & fields(3) & fields(4) & fields(5) & fields(6) & vbCrLf
            Next


            Return act

        End Function

        ''' <summary>
        ''' Appends one UNIT header, then, for each stage (second dimension of W.M) and each element
        ''' (first dimension), a two-point ELEM block. Forces are scaled by uFactor and moments by
        ''' u3Factor, and both are also multiplied by that stage's MyFSloads entry, so MyFSloads
        ''' needs one entry per stage.
        ''' </summary>
        Public Function PassWallResultsToActFile(ByRef W As Wall, ByVal Windex As Integer, ByRef ConvertUnitsToMetric As Boolean, ByRef MyU As Integer, ByRef MyFSloads() As Double) As String
            Dim tens(1), V1(1), V2(1), M1(1), M2(1), dM(1), N1(1) As Double
            Dim i, j, k As Integer
            Dim nelem As Integer = W.M.GetUpperBound(0)
            j = 0
            Dim act, J1, In_string As String
            Dim elem As Integer
            Dim converter As Integer = 1000
            Dim uc As UnitConversion
            Dim u3Factor As Double = 1.0
            Dim uFactor As Double = 1.0
            ' Both factors stay 1 unless conversion is requested and MyU is not 2. In that case
            ' the converter from UnitConvert(MyU - 1) to UnitConvert(1) supplies F for forces and
            ' M for moments.
            If ConvertUnitsToMetric Then
                If MyU <> 2 Then
                    uc = DetermineUnitConvertor(UnitConvert(MyU - 1), UnitConvert(1))
                    uFactor = uc.F
                    u3Factor = uc.M
                End If
            End If
            In_string = In_string & "UNIT      SIK" & vbCrLf
            For i = 0 To W.M.GetUpperBound(1)
                In_string = In_string & "* STAGE " & i & " WALL LOADS FOR WALL " & Windex & vbCrLf
                ' A stage with a load factor other than 1, say 1.5, gets a comment line recording
                ' that factor ahead of its blocks.
                If MyFSloads(i) <> 1.0 Then
                    In_string = In_string & "* Wall results multiplied in .ACT file times " & MyFSloads(i) & ", to obtain appropriate stress checks " & vbCrLf
                End If
                For k = 0 To nelem
                    elem = k + 1
                    'fact the "1000" in anticipation of the possibility of more than 1000 wall element force results per stage(not likely)
                    tens(0) = W.P(k, i) * uFactor * MyFSloads(i)
                    ' Point 1 of the block is the element's J end, with axial P, moment M and
                    ' shear VJ. Point 2 repeats the same axial force and takes shear VI.
                    M1(0) = W.M(k, i) * u3Factor * MyFSloads(i)
                    V2(0) = W.VJ(k, i) * uFactor * MyFSloads(i)
                    dM(0) = 0.0
                    tens(1) = tens(0)
                    V2(1) = W.VI(k, i) * uFactor * MyFSloads(i)
                    ' Point 2's moment is a placeholder of magnitude 1, opposite in sign to point
                    ' 1. A moment of -3.2 gives points -3.2 and 1, and a zero moment becomes 1 at
                    ' point 1 and -1 at point 2.
                    If M1(0) = 0.0 Then
                        M1(0) = 1.0
                        M1(1) = -1.0
                    Else
                        If M1(0) > 0.0 Then
                            M1(1) = -1.0
                        Else
                            M1(1) = 1.0
                        End If
                    End If
                    If k < nelem Then
                        dM(1) = Math.Round((W.EL(k) - W.EL(elem)), 3)
                    Else
                        dM(1) = 1.0
                    End If
                    ' The element name is stage × 1000 + element number, so stage 2, element 5 is
                    ' named 2005. The integer becomes a string through J1.
                    Dim nc As Integer = i * converter + elem
                    J1 = nc
                    ' The arguments map tens to N, V2 to Vy, V1 to Vx, N1 to MT, M1 to MX and M2
                    ' to MYY. V1, N1 and M2 are never assigned in this method, so those columns
                    ' print 0.
                    act = SetElementActionNoPOS(J1, 1, 0, tens, V2, V1, N1, M1, M2)
                    nc = J1
                    In_string = In_string & act
                Next k
            Next i

            Return In_string

        End Function

        ''' <summary>
        ''' Writes a single stage iST with no load factor applied. Elements are named from
        ''' WdesignationBase instead of stage × 1000, and the top element's forces follow in one
        ''' more block.
        ''' </summary>
        Public Function PassWallResultsToActFileOneStage(ByRef W As Wall, ByRef WdesignationBase As Integer, ByRef iST As Integer, ByVal ConvertUnitsToMetric As Boolean, ByRef MyU As Integer) As String
            Dim tens(1), V1(1), V2(1), M1(1), M2(1), dM(1), N1(1) As Double
            Dim i, j, k As Integer
            Dim nelem As Integer = W.M.GetUpperBound(0)
            j = 0
            Dim act, J1, In_string As String
            Dim elem As Integer
            Dim klast As Integer
            Dim uc As UnitConversion
            Dim u3Factor As Double = 1.0
            Dim uFactor As Double = 1.0
            If ConvertUnitsToMetric Then
                If MyU <> 2 Then

                    uc = DetermineUnitConvertor(UnitConvert(MyU - 1), UnitConvert(1))
                    ' Here the UNIT header sits inside the conversion branch, so output with no
                    ' unit conversion has no UNIT line.
                    In_string = In_string & "UNIT      SIK" & vbCrLf
                    uFactor = uc.F
                    u3Factor = uc.M
                End If
            End If

            i = iST
            In_string = In_string & "* STAGE " & iST & " WALL LOADS" & vbCrLf
            For k = 0 To nelem
                elem = k + 1
                'fact the "1000" in anticipation of the possibility of more than 1000 wall element force results per stage(not likely)
                tens(0) = W.P(k, iST) * uFactor
                M1(0) = W.M(k, iST) * u3Factor
                V2(0) = W.VJ(k, iST) * uFactor
                dM(0) = 0.0
                tens(1) = tens(0)
                V2(1) = W.VI(k, iST) * uFactor
                ' Same placeholder rule as the all-stage writer: point 2 gets a moment of
                ' magnitude 1 with the opposite sign, and a zero moment becomes the pair 1 and -1.
                If M1(0) = 0.0 Then
                    M1(0) = 1.0
                    M1(1) = -1.0
                Else
                    If M1(0) > 0.0 Then
                        M1(1) = -1.0
                    Else
                        M1(1) = 1.0
                    End If
                End If
                ' For the last element there is no next elevation, so dM(1) is set to 1.
                If k < nelem Then
                    dM(1) = Math.Round((W.EL(k) - W.EL(elem)), 3)
                Else
                    dM(1) = 1.0
                End If
                ' With base 100 and four elements (nelem = 3), the loop names its blocks 101
                ' through 104.
                Dim nc As Integer = WdesignationBase + elem
                J1 = nc
                act = SetElementActionNoPOS(J1, 1, 0, tens, V2, V1, N1, M1, M2)
                nc = J1
                In_string = In_string & act
            Next k

            'output the last wall element result, the force at the top
            k = nelem
            ' The extra block repeats element nelem with the same moment and shear at both points.
            ' klast = nelem - 1 sets both its name, base + nelem - 1, and its elevation index, so
            ' W needs at least two elements or W.EL(-1) is read.
            klast = k - 1

            tens(0) = W.P(k, iST) * uFactor
            M1(0) = W.M(k, iST) * u3Factor
            V2(0) = W.VJ(k, iST) * uFactor
            dM(0) = 0.0
            tens(1) = tens(0)
            M1(1) = M1(0)
            V2(1) = V2(0)
            dM(1) = Math.Round((W.EL(klast) - W.EL(k)), 3)

            Dim ncLast As Integer = WdesignationBase + klast
            J1 = ncLast
            act = SetElementActionNoPOS(J1, 1, 0, tens, V2, V1, N1, M1, M2)
            ncLast = J1
            In_string = In_string & act
            Return In_string

        End Function

        ''' <summary>
        ''' Same stage loop, naming and load-factor scaling as the Wall version. Here each point
        ''' gets its own end moment: MJ at point 1 and MI at point 2.
        ''' </summary>
        Public Function PassWallElementResultsToActFile(ByRef W As WallElement, ByRef Windex As Integer, ByRef ConvertUnitsToMetric As Boolean, ByRef MyU As Integer, ByRef MyFSloads() As Double) As String
            Dim tens(1), V1(1), V2(1), M1(1), M2(1), dM(1), N1(1) As Double
            Dim i, j, k As Integer
            Dim nelem As Integer = W.MI.GetUpperBound(0)
            j = 0
            Dim act, J1, In_string As String
            Dim elem As Integer
            Dim converter As Integer = 1000
            Dim uc As UnitConversion
            Dim u3Factor As Double = 1.0
            Dim uFactor As Double = 1.0
            If ConvertUnitsToMetric Then
                If MyU <> 2 Then
                    uc = DetermineUnitConvertor(UnitConvert(MyU - 1), UnitConvert(1))
                    uFactor = uc.F
                    u3Factor = uc.M
                End If
            End If
            In_string = In_string & "UNIT      SIK" & vbCrLf
            For i = 0 To W.MI.GetUpperBound(1)
                In_string = In_string & "* STAGE " & i & " WALL LOADS FOR WALL ELEMENT " & Windex & vbCrLf
                If MyFSloads(i) <> 1.0 Then
                    In_string = In_string & "* Wall results multiplied in .ACT file times " & MyFSloads(i) & ", to obtain appropriate stress checks " & vbCrLf
                End If
                For k = 0 To nelem
                    elem = k + 1
                    'using the 1000 converter in anticipation of the possibility of more than 1000 wall element force results per stage(not likely)
                    tens(0) = W.P(k, i) * uFactor * MyFSloads(i)
                    M1(0) = W.MJ(k, i) * u3Factor * MyFSloads(i)
                    V2(0) = W.VJ(k, i) * uFactor * MyFSloads(i)
                    dM(0) = 0.0
                    tens(1) = tens(0)
                    V2(1) = W.VI(k, i) * uFactor * MyFSloads(i)
                    M1(1) = W.MI(k, i) * u3Factor * MyFSloads(i)
                    ' Each zero end moment is replaced by 1 on its own; nonzero moments keep their
                    ' signs.
                    If M1(0) = 0.0 Then
                        M1(0) = 1.0
                    End If
                    If M1(1) = 0.0 Then
                        M1(1) = 1.0
                    End If

                    If k < nelem Then
                        dM(1) = Math.Round((W.EL(k) - W.EL(elem)), 3)
                    Else
                        dM(1) = 1.0
                    End If
                    ' Names follow the stage × 1000 + element scheme, so stage 0, element 3 is
                    ' named 3.
                    Dim nc As Integer = i * converter + elem
                    J1 = nc
                    act = SetElementActionNoPOS(J1, 1, 0, tens, V2, V1, N1, M1, M2)
                    nc = J1
                    In_string = In_string & act
                Next k
            Next i

            Return In_string

        End Function

        ''' <summary>
        ''' Loads one slab's envelopes from the job's .COU file and rescales them into MyU units.
        ''' </summary>
        Public Sub ReadSlabResults(ByRef SL As Slab, ByRef tempDIR As String, ByRef Jobname As String, ByRef MyU As Integer)

            Dim MX() As Double
            Dim nXdiv As Integer
            Dim NXX() As Double
            Try
                ' The reset comes first, so a failed read leaves single-entry arrays rather than
                ' the previous run's values.
                ReDim SL.Menv(0)
                ReDim SL.Nenv(0)
            Catch ex As Exception

            End Try

            Try

                ' If the .COU file cannot be opened, MX stays Nothing and MX.GetUpperBound throws.
                ' The catch then leaves the one-entry arrays from the reset.
                ReadMomentAxialEnvelope(tempDIR, Jobname, MX, NXX)
                Dim K0 As Integer
                Dim kM, kN As Double

                kM = 1.0
                kN = 1.0
                nXdiv = MX.GetUpperBound(0)
                ' MyU = 2 skips conversion. Otherwise the converter runs from UnitConvert(1) to
                ' UnitConvert(MyU - 1), the reverse of the direction the wall writers use.
                If MyU = 2 Then
                    GoTo Follow
                End If

                Dim uc As UnitConversion
                uc = DetermineUnitConvertor(UnitConvert(1), UnitConvert(MyU - 1))
                kM = uc.M
                kN = uc.F

Follow:
                ' A successful read gives 101 entries (nXdiv = 100), and each is copied with
                ' scaling: moments by kM, axial forces by kN.
                ReDim SL.Menv(nXdiv)
                ReDim SL.Nenv(nXdiv)
                For K0 = 0 To nXdiv
                    SL.Menv(K0) = MX(K0) * kM
                    SL.Nenv(K0) = NXX(K0) * kN
                Next

                K0 = K0
            Catch ex As Exception

            End Try


        End Sub


        ''' <summary>
        ''' Reads at most the first 137 lines of tempDIR &amp; jobname &amp; ".COU" into memory,
        ''' then parses one 100-row envelope starting at line index 36. The results go into M and P,
        ''' 101 entries each.
        ''' </summary>
        Public Sub ReadMomentAxialEnvelope(ByRef tempDIR As String, ByRef jobname As String, ByRef M() As Double, ByRef P() As Double)
            Dim vs As String
            Dim b, c As Integer
            Dim MO, PA As Double
            Dim process(), s As String
            Dim totlines As Integer
            Dim eofstring As String
            Try
                FileOpen(25, tempDIR & jobname & ".COU", OpenMode.Input) 'opens the accumulated storage file (or any data file, as they are all stored to disk under a common number)
                Dim EndOfData As Boolean = False
                totlines = -1
                While Not EOF(25) 'the accumulated storage file has a terminator at the end of the file, so the limits within this file are not well defined so much as it is important that the EOF detector be invoked, so that reading doesn't go beyond the end of the file
                    s = LineInput(25)
                    eofstring = eofstring & s & vbCrLf
                    totlines = totlines + 1
                    ReDim Preserve process(totlines)
                    process(totlines) = s
                    ' Reading stops once index 136 is stored; the last row parsed is index 135.
                    If totlines = 136 Then Exit While
                End While
                ' ReDim clears M and P before parsing. If a short line or bad number throws
                ' midway, the rows already read are kept and the rest stay 0.
                ReDim M(100)
                ReDim P(100)
                FileClose(25) 'closes accumulated storage file
                ' Rows 36 to 135 hold 100 points. Characters 6–18 are parsed as the axial value
                ' and 20–32 as the moment. CDbl follows the current culture, and the axial value
                ' is stored negated.
                c = 36
                For b = 0 To 99

                    vs = process(c).Substring(6, 13)
                    PA = CDbl(vs)
                    vs = process(c).Substring(20, 13)
                    MO = CDbl(vs)
                    P(b) = -PA
                    M(b) = MO
                    c = c + 1
                Next b
                ' Entry 100 copies entry 0, so the envelope closes back on its starting point.
                M(100) = M(0)
                P(100) = P(0)
            Catch ex As Exception
            End Try
            Try
                ' This second close covers the case where an exception skipped the first one; any
                ' error it raises is ignored.
                FileClose(25)
            Catch ex As Exception
            End Try

        End Sub

        ''' <summary>
        ''' Overload for several slabs. The reader fills each slab's envelopes in UnitConvert(1)
        ''' units, and they are then scaled in place unless MyU is 2.
        ''' </summary>
        Public Sub ReadSlabResults(ByRef SL() As Slab, ByRef tempDIR As String, ByRef Jobname As String, ByRef MyU As Integer)

            Dim nST As Integer
            Try
                ReadMomentAxialEnvelope(tempDIR, Jobname, SL)

                Dim K0, I, n As Integer
                Dim kM, kN As Double
                kM = 1.0
                kN = 1.0
                nST = SL.GetUpperBound(0)
                If MyU = 2 Then

                    GoTo Follow


                End If

                Dim uc As UnitConversion
                uc = DetermineUnitConvertor(UnitConvert(1), UnitConvert(MyU - 1))
                kM = uc.M
                kN = uc.F
                ' Scaling is in place and walks Menv's length, so each slab's Nenv must be at
                ' least as long as its Menv.
                For K0 = 0 To nST
                    n = SL(K0).Menv.GetUpperBound(0)
                    For I = 0 To n

                        SL(K0).Menv(I) *= kM
                        SL(K0).Nenv(I) *= kN
                    Next I

                Next K0
Follow:


            Catch ex As Exception

            End Try


        End Sub

        ''' <summary>
        ''' Multi-slab reader. Slab I's 100 rows start at line index 36 + 120 × I, and each slab's
        ''' envelopes are stored as 101 entries.
        ''' </summary>
        Public Sub ReadMomentAxialEnvelope(ByRef tempDIR As String, ByRef jobname As String, ByRef SL() As Slab)
            Dim vs As String
            Dim b, c As Integer
            Dim MO, PA As Double
            Dim process(), s As String
            Dim totlines As Integer
            Dim eofstring As String
            Dim nLast As Integer

            ' Each slab takes 120 lines after a 16-line lead. Two slabs give nLast = 256, which
            ' covers the second slab's last row at index 255.
            nLast = 16 + 120 * (SL.GetUpperBound(0) + 1)
            Try
                FileOpen(25, tempDIR & jobname & ".COU", OpenMode.Input) 'opens the accumulated storage file (or any data file, as they are all stored to disk under a common number)
                Dim EndOfData As Boolean = False
                totlines = -1
                While Not EOF(25) 'the accumulated storage file has a terminator at the end of the file, so the limits within this file are not well defined so much as it is important that the EOF detector be invoked, so that reading doesn't go beyond the end of the file
                    s = LineInput(25)
                    eofstring = eofstring & s & vbCrLf
                    totlines = totlines + 1
                    ReDim Preserve process(totlines)
                    process(totlines) = s
                    If totlines = nLast Then Exit While
                End While
                Dim I As Integer
                For I = 0 To SL.GetUpperBound(0)
                    ' Every slab gets fresh zeroed 101-entry arrays before parsing starts, so a
                    ' failure partway leaves the later slabs all zeros.
                    ReDim SL(I).Menv(100)
                    ReDim SL(I).Nenv(100)

                Next I

                FileClose(25) 'closes accumulated storage file
                c = 36
                For I = 0 To SL.GetUpperBound(0)
                    For b = 0 To 99

                        vs = process(c).Substring(6, 13)
                        PA = CDbl(vs)
                        vs = process(c).Substring(20, 13)
                        MO = CDbl(vs)
                        SL(I).Nenv(b) = -PA
                        SL(I).Menv(b) = MO
                        c = c + 1
                    Next b
                    ' As in the single-slab reader, entry 100 copies entry 0 to close each slab's
                    ' envelope.
                    SL(I).Nenv(100) = SL(I).Nenv(0)
                    SL(I).Menv(100) = SL(I).Menv(0)
                    ' After 100 rows c sits at the end of the block. Skipping 20 more lines moves
                    ' it to the first row of the next slab, e.g. from 136 to 156.
                    c = c + 20
                Next I


            Catch ex As Exception
            End Try
            Try
                ' Repeats the close in case an exception skipped the first one; any error here is
                ' ignored.
                FileClose(25)
            Catch ex As Exception
            End Try

        End Sub

    End Class


End Module
