' Reads and writes three sections of a delimited text results file: wall-element envelopes,
' wale-beam results and soil-nail results. Writers build one line at a time by joining values with
' the separator D and send it to file number nFILE with PrintLine. Readers load a line into e with
' ReadFileLineAndResetN and then pull successive fields from it with GetTextToCharNew, using nC as
' the position within that line. Each reader must consume exactly the lines its writer produced,
' in the same order, or the next section starts on the wrong line.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Module MOD_ResultsFile

    Partial Public Class ResultsFile

        ''' <summary>
        ''' Expects this layout: a heading line, a line holding the upper bound N, a second heading
        ''' line, then N+1 element rows of 13 values each, a summary heading, and one summary line
        ''' of 18 values.
        ''' </summary>
        Public Sub ReadWallElementEnvelopeResultsToText(ByRef MyW As WallElement, ByRef nC As Integer, ByRef e As String, ByRef MyVER As Double, ByRef D As String, ByRef nFILE As Integer)

            ' The first field of the heading line goes into sGet and is never used; reading it
            ' only moves past that line.
            ReadFileLineAndResetN(e, nFILE, nC)

            Dim sGet As String
            Dim N As Integer
            sGet = GetTextToCharNew(e, nC)


            Try

            ReadFileLineAndResetN(e, nFILE, nC)

            ' N is an upper bound, so N = 2 means three element rows, indexed 0 to 2. With Option
            ' Strict Off, the text converts to Integer implicitly, and non-numeric text throws
            ' into the Catch below.
            N = GetTextToCharNew(e, nC)

            If N < 0 Then

                Throw New Exception

            End If

            ReadFileLineAndResetN(e, nFILE, nC)
            sGet = GetTextToCharNew(e, nC)

            ' ReDim without Preserve discards any earlier envelope values, so every array is
            ' rebuilt with indices 0..N from this file only.
            ReDim MyW.EL(N)
            ReDim MyW.MenvN(N)
            ReDim MyW.MenvP(N)
            ReDim MyW.MenvNglobal(N)
            ReDim MyW.MenvPglobal(N)

            ReDim MyW.VIenvN(N)
            ReDim MyW.VJenvN(N)
            ReDim MyW.VIenvP(N)
            ReDim MyW.VJenvP(N)

            ReDim MyW.VIenvGlobalN(N)
            ReDim MyW.VJenvGlobalN(N)
            ReDim MyW.VIenvGlobalP(N)
            ReDim MyW.VJenvGlobalP(N)


            For i = 0 To N

                ' Each element row is read from its own line, and the fields are taken in a fixed
                ' order that the writer must match.
                ReadFileLineAndResetN(e, nFILE, nC)

                MyW.EL(i) = GetTextToCharNew(e, nC, D)

                MyW.MenvN(i) = GetTextToCharNew(e, nC, D)
                MyW.MenvP(i) = GetTextToCharNew(e, nC, D)

                MyW.MenvNglobal(i) = GetTextToCharNew(e, nC, D)
                MyW.MenvPglobal(i) = GetTextToCharNew(e, nC, D)

                MyW.VIenvN(i) = GetTextToCharNew(e, nC, D)
                MyW.VJenvN(i) = GetTextToCharNew(e, nC, D)
                MyW.VIenvP(i) = GetTextToCharNew(e, nC, D)
                MyW.VJenvP(i) = GetTextToCharNew(e, nC, D)

                MyW.VIenvGlobalN(i) = GetTextToCharNew(e, nC, D)
                MyW.VJenvGlobalN(i) = GetTextToCharNew(e, nC, D)
                MyW.VIenvGlobalP(i) = GetTextToCharNew(e, nC, D)
                MyW.VJenvGlobalP(i) = GetTextToCharNew(e, nC)

            Next

            ReadFileLineAndResetN(e, nFILE, nC)
            ' The summary heading line is skipped; the 18 values follow on the next line.
            sGet = GetTextToCharNew(e, nC)
            ReadFileLineAndResetN(e, nFILE, nC)


            ' Summary values in order: six moment values, six shear values, then three STR values
            ' and three i_ values.
            MyW.MmaxN = GetTextToCharNew(e, nC, D)
            MyW.MmaxP = GetTextToCharNew(e, nC, D)


            MyW.MmaxNglobal = GetTextToCharNew(e, nC, D)
            MyW.MmaxPglobal = GetTextToCharNew(e, nC, D)

            MyW.McapCritL = GetTextToCharNew(e, nC, D)
            MyW.McapCritR = GetTextToCharNew(e, nC, D)


            MyW.VmaxN = GetTextToCharNew(e, nC, D)
            MyW.VmaxP = GetTextToCharNew(e, nC, D)


            MyW.VmaxGlobal = GetTextToCharNew(e, nC, D)
            MyW.VminGlobal = GetTextToCharNew(e, nC, D)

            MyW.VcapCritL = GetTextToCharNew(e, nC, D)
            MyW.VcapCritR = GetTextToCharNew(e, nC, D)

            MyW.STRmax = GetTextToCharNew(e, nC, D)
            MyW.STRmaxM = GetTextToCharNew(e, nC, D)
            MyW.STRmaxV = GetTextToCharNew(e, nC, D)
            MyW.i_STRmax = GetTextToCharNew(e, nC, D)
            MyW.i_STRmaxM = GetTextToCharNew(e, nC, D)
            MyW.i_STRmaxV = GetTextToCharNew(e, nC)



            Catch ex As Exception
            ' On any exception, one more line is read and its first field dropped, and the method
            ' returns without rethrowing. The arrays may be partly filled, or not resized at all
            ' when N < 0.
            ReadFileLineAndResetN(e, nFILE, nC)
            sGet = GetTextToCharNew(e, nC)
        End Try

        End Sub


        ''' <summary>
        ''' MOD_WaleBeams.WriteWalebeamResults fills e, passed ByRef, with the wale-beam text before
        ''' the end marker is added.
        ''' </summary>
        Public Sub WriteWaleBeam_Results(ByRef DS As DesignSection, ByRef MyVER As Double, ByRef D As String, ByRef Pg As System.Windows.Forms.ProgressBar, ByRef PVAL As Integer, ByRef nFile As Integer, ByRef wls() As WaleSection)

            'ON WALES
            Dim e As String
            MOD_WaleBeams.WriteWalebeamResults(DS.WaleBeams, e, MyVER, D, DS, wls)
            ' The end marker is appended to the same string, so it goes out in the single
            ' PrintLine below.
            e += "END WALE BEAM RESULTS"
            PrintLine(nFile, e)

        End Sub

        Public Sub ReadWaleBeam_Results(ByRef nC As Integer, ByRef e As String, ByRef MyVER As Double, ByRef D As String, ByRef DS As DesignSection, ByRef PG As System.Windows.Forms.ProgressBar, ByRef PVAL As Integer, ByRef nFILE As Integer)

            'ON WALES
            MOD_WaleBeams.ReadwalebeamResults(DS.WaleBeams, nC, e, MyVER, D, nFILE)
            ' After the helper has read the wale data, this reads the end-marker line and discards
            ' its field.
            ReadFileLineAndResetN(e, nFILE, nC)
            Dim ss As String = GetTextToCharNew(e, nC)
            ' Setting nC to 0 leaves the position at the start of a line for whichever reader runs
            ' next.
            nC = 0
        End Sub


        ''' <summary>
        ''' Writes the heading, a count line "InDS D Inj D InNODE", then one data line per nail or a
        ''' no-results message, and finally the end marker.
        ''' </summary>
        Public Sub WriteSoiNailsOneDS(ByRef MyVER As Double, ByRef D As String, ByRef nFILE As Integer, ByRef DS As DesignSection)

            Dim eFILE As String

            eFILE = "SOIL NAIL RESULTS"
            PrintLine(nFILE, eFILE)

            Dim InDS, Inj, InNODE As Integer
            If Not DS.SoilNails Is Nothing Then

                ' All three sizes come from nail 0 only. Every other nail must have arrays at
                ' least that large, or the indexing below goes out of range.
                InDS = DS.SoilNails.GetUpperBound(0)
                ' Nail 0 must have a non-Nothing Fx array here.
                Inj = DS.SoilNails(0).Fx.GetUpperBound(0)

                If Not DS.SoilNails(0).Fi Is Nothing Then

                    InNODE = DS.SoilNails(0).Fi.GetUpperBound(0)

                Else

                    ' -1 marks that there are no nodal arrays, which makes the node loop below get
                    ' skipped for every nail.
                    InNODE = -1

                End If

            Else

                ' Inj keeps its default of 0 in this branch, so the count line becomes "-1", D,
                ' "0", D, "-1".
                InDS = -1
                InNODE = -1

            End If

            eFILE = CStr(InDS) + D + CStr(Inj) + D + CStr(InNODE)
            PrintLine(nFILE, eFILE)

            If InDS < 0 Then

                eFILE = "NO SOIL NAIL RESULTS FOR THIS SOIL NAIL"
                PrintLine(nFILE, eFILE)
                ' Jumping to D0707 skips every nail but still writes the end marker, so a reader
                ' can find the close of the section.
                GoTo D0707

            End If


            For i = 0 To InDS

                eFILE = ""
                ' Because InNODE comes from nail 0, this message is written on its own line once
                ' for each nail. The nail's per-case and summary values still follow on the next
                ' line.
                If InNODE < 0 Then

                    eFILE = "NO NODES EXIST"
                    PrintLine(nFILE, eFILE)
                    eFILE = ""
                    GoTo D0708
                End If

                ' For each node, 8 values are written per case, then Xi and Zi. With InNODE = 1
                ' and Inj = 2, that gives 2 × (3 × 8 + 2) = 52 fields.
                For z = 0 To InNODE
                    For CC = 0 To Inj


                        eFILE = eFILE + CStr(DS.SoilNails(i).Fi(z, CC)) + D
                        eFILE = eFILE + CStr(DS.SoilNails(i).T(z, CC)) + D
                        eFILE = eFILE + CStr(DS.SoilNails(i).M(z, CC)) + D

                        eFILE = eFILE + CStr(DS.SoilNails(i).qU(z, CC)) + D
                        eFILE = eFILE + CStr(DS.SoilNails(i).kS(z, CC)) + D


                        eFILE = eFILE + CStr(DS.SoilNails(i).Lo(z, CC)) + D
                        eFILE = eFILE + CStr(DS.SoilNails(i).pu(z, CC)) + D
                        eFILE = eFILE + CStr(DS.SoilNails(i).SFu(z, CC)) + D

                    Next CC

                    eFILE = eFILE + CStr(DS.SoilNails(i).Xi(z)) + D
                    eFILE = eFILE + CStr(DS.SoilNails(i).Zi(z)) + D


                Next z


D0708:
                ' Each case adds 27 values plus Tc rows 0 to 4, so 32 fields per case. Tc's first
                ' dimension must reach index 4.
                For CC = 0 To Inj


                    eFILE = eFILE + CStr(DS.SoilNails(i).Fx(CC)) + D
                    eFILE = eFILE + CStr(DS.SoilNails(i).FxMAX(CC)) + D
                    eFILE = eFILE + CStr(DS.SoilNails(i).IxxCalc(CC)) + D
                    eFILE = eFILE + CStr(DS.SoilNails(i).SxxCalc(CC)) + D
                    eFILE = eFILE + CStr(DS.SoilNails(i).Tshear(CC)) + D
                    eFILE = eFILE + CStr(DS.SoilNails(i).TshearMax(CC)) + D
                    eFILE = eFILE + CStr(DS.SoilNails(i).XintShear(CC)) + D
                    eFILE = eFILE + CStr(DS.SoilNails(i).ZintShear(CC)) + D
                    eFILE = eFILE + CStr(DS.SoilNails(i).IintShear(CC)) + D
                    eFILE = eFILE + CStr(DS.SoilNails(i).XintShearMAX(CC)) + D
                    eFILE = eFILE + CStr(DS.SoilNails(i).ZintShearMAX(CC)) + D
                    eFILE = eFILE + CStr(DS.SoilNails(i).IintShearMAX(CC)) + D
                    eFILE = eFILE + CStr(DS.SoilNails(i).DRside(CC)) + D
                    eFILE = eFILE + CStr(DS.SoilNails(i).StressCheck(CC)) + D
                    eFILE = eFILE + CStr(DS.SoilNails(i).StressCheckGEO(CC)) + D
                    eFILE = eFILE + CStr(DS.SoilNails(i).StressCheckSTR(CC)) + D
                    eFILE = eFILE + CStr(DS.SoilNails(i).StressCheckSTRV(CC)) + D
                    eFILE = eFILE + CStr(DS.SoilNails(i).Pall(CC)) + D
                    eFILE = eFILE + CStr(DS.SoilNails(i).Pult(CC)) + D
                    eFILE = eFILE + CStr(DS.SoilNails(i).PallSTR(CC)) + D
                    eFILE = eFILE + CStr(DS.SoilNails(i).PallGEO(CC)) + D
                    eFILE = eFILE + CStr(DS.SoilNails(i).PultSTR(CC)) + D
                    eFILE = eFILE + CStr(DS.SoilNails(i).PultGEO(CC)) + D
                    eFILE = eFILE + CStr(DS.SoilNails(i).FS_GEO(CC)) + D
                    eFILE = eFILE + CStr(DS.SoilNails(i).FS_STR(CC)) + D
                    eFILE = eFILE + CStr(DS.SoilNails(i).PultSTRV(CC)) + D
                    eFILE = eFILE + CStr(DS.SoilNails(i).MultSRT(CC)) + D

                    eFILE = eFILE + CStr(DS.SoilNails(i).Tc(0, CC)) + D
                    eFILE = eFILE + CStr(DS.SoilNails(i).Tc(1, CC)) + D
                    eFILE = eFILE + CStr(DS.SoilNails(i).Tc(2, CC)) + D
                    eFILE = eFILE + CStr(DS.SoilNails(i).Tc(3, CC)) + D
                    eFILE = eFILE + CStr(DS.SoilNails(i).Tc(4, CC)) + D

                Next CC


                ' Fourteen per-nail scalars follow. Every value, including the last, is followed
                ' by D, so each line ends with a separator.
                eFILE = eFILE + CStr(DS.SoilNails(i).StressCheckMax) + D
                eFILE = eFILE + CStr(DS.SoilNails(i).StressCheckMaxSTR) + D
                eFILE = eFILE + CStr(DS.SoilNails(i).StressCheckMaxSTRV) + D
                eFILE = eFILE + CStr(DS.SoilNails(i).StressCheckMaxGEO) + D
                eFILE = eFILE + CStr(DS.SoilNails(i).Rmax) + D
                eFILE = eFILE + CStr(DS.SoilNails(i).Rmin) + D


                eFILE = eFILE + CStr(DS.SoilNails(i).RmaxGlobal) + D
                eFILE = eFILE + CStr(DS.SoilNails(i).RminGlobal) + D

                eFILE = eFILE + CStr(DS.SoilNails(i).StressCheckMaxGlobal) + D
                eFILE = eFILE + CStr(DS.SoilNails(i).StressCheckMaxSTRGlobal) + D
                eFILE = eFILE + CStr(DS.SoilNails(i).StressCheckMaxGEOGlobal) + D

                eFILE = eFILE + CStr(DS.SoilNails(i).iSTmaxCHK) + D
                eFILE = eFILE + CStr(DS.SoilNails(i).iSTmaxSTR) + D
                eFILE = eFILE + CStr(DS.SoilNails(i).iSTmaxGEO) + D

                ' All node, case and scalar values for nail i go out as one line.
                PrintLine(nFILE, eFILE)
            Next i


D0707:
            ' The end marker is written on every path, whether or not any nails were found.
            eFILE = "END SOIL NAIL RESULTS"
            PrintLine(nFILE, eFILE)

        End Sub


    End Class

End Module
