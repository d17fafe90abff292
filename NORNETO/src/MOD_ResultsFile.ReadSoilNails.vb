' Reads the soil-nail results block of one design section from an open text results file into the
' DS.SoilNails entries. The method moves line by line through the file, keeping the current line
' in e and a running character position in nC, both shared ByRef with the caller. GetTextToCharNew
' takes fields from e in order, using nC as its position. A header line gives the last set index
' and the upper bounds for nails and points. Each set then takes one line, whose fields are read
' in a fixed order into freshly redimensioned arrays; DS.SoilNails must already be sized by the
' caller.
Option Strict Off
Option Explicit On

Imports NORNETO.MOD_VARIABLES
Imports NORNETO.MOD_DesignSections

Partial Module MOD_ResultsFile
    Partial Public Class ResultsFile

        ''' <summary>
        ''' Consumes a fixed number of lines: when n is negative, four lines (marker, header, one
        ''' skipped line, trailing marker); otherwise three plus one line per set, so a header with
        ''' n = 1 consumes five lines. Only the order of GetTextToCharNew calls ties each field to
        ''' its array slot.
        ''' </summary>
        Public Sub ReadSoilNailOneDS(ByRef DS As DesignSection, ByRef nC As Integer, ByRef e As String, ByRef MyVER As Double, ByRef D As String, ByRef nFILE As Integer)
            ReadFileLineAndResetN(e, nFILE, nC) '---CUT
            ReadFileLineAndResetN(e, nFILE, nC) '---NUMBER_OF_SOIL_NAILS,NUMBER_OF_SOIL_NAILS_POINTS
            Dim n As Integer
            Dim nSoilNails As Integer
            Dim nSoilNablePoints As Integer
            Dim NableIndex As Integer
            Dim PointIndex As Integer
            Dim NpointIndex As Integer

            ' The cursor is zeroed so parsing of the header line starts at its first character.
            nC = 0
            n = GetTextToCharNew(e, nC, D)
            nSoilNails = GetTextToCharNew(e, nC, D)

            ' The last header field is read up to a carriage return rather than up to D. Example:
            ' with D = "," and a header line "1,2,3", n = 1, nSoilNails = 2 and nSoilNablePoints =
            ' 3. The values act as upper bounds, so this means two sets, three nails and four
            ' points.
            nSoilNablePoints = GetTextToCharNew(e, nC, ControlChars.Cr)
            'REM for the calculations s/n has matrix with nSoilNablePoints-1 rows & nSoilNails colums the last calculation point 'j of the slope

            If n < 0 Then
                ' With a negative set index there are no sets, but one line is still read, so the
                ' final marker read stays aligned with the file layout.
                ReadFileLineAndResetN(e, nFILE, nC)
            Else
                ' The bound is inclusive, so n + 1 sets are read. DS.SoilNails is not resized
                ' here, so it must already have an element at index n.
                For NableIndex = 0 To n
                    '-------------------------------
                    If nSoilNablePoints < 0 Then
                        ' With a negative points bound the set's line is still read, but the
                        ' per-point arrays are not rebuilt and keep whatever they held before. The
                        ' per-nail and summary fields below are still parsed from this same line.
                        ReadFileLineAndResetN(e, nFILE, nC)
                    Else
                        ReadFileLineAndResetN(e, nFILE, nC) '---SLOPE CONFIGURATION ORIENTED   KPO   1 SOIL NAIL
                        ' ReDim without Preserve discards earlier contents; each matrix gets
                        ' (nSoilNablePoints + 1) rows by (nSoilNails + 1) columns, both indexed
                        ' from zero.
                        ReDim DS.SoilNails(NableIndex).Fi(nSoilNablePoints, nSoilNails)
                        ReDim DS.SoilNails(NableIndex).T(nSoilNablePoints, nSoilNails)
                        ReDim DS.SoilNails(NableIndex).M(nSoilNablePoints, nSoilNails)

                        ReDim DS.SoilNails(NableIndex).qU(nSoilNablePoints, nSoilNails)
                        ReDim DS.SoilNails(NableIndex).kS(nSoilNablePoints, nSoilNails)
                        ReDim DS.SoilNails(NableIndex).Lo(nSoilNablePoints, nSoilNails)
                        ReDim DS.SoilNails(NableIndex).pu(nSoilNablePoints, nSoilNails)
                        ReDim DS.SoilNails(NableIndex).SFu(nSoilNablePoints, nSoilNails)
                        ' SFdistribute, SFdistributeMOB, FXmobilized and MOB_Factor are sized here
                        ' but this method fills none of them, so after reading they hold only
                        ' default values.
                        ReDim DS.SoilNails(NableIndex).SFdistribute(nSoilNablePoints, nSoilNails)
                        ReDim DS.SoilNails(NableIndex).SFdistributeMOB(nSoilNablePoints, nSoilNails)
                        ReDim DS.SoilNails(NableIndex).FXmobilized(nSoilNablePoints, nSoilNails)
                        ReDim DS.SoilNails(NableIndex).MOB_Factor(nSoilNablePoints, nSoilNails)

                        ' Xi and Zi hold one coordinate pair per point, indexed like the matrix
                        ' rows.
                        ReDim DS.SoilNails(NableIndex).Xi(nSoilNablePoints)
                        ReDim DS.SoilNails(NableIndex).Zi(nSoilNablePoints)

                        'REM READ X,Y---
                        For PointIndex = 0 To nSoilNablePoints
                            ' Field order within a set's line is point-major: for each point,
                            ' eight values per nail, then Xi and Zi. Example with a points bound
                            ' of 2 and a nails bound of 1: 3 × (2 × 8 + 2) = 54 fields.
                            For NpointIndex = 0 To nSoilNails
                                '-------------------------------------------------------------------
                                DS.SoilNails(NableIndex).Fi(PointIndex, NpointIndex) = GetTextToCharNew(e, nC, D)
                                DS.SoilNails(NableIndex).T(PointIndex, NpointIndex) = GetTextToCharNew(e, nC, D)
                                DS.SoilNails(NableIndex).M(PointIndex, NpointIndex) = GetTextToCharNew(e, nC, D)

                                DS.SoilNails(NableIndex).qU(PointIndex, NpointIndex) = GetTextToCharNew(e, nC, D)
                                DS.SoilNails(NableIndex).kS(PointIndex, NpointIndex) = GetTextToCharNew(e, nC, D)
                                DS.SoilNails(NableIndex).Lo(PointIndex, NpointIndex) = GetTextToCharNew(e, nC, D)
                                DS.SoilNails(NableIndex).pu(PointIndex, NpointIndex) = GetTextToCharNew(e, nC, D)
                                DS.SoilNails(NableIndex).SFu(PointIndex, NpointIndex) = GetTextToCharNew(e, nC, D)
                                '------------------------------------------------------------------
                            Next NpointIndex
                            '----------------------------------------------------------------------
                            DS.SoilNails(NableIndex).Xi(PointIndex) = GetTextToCharNew(e, nC, D)
                            DS.SoilNails(NableIndex).Zi(PointIndex) = GetTextToCharNew(e, nC, D)

                            '----------------------------------------------------------------------
                        Next PointIndex
                    End If

                    '----------------------------------
                    '----------------------------------
                    '----------------------------------
                    ReDim DS.SoilNails(NableIndex).Fx(nSoilNails)
                    ReDim DS.SoilNails(NableIndex).FxMAX(nSoilNails)
                    ReDim DS.SoilNails(NableIndex).IxxCalc(nSoilNails)
                    ReDim DS.SoilNails(NableIndex).SxxCalc(nSoilNails)
                    ReDim DS.SoilNails(NableIndex).Tshear(nSoilNails)
                    ReDim DS.SoilNails(NableIndex).TshearMax(nSoilNails)
                    ReDim DS.SoilNails(NableIndex).XintShear(nSoilNails)
                    ReDim DS.SoilNails(NableIndex).ZintShear(nSoilNails)
                    ReDim DS.SoilNails(NableIndex).IintShear(nSoilNails)

                    ReDim DS.SoilNails(NableIndex).XintShearMAX(nSoilNails)
                    ReDim DS.SoilNails(NableIndex).ZintShearMAX(nSoilNails)
                    ReDim DS.SoilNails(NableIndex).IintShearMAX(nSoilNails)

                    ReDim DS.SoilNails(NableIndex).DRside(nSoilNails)
                    ReDim DS.SoilNails(NableIndex).StressCheck(nSoilNails)
                    ReDim DS.SoilNails(NableIndex).StressCheckGEO(nSoilNails)
                    ReDim DS.SoilNails(NableIndex).StressCheckSTR(nSoilNails)
                    ReDim DS.SoilNails(NableIndex).StressCheckSTRV(nSoilNails)

                    ReDim DS.SoilNails(NableIndex).Pall(nSoilNails)
                    ReDim DS.SoilNails(NableIndex).Pult(nSoilNails)
                    ReDim DS.SoilNails(NableIndex).PallSTR(nSoilNails)
                    ReDim DS.SoilNails(NableIndex).PallGEO(nSoilNails)
                    ReDim DS.SoilNails(NableIndex).PultSTR(nSoilNails)
                    ReDim DS.SoilNails(NableIndex).PultGEO(nSoilNails)
                    ReDim DS.SoilNails(NableIndex).FS_GEO(nSoilNails)
                    ReDim DS.SoilNails(NableIndex).FS_STR(nSoilNails)
                    ReDim DS.SoilNails(NableIndex).PultSTRV(nSoilNails)
                    ReDim DS.SoilNails(NableIndex).MultSRT(nSoilNails)
                    ' Tc has an upper bound of 4 in its first dimension, giving five rows for each
                    ' nail.
                    ReDim DS.SoilNails(NableIndex).Tc(4, nSoilNails)


                    ' Each nail takes 32 consecutive fields: 27 single values followed by Tc rows
                    ' 0 to 4. Continuing the example, two nails add 64 fields after the first 54.
                    For NpointIndex = 0 To nSoilNails
                        '-------------------------------------------------------------------
                        DS.SoilNails(NableIndex).Fx(NpointIndex) = GetTextToCharNew(e, nC, D)
                        DS.SoilNails(NableIndex).FxMAX(NpointIndex) = GetTextToCharNew(e, nC, D)
                        DS.SoilNails(NableIndex).IxxCalc(NpointIndex) = GetTextToCharNew(e, nC, D)
                        DS.SoilNails(NableIndex).SxxCalc(NpointIndex) = GetTextToCharNew(e, nC, D)
                        DS.SoilNails(NableIndex).Tshear(NpointIndex) = GetTextToCharNew(e, nC, D)
                        DS.SoilNails(NableIndex).TshearMax(NpointIndex) = GetTextToCharNew(e, nC, D)
                        DS.SoilNails(NableIndex).XintShear(NpointIndex) = GetTextToCharNew(e, nC, D)
                        DS.SoilNails(NableIndex).ZintShear(NpointIndex) = GetTextToCharNew(e, nC, D)
                        DS.SoilNails(NableIndex).IintShear(NpointIndex) = GetTextToCharNew(e, nC, D)

                        DS.SoilNails(NableIndex).XintShearMAX(NpointIndex) = GetTextToCharNew(e, nC, D)
                        DS.SoilNails(NableIndex).ZintShearMAX(NpointIndex) = GetTextToCharNew(e, nC, D)
                        DS.SoilNails(NableIndex).IintShearMAX(NpointIndex) = GetTextToCharNew(e, nC, D)

                        DS.SoilNails(NableIndex).DRside(NpointIndex) = GetTextToCharNew(e, nC, D)
                        DS.SoilNails(NableIndex).StressCheck(NpointIndex) = GetTextToCharNew(e, nC, D)
                        DS.SoilNails(NableIndex).StressCheckGEO(NpointIndex) = GetTextToCharNew(e, nC, D)
                        DS.SoilNails(NableIndex).StressCheckSTR(NpointIndex) = GetTextToCharNew(e, nC, D)
                        DS.SoilNails(NableIndex).StressCheckSTRV(NpointIndex) = GetTextToCharNew(e, nC, D)

                        DS.SoilNails(NableIndex).Pall(NpointIndex) = GetTextToCharNew(e, nC, D)
                        DS.SoilNails(NableIndex).Pult(NpointIndex) = GetTextToCharNew(e, nC, D)
                        DS.SoilNails(NableIndex).PallSTR(NpointIndex) = GetTextToCharNew(e, nC, D)
                        DS.SoilNails(NableIndex).PallGEO(NpointIndex) = GetTextToCharNew(e, nC, D)
                        DS.SoilNails(NableIndex).PultSTR(NpointIndex) = GetTextToCharNew(e, nC, D)
                        DS.SoilNails(NableIndex).PultGEO(NpointIndex) = GetTextToCharNew(e, nC, D)
                        DS.SoilNails(NableIndex).FS_GEO(NpointIndex) = GetTextToCharNew(e, nC, D)
                        DS.SoilNails(NableIndex).FS_STR(NpointIndex) = GetTextToCharNew(e, nC, D)
                        DS.SoilNails(NableIndex).PultSTRV(NpointIndex) = GetTextToCharNew(e, nC, D)
                        DS.SoilNails(NableIndex).MultSRT(NpointIndex) = GetTextToCharNew(e, nC, D)

                        DS.SoilNails(NableIndex).Tc(0, NpointIndex) = GetTextToCharNew(e, nC, D)
                        DS.SoilNails(NableIndex).Tc(1, NpointIndex) = GetTextToCharNew(e, nC, D)
                        DS.SoilNails(NableIndex).Tc(2, NpointIndex) = GetTextToCharNew(e, nC, D)
                        DS.SoilNails(NableIndex).Tc(3, NpointIndex) = GetTextToCharNew(e, nC, D)
                        DS.SoilNails(NableIndex).Tc(4, NpointIndex) = GetTextToCharNew(e, nC, D)
                    Next NpointIndex

                    ' Fourteen set-level values close the line. In the running example the set's
                    ' line therefore carries 54 + 64 + 14 = 132 fields in total.
                    DS.SoilNails(NableIndex).StressCheckMax = GetTextToCharNew(e, nC, D)
                    DS.SoilNails(NableIndex).StressCheckMaxSTR = GetTextToCharNew(e, nC, D)
                    DS.SoilNails(NableIndex).StressCheckMaxSTRV = GetTextToCharNew(e, nC, D)
                    DS.SoilNails(NableIndex).StressCheckMaxGEO = GetTextToCharNew(e, nC, D)
                    DS.SoilNails(NableIndex).Rmax = GetTextToCharNew(e, nC, D)
                    DS.SoilNails(NableIndex).Rmin = GetTextToCharNew(e, nC, D)
                    DS.SoilNails(NableIndex).RmaxGlobal = GetTextToCharNew(e, nC, D)
                    DS.SoilNails(NableIndex).RminGlobal = GetTextToCharNew(e, nC, D)

                    DS.SoilNails(NableIndex).StressCheckMaxGlobal = GetTextToCharNew(e, nC, D)
                    DS.SoilNails(NableIndex).StressCheckMaxSTRGlobal = GetTextToCharNew(e, nC, D)
                    DS.SoilNails(NableIndex).StressCheckMaxGEOGlobal = GetTextToCharNew(e, nC, D)
                    ' iSTmaxCHK, iSTmaxSTR and iSTmaxGEO are read in the same way as the values
                    ' before them, directly from the next three fields.
                    DS.SoilNails(NableIndex).iSTmaxCHK = GetTextToCharNew(e, nC, D)
                    DS.SoilNails(NableIndex).iSTmaxSTR = GetTextToCharNew(e, nC, D)
                    DS.SoilNails(NableIndex).iSTmaxGEO = GetTextToCharNew(e, nC, D)

                    '==================================================================================================
                Next NableIndex
            End If

            ' The block ends with a marker line. On return e holds that line, so the caller
            ' continues from the line after it.
            ReadFileLineAndResetN(e, nFILE, nC) '---CUT
        End Sub
    End Class

End Module
