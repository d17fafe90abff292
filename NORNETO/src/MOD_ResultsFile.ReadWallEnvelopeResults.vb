' Loads one wall's envelope results from an open text results file into the Wall object. The
' section runs as a caption line, a line holding the top point index nP, another caption, nP + 1
' data rows, a caption and one summary line. GetTextToCharNew pulls fields from the current line e
' in order, advancing nC, so fields must be read in exactly the order they were written. Any parse
' failure or a negative nP jumps to the Catch block, which reads one more line and returns.
Imports DEEPEX
Imports CBase_Report

Partial Module MOD_ResultsFile
    Partial Public Class ResultsFile

#Region "Reading/loadSaving from TEXT"

        ''' <summary>
        ''' e, nC and nFILE are passed ByRef so the line text, the cursor and the file position
        ''' carry over between calls; D is the field separator inside a line.
        ''' </summary>
        Public Sub ReadWallEnvelopeResultsToText(ByRef MyW As Wall, ByRef nC As Integer, ByRef e As String, ByRef MyVER As Double, ByRef D As String, ByRef nFILE As Integer)

            Dim i As Integer
            Dim dt As String

            'printing 

            ReadFileLineAndResetN(e, nFILE, nC)
            dt = GetTextToCharNew(e, nC, vbCr)

            Try
                'printing
                ReadFileLineAndResetN(e, nFILE, nC)
                ' nP is an upper bound, not a count: nP = 2 gives indices 0, 1 and 2, so three
                ' data rows follow.
                Dim nP As Integer = CInt(GetTextToCharNew(e, nC, vbCr)) '0,1,2,.....
                ' A negative value is sent to the Catch block rather than sizing arrays with it.
                If nP < 0 Then
                    Throw New Exception
                End If


                'printing 
                ReadFileLineAndResetN(e, nFILE, nC)
                dt = GetTextToCharNew(e, nC, vbCr)

                ' ReDim without Preserve drops any previous results, so every array is rebuilt
                ' with nP + 1 slots before the rows fill it.
                ReDim MyW.EL(nP), MyW.MenvN(nP), MyW.MenvP(nP), MyW.MenvNglobal(nP), MyW.MenvPglobal(nP), MyW.Mcrack(nP), MyW.nPoissonI(nP), MyW.nPoissonJ(nP), MyW.BL(nP), MyW.BR(nP)
                ReDim MyW.VIenvN(nP), MyW.VJenvN(nP), MyW.VIenvP(nP), MyW.VJenvP(nP), MyW.VIenvGlobalN(nP), MyW.VJenvGlobalN(nP), MyW.VIenvGlobalP(nP), MyW.VJenvGlobalP(nP), MyW.DXenvN(nP), MyW.DXenvP(nP), MyW.DXenvNglobal(nP), MyW.DXenvPglobal(nP)

                For i = 0 To nP
                    ReadFileLineAndResetN(e, nFILE, nC)

                    ' Each row has 22 fields in this fixed order: position, moments, crack moment,
                    ' shears, displacements, the two nPoisson values, BL and BR.
                    MyW.EL(i) = CDbl(GetTextToCharNew(e, nC, D))
                    MyW.MenvN(i) = CDbl(GetTextToCharNew(e, nC, D))
                    MyW.MenvP(i) = CDbl(GetTextToCharNew(e, nC, D))
                    MyW.MenvNglobal(i) = CDbl(GetTextToCharNew(e, nC, D))
                    MyW.MenvPglobal(i) = CDbl(GetTextToCharNew(e, nC, D))

                    MyW.Mcrack(i) = CDbl(GetTextToCharNew(e, nC, D))

                    MyW.VIenvN(i) = CDbl(GetTextToCharNew(e, nC, D))
                    MyW.VJenvN(i) = CDbl(GetTextToCharNew(e, nC, D))
                    MyW.VIenvP(i) = CDbl(GetTextToCharNew(e, nC, D))
                    MyW.VJenvP(i) = CDbl(GetTextToCharNew(e, nC, D))
                    MyW.VIenvGlobalN(i) = CDbl(GetTextToCharNew(e, nC, D))
                    MyW.VJenvGlobalN(i) = CDbl(GetTextToCharNew(e, nC, D))
                    MyW.VIenvGlobalP(i) = CDbl(GetTextToCharNew(e, nC, D))
                    MyW.VJenvGlobalP(i) = CDbl(GetTextToCharNew(e, nC, D))

                    MyW.DXenvN(i) = CDbl(GetTextToCharNew(e, nC, D))
                    MyW.DXenvP(i) = CDbl(GetTextToCharNew(e, nC, D))
                    MyW.DXenvNglobal(i) = CDbl(GetTextToCharNew(e, nC, D))
                    MyW.DXenvPglobal(i) = CDbl(GetTextToCharNew(e, nC, D))

                    MyW.nPoissonI(i) = CDbl(GetTextToCharNew(e, nC, D))
                    MyW.nPoissonJ(i) = CDbl(GetTextToCharNew(e, nC, D))
                    MyW.BL(i) = CDbl(GetTextToCharNew(e, nC, D))
                    ' The last field of a row ends at the carriage return instead of D.
                    MyW.BR(i) = CDbl(GetTextToCharNew(e, nC, vbCr))

                Next

                'printing 
                ReadFileLineAndResetN(e, nFILE, nC)
                ' This caption is skipped, then a single line gives the wall-wide maxima,
                ' capacities and peak ratios.
                dt = GetTextToCharNew(e, nC, vbCr)
                ReadFileLineAndResetN(e, nFILE, nC)
                MyW.MmaxN = CDbl(GetTextToCharNew(e, nC, D))
                MyW.MmaxP = CDbl(GetTextToCharNew(e, nC, D))
                MyW.MmaxNglobal = CDbl(GetTextToCharNew(e, nC, D))
                MyW.MmaxPglobal = CDbl(GetTextToCharNew(e, nC, D))

                MyW.McapCritL = CDbl(GetTextToCharNew(e, nC, D))
                MyW.McapCritR = CDbl(GetTextToCharNew(e, nC, D))

                MyW.VmaxN = CDbl(GetTextToCharNew(e, nC, D))
                MyW.VmaxP = CDbl(GetTextToCharNew(e, nC, D))
                MyW.VmaxGlobal = CDbl(GetTextToCharNew(e, nC, D))
                MyW.VminGlobal = CDbl(GetTextToCharNew(e, nC, D))
                MyW.VcapCritL = CDbl(GetTextToCharNew(e, nC, D))
                MyW.VcapCritR = CDbl(GetTextToCharNew(e, nC, D))
                MyW.STRmax = CDbl(GetTextToCharNew(e, nC, D))
                MyW.STRmaxM = CDbl(GetTextToCharNew(e, nC, D))
                MyW.STRmaxV = CDbl(GetTextToCharNew(e, nC, D))
                ' The three index fields go through CInt, so they must be written as whole
                ' numbers.
                MyW.i_STRmax = CInt(GetTextToCharNew(e, nC, D))
                MyW.i_STRmaxM = CInt(GetTextToCharNew(e, nC, D))
                MyW.i_STRmaxV = CInt(GetTextToCharNew(e, nC, vbCr))

            Catch ex As Exception

                ' The failure can happen partway through the section, so this extra read leaves
                ' the file wherever that point plus one line falls.
                ReadFileLineAndResetN(e, nFILE, nC)
                dt = GetTextToCharNew(e, nC, vbCr)

            End Try

        End Sub

#End Region
#Region "Reading/loadSaving from BINARY"


#End Region

    End Class
End Module
