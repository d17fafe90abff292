' Reads slope-stability results for a design section from a delimited text file into stage,
' sliding-surface and surface-line objects. ReadSlopeOneDesignSection walks the section's stages,
' and ReadSlopeOneStage reads a calculated flag and then, only when set, slope points, a critical
' point and a sliding surface. ReadSlidingSurface reads slices, summary values, a soil-nail
' surface line and per-nail rows. Every method shares the current line e, the cursor nC, the
' delimiter D and the file handle nFILE by reference, so the order of line reads and field reads
' must match the file layout exactly. None of these methods branch on MyVER.
Option Strict Off
Option Explicit On

Imports System.Windows

Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing


Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop


Imports System.Array


Imports System.DirectoryServices
Imports Microsoft.Win32


Partial Module MOD_ResultsFile

    Partial Public Class ResultsFile


        ''' <summary>
        ''' Reads a two-line surface-line record: a header line of array upper bounds, then one line
        ''' with the scalars, every array and three names, in that order.
        ''' </summary>
        Sub ReadSurfaceLine(ByRef SL As SurfaceLine, ByRef nC As Integer, ByRef e As String, ByRef MyVER As Double, ByRef D As String, ByRef nFILE As Integer)
            ReadFileLineAndResetN(e, nFILE, nC)

            Dim I, iP, iProp1, iProp2, iProp3 As Integer

            ' The header lists the bounds in the order Property1, Property2, Property3, PT,
            ' IndexST, but the data line stores them in the reverse grouping. For example, the
            ' header "2,0,-1,1,3" gives four IndexST values, two points (four values), three
            ' Property1 values, one Property2 value and no Property3.
            iProp1 = ModMain.GetTextToCharNew(e, nC, D)
            iProp2 = ModMain.GetTextToCharNew(e, nC, D)
            iProp3 = ModMain.GetTextToCharNew(e, nC, D)
            iP = ModMain.GetTextToCharNew(e, nC, D)
            I = ModMain.GetTextToCharNew(e, nC, vbCr)

            ReadFileLineAndResetN(e, nFILE, nC)
            ' The five scalars lead the data line, so the array values start only after these
            ' fields have been consumed.
            SL.MyName = ModMain.GetTextToCharNew(e, nC, D)
            SL.UseAllStages = ModMain.GetTextToCharNew(e, nC, D)
            SL.Index = ModMain.GetTextToCharNew(e, nC, D)
            SL.ParametersUsed = ModMain.GetTextToCharNew(e, nC, D)
            SL.GeneralType = ModMain.GetTextToCharNew(e, nC, D)
            ' An upper bound of -1 marks an empty array in the header.
            If I >= 0 Then
                ReDim SL.IndexST(I)
                For J As Integer = 0 To I
                    SL.IndexST(J) = ModMain.GetTextToCharNew(e, nC, D)
                Next J
            End If

            ' A negative bound reads no values and leaves the existing array untouched. The
            ' reader then moves on to the next field group on the same line.
            If iP >= 0 Then
                ReDim SL.PT(iP)
                For J As Integer = 0 To iP
                    SL.PT(J).X = ModMain.GetTextToCharNew(e, nC, D)
                    SL.PT(J).Y = ModMain.GetTextToCharNew(e, nC, D)
                Next J
            End If

            If iProp1 >= 0 Then
                ReDim SL.Property1(iProp1)
                For J As Integer = 0 To iProp1
                    SL.Property1(J) = ModMain.GetTextToCharNew(e, nC, D)
                Next J
            End If

            If iProp2 >= 0 Then
                ReDim SL.Property2(iProp2)
                For J As Integer = 0 To iProp2
                    SL.Property2(J) = ModMain.GetTextToCharNew(e, nC, D)
                Next J
            End If

            If iProp3 >= 0 Then
                ReDim SL.Property3(iProp3)
                For J As Integer = 0 To iProp3
                    SL.Property3(J) = ModMain.GetTextToCharNew(e, nC, D)
                Next J
            End If

            ' PropertyNames is not resized here, so it must already hold at least three elements.
            ' The last name ends at the carriage return rather than at D.
            SL.PropertyNames(0) = ModMain.GetTextToCharNew(e, nC, D)
            SL.PropertyNames(1) = ModMain.GetTextToCharNew(e, nC, D)
            SL.PropertyNames(2) = ModMain.GetTextToCharNew(e, nC, vbCr)

        End Sub


        ''' <summary>
        ''' Reads one sliding surface: a count line, one record per slice, a line of summary values,
        ''' the soil-nail surface line and then one line per nail.
        ''' </summary>
        Sub ReadSlidingSurface(ByRef SF As SlidingSurface, ByRef nC As Integer, ByRef e As String, ByRef MyVER As Double, ByRef D As String, ByRef nFILE As Integer)

            'v15.3.1 - Read in Sliding Surface data

            Dim jJ, [iS], N As Integer
            Dim J As Integer

            ReadFileLineAndResetN(e, nFILE, nC)
            ReadFileLineAndResetN(e, nFILE, nC)

            ' jJ and N are upper bounds, not counts, so jJ = 4 means five slices.
            jJ = ModMain.GetTextToCharNew(e, nC, D)
            N = ModMain.GetTextToCharNew(e, nC, D)

            [iS] = ModMain.GetTextToCharNew(e, nC, vbCr)

            ' The cursor is reset before the slice records, because the counts line has already
            ' been fully parsed.
            nC = 0
            ' If jJ is -1, this creates an empty array and the loop below reads no slices.
            ReDim SF.Slices(jJ)

            For J = 0 To jJ Step 1
                SF.Slices(J) = New SlopeSlice(J)
                ReadSlopeSlice(SF.Slices(J), nC, e, MyVER, D, nFILE)
            Next

            ReadFileLineAndResetN(e, nFILE, nC)

            ' All summary values share one line, and TypeDescribe closes it at the carriage
            ' return.
            SF.YlimMIN = ModMain.GetTextToCharNew(e, nC, D)
            SF.YlimMax = ModMain.GetTextToCharNew(e, nC, D)
            SF.FSrot = ModMain.GetTextToCharNew(e, nC, D)
            SF.FSrotExists = ModMain.GetTextToCharNew(e, nC, D)

            SF.FSx = ModMain.GetTextToCharNew(e, nC, D)
            SF.DR_Side = ModMain.GetTextToCharNew(e, nC, D)
            SF.Mexternal = ModMain.GetTextToCharNew(e, nC, D)
            SF.MexternalLOADS = ModMain.GetTextToCharNew(e, nC, D)
            SF.MexternalEQK = ModMain.GetTextToCharNew(e, nC, D)

            SF.MexternalVerticalEndsDR = ModMain.GetTextToCharNew(e, nC, D)
            SF.MexternalVerticalEndsRES = ModMain.GetTextToCharNew(e, nC, D)
            SF.MexternalSupports = ModMain.GetTextToCharNew(e, nC, D)
            SF.MexternalWalls = ModMain.GetTextToCharNew(e, nC, D)
            SF.FXresistWalls = ModMain.GetTextToCharNew(e, nC, D)

            SF.SUM_DE = ModMain.GetTextToCharNew(e, nC, D)
            SF.OptionIncludeWaterOnSides = ModMain.GetTextToCharNew(e, nC, D)
            SF.OptionIncludeMomentsOnLoads = ModMain.GetTextToCharNew(e, nC, D)
            SF.OptionCalculateExternalMoments = ModMain.GetTextToCharNew(e, nC, D)
            SF.Mexternal = ModMain.GetTextToCharNew(e, nC, D)
            SF.MexternalLOADS = ModMain.GetTextToCharNew(e, nC, D)
            SF.MexternalEQK = ModMain.GetTextToCharNew(e, nC, D)

            SF.R = ModMain.GetTextToCharNew(e, nC, D)
            SF.Act_Angle = ModMain.GetTextToCharNew(e, nC, D)
            SF.Pas_Angle = ModMain.GetTextToCharNew(e, nC, D)

            SF.BLK1.X = ModMain.GetTextToCharNew(e, nC, D)
            SF.BLK1.Y = ModMain.GetTextToCharNew(e, nC, D)
            SF.BLK2.X = ModMain.GetTextToCharNew(e, nC, D)
            SF.BLK2.Y = ModMain.GetTextToCharNew(e, nC, D)
            SF.Zcrack = ModMain.GetTextToCharNew(e, nC, D)
            SF.TypeDescribe = ModMain.GetTextToCharNew(e, nC, vbCr)

            SF.SoilNailMassLine = New SurfaceLine
            ReadSurfaceLine(SF.SoilNailMassLine, nC, e, MyVER, D, nFILE)

            ' With no nails, one line is still consumed, which keeps the following reads aligned
            ' with the file.
            If N < 0 Then
                ReadFileLineAndResetN(e, nFILE, nC)
            Else
                ReDim SF.NailForces(N)
                ReDim SF.NailForcesMOB(N)

                ReDim SF.NailXint(N)
                ReDim SF.NailZint(N)
                ReDim SF.NailIint(N)

                ReDim SF.NailT(N)

                ' NailTC is indexed (element, nail), giving iS + 1 values per nail.
                ReDim SF.NailTC([iS], N)

                For Nn As Integer = 0 To N Step 1

                    ' Each nail has its own line of 4 + (iS + 1) + 1 fields. For example, iS = 2
                    ' gives 8 fields per nail.
                    ReadFileLineAndResetN(e, nFILE, nC)

                    SF.NailForces(Nn) = ModMain.GetTextToCharNew(e, nC, D)
                    SF.NailXint(Nn) = ModMain.GetTextToCharNew(e, nC, D)
                    SF.NailZint(Nn) = ModMain.GetTextToCharNew(e, nC, D)
                    SF.NailIint(Nn) = ModMain.GetTextToCharNew(e, nC, D)

                    For jNnEL As Integer = 0 To [iS] Step 1
                        SF.NailTC(jNnEL, Nn) = ModMain.GetTextToCharNew(e, nC, D)
                    Next jNnEL

                    SF.NailT(Nn) = ModMain.GetTextToCharNew(e, nC, vbCr)
                Next Nn
            End If

            ' Consumes the line that closes the sliding-surface block.
            ReadFileLineAndResetN(e, nFILE, nC)

        End Sub


        ''' <summary>
        ''' Reads one stage. Its slope data is present in the file only when the flag is true.
        ''' </summary>
        Sub ReadSlopeOneStage(ByRef st As Stage, ByRef nC As Integer, ByRef e As String, ByRef MyVER As Double, ByRef D As String, ByRef nFILE As Integer)
            'v15.3.1 - Read in Slope Stage Data

            ReadFileLineAndResetN(e, nFILE, nC)
            ReadFileLineAndResetN(e, nFILE, nC)

            ' Option Strict Off lets the text field convert implicitly to the Boolean flag.
            st.SlopeStabIsCalculated = ModMain.GetTextToCharNew(e, nC, vbCr)
            If st.SlopeStabIsCalculated Then
                ReadSlopePoints(st.SLP, nC, e, MyVER, D, nFILE)
                ReadFileLineAndResetN(e, nFILE, nC)

                ' This line's single field is consumed up to the carriage return before the
                ' critical point record is read.
                Dim jTmp As String = ModMain.GetTextToCharNew(e, nC, vbCr)
                ReadSlopePoint(st.SLPcrit, nC, e, MyVER, D, nFILE)

                st.SlopeSur = New SlidingSurface
                ReadSlidingSurface(st.SlopeSur, nC, e, MyVER, D, nFILE)
            End If

            ' The closing line is read whether or not slope data was present, so the next stage
            ' starts on its own record.
            ReadFileLineAndResetN(e, nFILE, nC)

        End Sub


        ''' <summary>
        ''' Reads the slope results for every stage already allocated in the section, between an
        ''' opening line and a closing line.
        ''' </summary>
        Sub ReadSlopeOneDesignSection(ByRef DS As DesignSection, ByRef nC As Integer, ByRef e As String, ByRef MyVER As Double, ByRef D As String, ByRef nFILE As Integer)
            'v15.3.1 - Read in Slope Stage data

            ReadFileLineAndResetN(e, nFILE, nC)

            Dim iStage As Integer
            ' The stage count comes from the existing Stages array, not from the file. The array
            ' must therefore be sized to match the stored stages before this is called.
            For iStage = 0 To DS.Stages.GetUpperBound(0)
                ReadSlopeOneStage(DS.Stages(iStage), nC, e, MyVER, D, nFILE)
            Next iStage

            ' Consumes the line that closes the design-section block.
            ReadFileLineAndResetN(e, nFILE, nC)

        End Sub


    End Class

End Module
