' Reads two wall result sections from an open results file into a ModMain.Wall: a table of summary
' values with one row per index, and a single line of shear reinforcement checks. Both methods
' step through the file with ReadFileLineAndResetN, which loads the next line into e and resets
' the cursor nC. They then take fields with GetTextToCharNew up to delimiter D, and the last field
' on each line ends at vbCr. Because e, nC and nFILE are shared by reference, each method leaves
' the file positioned just after the lines it consumed.
Partial Module MOD_ResultsFile

    Partial Public Class ResultsFile

#Region "Read File Items"

#Region "Wall Items"

        ''' <summary>
        ''' Skips a title line, reads a count line, skips a column header line, then reads nS + 1
        ''' data rows. For example, a count of 2 produces three rows filling indices 0 to 2.
        ''' </summary>
        Public Sub ReadWallTableSummaryItems(ByRef W As ModMain.Wall, ByRef nC As Integer, ByRef e As String, ByRef MyVER As Double, ByRef D As String, ByRef nFILE As Integer)
            ReadFileLineAndResetN(e, nFILE, nC)
            Dim S As String = GetTextToCharNew(e, nC, vbCr)
            Dim nS As Integer
            Try
                ReadFileLineAndResetN(e, nFILE, nC)
                nS = CInt(GetTextToCharNew(e, nC, vbCr))
                ' A negative count, or one past the upper bound of W.iExc, is treated as a read
                ' failure and jumps to the Catch.
                If nS < 0 OrElse nS > UBound(W.iExc) Then Throw New Exception
                ReadFileLineAndResetN(e, nFILE, nC)
                S = GetTextToCharNew(e, nC, vbCr)

                ' Only these four arrays are resized. The other arrays written below are indexed
                ' by n, so they must already hold at least nS + 1 entries.
                ReDim W.MmaxST(nS), W.MminST(nS), W.VmaxST(nS), W.VminST(nS)

                For n = 0 To nS
                    ReadFileLineAndResetN(e, nFILE, nC)
                    ' The first field of each row is read into S and not stored.
                    S = GetTextToCharNew(e, nC, D)
                    W.iExc(n) = CInt(GetTextToCharNew(e, nC, D))      '20
                    W.iSur(n) = CInt(GetTextToCharNew(e, nC, D))      '19
                    W.MmaxST(n) = CDbl(GetTextToCharNew(e, nC, D))        '18
                    W.MminST(n) = CDbl(GetTextToCharNew(e, nC, D))        '17
                    W.VmaxST(n) = CDbl(GetTextToCharNew(e, nC, D))        '16
                    W.VminST(n) = CDbl(GetTextToCharNew(e, nC, D))        '15
                    W.PmaxST(n) = CDbl(GetTextToCharNew(e, nC, D))        '14
                    W.PminST(n) = CDbl(GetTextToCharNew(e, nC, D))        '13
                    W.STRmaxMST(n) = CDbl(GetTextToCharNew(e, nC, D))     '12
                    W.STRmaxVST(n) = CDbl(GetTextToCharNew(e, nC, D))     '11
                    W.STRmaxST(n) = CDbl(GetTextToCharNew(e, nC, D))      '10
                    W.LagPressure(n) = CDbl(GetTextToCharNew(e, nC, D))   ' 9
                    W.LagMcap(n) = CDbl(GetTextToCharNew(e, nC, D))       ' 8
                    W.LagVcap(n) = CDbl(GetTextToCharNew(e, nC, D))       ' 7
                    W.LagM(n) = CDbl(GetTextToCharNew(e, nC, D))          ' 6
                    W.LagV(n) = CDbl(GetTextToCharNew(e, nC, D))
                    W.LagFSv(n) = CDbl(GetTextToCharNew(e, nC, D))
                    W.LagFSm(n) = CDbl(GetTextToCharNew(e, nC, D))
                    W.LagP(n) = CDbl(GetTextToCharNew(e, nC, vbCr))
                Next

            Catch ex As Exception
                ' Any conversion or bounds failure ends up here and discards one more line. Rows
                ' already read stay in W.
                nS = -1
                ReadFileLineAndResetN(e, nFILE, nC)
                S = GetTextToCharNew(e, nC, vbCr)
            End Try

        End Sub

        ''' <summary>
        ''' Skips two header lines, then reads eight values from one line in a fixed order.
        ''' Conversion errors here are not caught and pass to the caller.
        ''' </summary>
        Public Sub ReadWallShearRequirements(ByRef W As ModMain.Wall, ByRef nC As Integer, ByRef e As String, ByRef MyVER As Double, ByRef D As String, ByRef nFILE As Integer)
            Dim S As String
            ReadFileLineAndResetN(e, nFILE, nC)
            S = GetTextToCharNew(e, nC, vbCr)
            ReadFileLineAndResetN(e, nFILE, nC)
            S = GetTextToCharNew(e, nC, vbCr)
            ReadFileLineAndResetN(e, nFILE, nC)
            W.Shear_ReinforcementIsChecked = CBool(GetTextToCharNew(e, nC, D))
            W.Shear_MeetsMinArea = CBool(GetTextToCharNew(e, nC, D))
            W.Shear_MinShearAreaCode = CDbl(GetTextToCharNew(e, nC, D))
            W.Shear_MaxSpaceV = CDbl(GetTextToCharNew(e, nC, D))
            W.Shear_MinSpaceV = CDbl(GetTextToCharNew(e, nC, D))
            W.Shear_MeetsSpacing = CBool(GetTextToCharNew(e, nC, D))
            W.Shear_MinSize = CDbl(GetTextToCharNew(e, nC, D))
            W.Shear_MeetsMinSize = CBool(GetTextToCharNew(e, nC, vbCr))
        End Sub

#End Region

#End Region

    End Class

End Module
