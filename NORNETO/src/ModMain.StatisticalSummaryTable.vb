' Draws statistical summary tables of analysis results onto a GDI+ Graphics surface.
' DRAW_StatisticalSummaryTable pools every stage record of every element of ST, and
' DRAW_StatisticalSummaryTableStage pools only the element chosen by MyN. Each one sums, counts
' and takes extremes of the stage results, skipping records whose spring failed. It fills a
' 5-column by 13-row string grid with averages, confidence-level values and counts, and passes
' that grid to DrawTableGR. It then writes a note below the table, adding a warning with the
' failed-stage percentage when stages failed. Both take the stage count and the spring switch from
' ST(0), so every element's STAT array must have at least as many entries as ST(0).STAT.
Imports DEEPLgeneric
Imports word = Microsoft.Office.Interop.Word

Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports DEEPEX

Partial Module ModMain

    ''' <summary>
    ''' Pools every stage record of every ST element into one summary table. The Average column is
    ''' the mean over records that pass the spring filter and the relevant calculation flag. The
    ''' Confidence column takes the extreme of each element's STAT_ConfidenceParameters. The note's
    ''' failure percentage is taken from ST(0) alone.
    ''' </summary>
    Public Sub DRAW_StatisticalSummaryTable(ByRef g As Graphics, ByRef ST() As Stage, ByVal ShowSupportStats As Boolean,
                                            ByVal MyU As Integer, ByVal MyXo As Integer, ByVal MyYo As Integer, ByVal tempTitleADD As String,
                                            ByRef DS As DesignSection, _
                                            ByVal MyFontTitle As Font, ByVal MyFontCells As Font)

        ' MAXCount counts only the stage records that pass the spring filter. It is the divisor
        ' for the five averages of rows 2–6 and is the value shown in their Number of Data cells.
        Dim MAXCount As Integer
        Dim Lfree, Nstages, N, Ncount As Integer
        Dim MAXcmax, MAXdmax, MAXvmax As Double
        Dim MINcmin, MINdmin As Double
        Dim AVGc, AVGd, AVGv, AVGdv, AVGcmin, AVGdmin As Double
        Dim MAXdv As Double
        ' These start at the default 0. The Max ones can therefore never fall below 0, and the Min
        ' ones can never rise above 0. For example, confidence Mmax values of -3 and -5 give a
        ' displayed 0.
        Dim MAXcmaxCONF, MAXvmaxCONF, MAXdmaxCONF, MINcminCONF, MINdminCONF, MAXdvCONF As Double
        Dim AVGfsEMBED, AVGfsPAS, AVGfsROT, AVGfsBASAL, AVGfsSLOPE As Double
        Dim MINfsEMBED, MINfsPAS, MINfsROT, MINfsBASAL, MINfsSLOPE As Double
        Dim MINfsEMBEDCONF, MINfsPASCONF, MINfsROTCONF, MINfsBASALCONF, MINfsSLOPECONF As Double
        Dim lll As Integer
        Dim f As New Font("Arial", 10, FontStyle.Regular)
        Dim b As New SolidBrush(Color.Black)
        Dim MySTR As String
        ' Each counter grows only for records whose element has the matching flag set. It then
        ' serves as the divisor for that quantity's average, so different rows can be averaged
        ' over different numbers of records.
        Dim tempCountEMB, tempCountROT, tempCountPAS, tempCountFS, tempCountSLOPE, tempCountMAXc, tempCountMAXd, tempCountMAXdv As Integer
        ' These counters only decide whether a Confidence cell shows a value or N/C. They are
        ' never written into the table.
        Dim tempCountEMBconf, tempCountPASconf, tempCountROTconf, tempCountFSconf, tempCountSLOPEconf As Integer

        ' GetUpperBound gives the last index, so the number of stages is Nstages + 1. For example,
        ' a STAT array with four entries gives Nstages = 3.
        Nstages = ST(0).STAT.GetUpperBound(0)

        Lfree = 0
        ' Lfree counts failures only in ST(0). It feeds the warning percentage below and plays no
        ' part in which records are averaged.
        If ST(0).UseSprings = True Then
            For lll = 0 To Nstages
                If ST(0).STAT(lll).SpringHasFailed Then Lfree = Lfree + 1
            Next lll
        End If

        ' A start of 1000 lets the first Math.Min take the stage's own value whenever that value
        ' is below 1000.
        MINfsEMBED = 1000.0   'inflate
        MINfsROT = 1000.0   'inflate
        MINfsPAS = 1000.0   'inflate
        MINfsSLOPE = 1000.0   'inflate
        MINfsBASAL = 1000.0   'inflate
        MINfsEMBEDCONF = 1000.0   'inflate
        MINfsROTCONF = 1000.0   'inflate
        MINfsPASCONF = 1000.0   'inflate
        MINfsSLOPECONF = 1000.0   'inflate
        MINfsBASALCONF = 1000.0   'inflate

        ' The first index is the column (0 parameter, 1 units, 2 average, 3 confidence, 4 count).
        ' The second index is the row (0–1 headers, 2–12 one quantity each), giving 5 × 13 cells.
        Dim STATtable(4, 12) As String

        tempCountEMB = 0
        tempCountROT = 0
        tempCountPAS = 0
        tempCountFS = 0
        tempCountSLOPE = 0
        tempCountMAXc = 0
        tempCountMAXd = 0
        tempCountMAXdv = 0
        tempCountEMBconf = 0
        tempCountPASconf = 0
        tempCountROTconf = 0
        tempCountFSconf = 0
        tempCountSLOPEconf = 0

        For N = 0 To ST.GetUpperBound(0)  'for each sheetpile line

            For Ncount = 0 To Nstages

                ' UseSprings is read from ST(0), but the failure flag is read from the current
                ' element. A skipped record adds to no sum and no counter, including the
                ' factor-of-safety counters.
                If ST(0).UseSprings = True Then
                    If ST(N).STAT(Ncount).SpringHasFailed Then Continue For
                End If
                MAXCount = MAXCount + 1

                MAXcmax = Math.Max(ST(N).STAT(Ncount).Mmax, MAXcmax)
                MINcmin = Math.Min(ST(N).STAT(Ncount).Mmin, MINcmin)
                MAXdmax = Math.Max(ST(N).STAT(Ncount).Dmax, MAXdmax)
                MINdmin = Math.Min(ST(N).STAT(Ncount).Dmin, MINdmin)
                If ST(N).SETTL_Calc Then MAXdv = Math.Max(ST(N).STAT(Ncount).Dvmax, MAXdv)
                MAXvmax = Math.Max(MAXvmax, ST(N).STAT(Ncount).Vmax)

                If ST(N).Use_FS_Embed Then MINfsEMBED = Math.Min(MINfsEMBED, ST(N).STAT(Ncount).FSembed)
                If ST(N).Use_FS_PAS Then MINfsPAS = Math.Min(MINfsPAS, ST(N).STAT(Ncount).FSpass)
                If ST(N).Use_FS_ROT Then MINfsROT = Math.Min(MINfsROT, ST(N).STAT(Ncount).FSrot)

                ' Both flags must be True. VB's And evaluates both operands, which is harmless
                ' here because they are plain Boolean properties.
                If ST(N).Calculate_BasalFS And ST(N).FS_BasalIsCalculated Then MINfsBASAL = Math.Min(MINfsBASAL, ST(N).STAT(Ncount).FSbasal)
                If ST(N).AnalyzeSlopeStability And ST(N).SlopeStabIsCalculated Then MINfsSLOPE = Math.Min(MINfsSLOPE, ST(N).STAT(Ncount).FSslope)

                ' These running sums become averages only after the loop ends. Dmax goes to row 5,
                ' Dmin to row 6, Mmax to row 2, Mmin to row 3 and Vmax to row 4.
                AVGd = AVGd + ST(N).STAT(Ncount).Dmax
                AVGdmin = AVGdmin + ST(N).STAT(Ncount).Dmin
                AVGc = AVGc + ST(N).STAT(Ncount).Mmax
                AVGcmin = AVGcmin + ST(N).STAT(Ncount).Mmin
                AVGv = AVGv + ST(N).STAT(Ncount).Vmax

                ' Settlement is averaged only over elements with SETTL_Calc, so its divisor can be
                ' smaller than MAXCount. For example, with 2 elements of 4 stages each and only
                ' one element calculating settlement, tempCountMAXdv = 4 while MAXCount = 8.
                If ST(N).SETTL_Calc Then
                    AVGdv = AVGdv + ST(N).STAT(Ncount).Dvmax
                    tempCountMAXdv = tempCountMAXdv + 1
                End If
                If ST(N).Use_FS_Embed Then
                    AVGfsEMBED = AVGfsEMBED + ST(N).STAT(Ncount).FSembed
                    tempCountEMB = tempCountEMB + 1
                End If
                If ST(N).Use_FS_PAS Then
                    AVGfsPAS = AVGfsPAS + ST(N).STAT(Ncount).FSpass
                    tempCountPAS = tempCountPAS + 1
                End If
                If ST(N).Use_FS_ROT Then
                    AVGfsROT = AVGfsROT + ST(N).STAT(Ncount).FSrot
                    tempCountROT = tempCountROT + 1
                End If

                If ST(N).Calculate_BasalFS And ST(N).FS_BasalIsCalculated Then
                    AVGfsBASAL = AVGfsBASAL + ST(N).STAT(Ncount).FSbasal
                    tempCountFS = tempCountFS + 1
                End If

                If ST(N).AnalyzeSlopeStability And ST(N).SlopeStabIsCalculated Then
                    AVGfsSLOPE = AVGfsSLOPE + ST(N).STAT(Ncount).FSslope
                    tempCountSLOPE = tempCountSLOPE + 1
                End If

            Next Ncount

            ' This runs once per element, after that element's stage loop. It uses the confidence
            ' record's own failure flag, whether or not UseSprings is set.
            If ST(N).STAT_ConfidenceParameters.SpringHasFailed = False Then

                tempCountMAXc = tempCountMAXc + 1

                ' The running max and min across elements become the Confidence column. The moment
                ' and displacement rows all share the single counter tempCountMAXc.
                MAXcmaxCONF = Math.Max(ST(N).STAT_ConfidenceParameters.Mmax, MAXcmaxCONF)
                MINcminCONF = Math.Min(ST(N).STAT_ConfidenceParameters.Mmin, MINcminCONF)
                MAXdmaxCONF = Math.Max(ST(N).STAT_ConfidenceParameters.Dmax, MAXdmaxCONF)
                MINdminCONF = Math.Min(ST(N).STAT_ConfidenceParameters.Dmin, MINdminCONF)
                If ST(N).SETTL_Calc Then
                    tempCountMAXd = tempCountMAXd + 1
                    MAXdvCONF = Math.Max(ST(N).STAT_ConfidenceParameters.Dvmax, MAXdvCONF)
                End If
                MAXvmaxCONF = Math.Max(MAXvmaxCONF, ST(N).STAT_ConfidenceParameters.Vmax)


                ' For each factor of safety, the confidence value is the lowest one among the
                ' elements that have that check switched on. Its own counter decides between the
                ' value and N/C.
                If ST(N).Use_FS_Embed Then
                    tempCountEMBconf = tempCountEMBconf + 1
                    MINfsEMBEDCONF = Math.Min(MINfsEMBEDCONF, ST(N).STAT_ConfidenceParameters.FSembed)
                End If
                If ST(N).Use_FS_PAS Then
                    tempCountPASconf = tempCountPASconf + 1
                    MINfsPASCONF = Math.Min(MINfsPASCONF, ST(N).STAT_ConfidenceParameters.FSpass)
                End If
                If ST(N).Use_FS_ROT Then
                    tempCountROTconf = tempCountROTconf + 1
                    MINfsROTCONF = Math.Min(MINfsROTCONF, ST(N).STAT_ConfidenceParameters.FSrot)
                End If

                If ST(N).Calculate_BasalFS And ST(N).FS_BasalIsCalculated Then
                    MINfsBASALCONF = Math.Min(MINfsBASALCONF, ST(N).STAT_ConfidenceParameters.FSbasal)
                    tempCountFSconf = tempCountFSconf + 1
                End If

                If ST(N).AnalyzeSlopeStability And ST(N).SlopeStabIsCalculated Then
                    MINfsSLOPECONF = Math.Min(MINfsSLOPECONF, ST(N).STAT_ConfidenceParameters.FSslope)
                    tempCountSLOPEconf = tempCountSLOPEconf + 1
                End If

            End If

        Next N

        ' With no records left after filtering, the sums stay 0 and are never divided. Rows 2–6
        ' then show N/C instead.
        If MAXCount > 0 Then
            AVGc = AVGc / MAXCount
            AVGcmin = AVGcmin / MAXCount
            AVGd = AVGd / MAXCount
            AVGdmin = AVGdmin / MAXCount
            AVGv = AVGv / MAXCount

        End If
        ' Each average is divided by its own counter, never by MAXCount. For example, FSembed
        ' values 1.2 and 1.5 over 2 records give 1.35.
        If tempCountMAXdv > 0 Then AVGdv = AVGdv / tempCountMAXdv
        If tempCountEMB > 0 Then AVGfsEMBED = AVGfsEMBED / tempCountEMB
        If tempCountPAS > 0 Then AVGfsPAS = AVGfsPAS / tempCountPAS
        If tempCountROT > 0 Then AVGfsROT = AVGfsROT / tempCountROT
        If tempCountFS > 0 Then AVGfsBASAL = AVGfsBASAL / tempCountFS
        If tempCountSLOPE > 0 Then AVGfsSLOPE = AVGfsSLOPE / tempCountSLOPE


        STATtable(0, 0) = "Parameter"
        STATtable(1, 0) = "Units"
        STATtable(2, 0) = "Average"
        STATtable(3, 0) = "Confidence"
        STATtable(4, 0) = "Number of"

        STATtable(0, 1) = "Description"
        STATtable(1, 1) = " - "
        STATtable(2, 1) = "Value"
        ' The confidence level is rounded to one decimal, so 97.46 becomes "Level 97.5%".
        STATtable(3, 1) = "Level " & Math.Round(DS.STAT_Confidence, 1) & "%"
        STATtable(4, 1) = "Data"

        STATtable(0, 2) = "Max + Wall M"
        STATtable(0, 3) = "Max - Wall M"
        STATtable(0, 4) = "Max Shear V"
        STATtable(0, 5) = "Max + Wall dx"
        STATtable(0, 6) = "Max - Wall dx"
        STATtable(0, 7) = "Max Settlement dv"
        STATtable(0, 8) = "Toe FS Embedment"
        STATtable(0, 9) = "Toe FS Passive"
        STATtable(0, 10) = "Toe FS Rotation"
        STATtable(0, 11) = "Basal FS Index"
        STATtable(0, 12) = "Slope Stab. FS"

        ' MyU = 1 selects US units and MyU = 2 selects metric units. Any other value leaves the
        ' unit cells of rows 2–10 as Nothing.
        Select Case MyU         '******* US UNITS ********

            Case 1
                STATtable(1, 2) = "k-ft/ft"
                STATtable(1, 3) = "k-ft/ft"
                STATtable(1, 4) = "k/ft"
                STATtable(1, 5) = "inch"
                STATtable(1, 6) = "inch"
                STATtable(1, 7) = "inch"
                STATtable(1, 8) = " - "
                STATtable(1, 9) = " - "
                STATtable(1, 10) = " - "

            Case 2
                STATtable(1, 2) = "kN-m/m"
                STATtable(1, 3) = "kN-m/m"
                STATtable(1, 4) = "kN/m"
                STATtable(1, 5) = "cm"
                STATtable(1, 6) = "cm"
                STATtable(1, 7) = "cm"
                STATtable(1, 8) = " - "
                STATtable(1, 9) = " - "
                STATtable(1, 10) = " - "
        End Select

        ' Rows 11 and 12 are dimensionless, so their unit cells are set whatever MyU is.
        STATtable(1, 11) = " - "
        STATtable(1, 12) = " - "

        If MAXCount > 0 Then
            ' Math.Round returns a Double that is implicitly converted to String when stored.
            ' Forces and displacements keep 2 decimals, and factors of safety (rows 8–12) keep 3.
            STATtable(2, 2) = Math.Round(AVGc, 2)
            STATtable(2, 3) = Math.Round(AVGcmin, 2)
            STATtable(2, 4) = Math.Round(AVGv, 2)
            STATtable(2, 5) = Math.Round(AVGd, 2)
            STATtable(2, 6) = Math.Round(AVGdmin, 2)
        Else
            STATtable(2, 2) = "N/C"
            STATtable(2, 3) = "N/C"
            STATtable(2, 4) = "N/C"
            STATtable(2, 5) = "N/C"
            STATtable(2, 6) = "N/C"
        End If

        If tempCountMAXdv > 0 Then
            STATtable(2, 7) = Math.Round(AVGdv, 2)
        Else
            STATtable(2, 7) = "N/C"
        End If
        If tempCountEMB > 0 Then
            STATtable(2, 8) = Math.Round(AVGfsEMBED, 3)
        Else
            STATtable(2, 8) = "N/C"
        End If
        If tempCountPAS > 0 Then
            STATtable(2, 9) = Math.Round(AVGfsPAS, 3)
        Else
            STATtable(2, 9) = "N/C"
        End If
        If tempCountROT > 0 Then
            STATtable(2, 10) = Math.Round(AVGfsROT, 3)
        Else
            STATtable(2, 10) = "N/C"
        End If
        If tempCountFS > 0 Then
            STATtable(2, 11) = Math.Round(AVGfsBASAL, 3)
        Else
            STATtable(2, 11) = "N/C"
        End If
        If tempCountSLOPE > 0 Then
            STATtable(2, 12) = Math.Round(AVGfsSLOPE, 3)
        Else
            STATtable(2, 12) = "N/C"
        End If

        ' tempCountMAXc counts the elements whose confidence record did not fail. If it is 0, all
        ' five rows 2–6 show N/C together.
        If tempCountMAXc > 0 Then
            STATtable(3, 2) = Math.Round(MAXcmaxCONF, 2)
            STATtable(3, 3) = Math.Round(MINcminCONF, 2)
            STATtable(3, 4) = Math.Round(MAXvmaxCONF, 2)
            STATtable(3, 5) = Math.Round(MAXdmaxCONF, 2)
            STATtable(3, 6) = Math.Round(MINdminCONF, 2)
        Else
            STATtable(3, 2) = "N/C"
            STATtable(3, 3) = "N/C"
            STATtable(3, 4) = "N/C"
            STATtable(3, 5) = "N/C"
            STATtable(3, 6) = "N/C"
        End If

        ' tempCountMAXd grows only for non-failed confidence records whose element calculates
        ' settlement.
        If tempCountMAXd > 0 Then
            STATtable(3, 7) = Math.Round(MAXdvCONF, 2)
        Else
            STATtable(3, 7) = "N/C"
        End If
        If tempCountEMBconf > 0 Then
            STATtable(3, 8) = Math.Round(MINfsEMBEDCONF, 3)
        Else
            STATtable(3, 8) = "N/C"
        End If
        If tempCountPASconf > 0 Then
            STATtable(3, 9) = Math.Round(MINfsPASCONF, 3)
        Else
            STATtable(3, 9) = "N/C"
        End If
        If tempCountROTconf > 0 Then
            STATtable(3, 10) = Math.Round(MINfsROTCONF, 3)
        Else
            STATtable(3, 10) = "N/C"
        End If
        If tempCountFSconf > 0 Then
            STATtable(3, 11) = Math.Round(MINfsBASALCONF, 3)
        Else
            STATtable(3, 11) = "N/C"
        End If
        If tempCountSLOPEconf > 0 Then
            STATtable(3, 12) = Math.Round(MINfsSLOPECONF, 3)
        Else
            STATtable(3, 12) = "N/C"
        End If

        ' Rows 2–6 show MAXCount, and rows 7–12 show their own average counters. The counts of the
        ' confidence values do not appear in the table.
        STATtable(4, 2) = CStr(MAXCount)
        STATtable(4, 3) = CStr(MAXCount)
        STATtable(4, 4) = CStr(MAXCount)
        STATtable(4, 5) = CStr(MAXCount)
        STATtable(4, 6) = CStr(MAXCount)
        STATtable(4, 7) = CStr(tempCountMAXdv)
        STATtable(4, 8) = CStr(tempCountEMB)
        STATtable(4, 9) = CStr(tempCountPAS)
        STATtable(4, 10) = CStr(tempCountROT)
        STATtable(4, 11) = CStr(tempCountFS)
        STATtable(4, 12) = CStr(tempCountSLOPE)

        'DRAW CALC RESULTS COMMENTS

        Dim NotCalculatedTXT As String

        MySTR = "Statistical Analysis Results for All Stages " & tempTitleADD

        ' This passes the filled grid, origin, title and both caller fonts to DrawTableGR. The
        ' remaining arguments are fixed literals.
        Call DrawTableGR(g, True, 2, 10, 1, MyXo, MyYo, STATtable, True, MySTR, 10, 640, MyFontTitle, MyFontCells, False)

        NotCalculatedTXT = "Notes: N/C= Not Calculated"
        ' The percentage is Lfree relative to the ST(0) stage count. For example, Nstages = 3
        ' (four stages) and Lfree = 1 give 100 / 4 = 25, shown as "25% Model Failure".
        If Lfree > 0 Then
            NotCalculatedTXT = NotCalculatedTXT & vbCrLf
            NotCalculatedTXT = NotCalculatedTXT & "Warning: Above Results do not include " & Math.Round((Lfree * 100) / (Nstages + 1), 1) & "% Model Failure" & vbCrLf
            NotCalculatedTXT = NotCalculatedTXT & "Where results could not be obtained."
        End If

        ' The note sits below the table, assuming 20 units per row. GetUpperBound(1) is 12, so the
        ' offset is 13 × 20 + 30 = 290 below MyYo.
        g.DrawString(NotCalculatedTXT, f, b, MyXo, (MyYo + (STATtable.GetUpperBound(1) + 1) * 20 + 30))
        ' Only the locally created font and brush are disposed here. MyFontTitle and MyFontCells
        ' stay owned by the caller.
        f.Dispose()
        b.Dispose()

    End Sub    'DRAW_StatisticalSummaryTable

    ''' <summary>
    ''' Same statistics as DRAW_StatisticalSummaryTable, but only the stage records of ST(MyN) are
    ''' pooled. MyN must be a valid index into ST. Unit labels come from DS.ProjectInfo rather than
    ''' MyU.
    ''' </summary>
    Public Sub DRAW_StatisticalSummaryTableStage(ByVal MyN As Integer, ByRef g As Graphics, ByRef ST() As Stage, ByVal ShowSupportStats As Boolean,
                                            ByVal MyU As Integer, ByVal MyXo As Integer, ByVal MyYo As Integer, ByVal tempTitleADD As String, _
                                            ByRef DS As DesignSection, _
                                            ByVal MyFontTitle As Font, ByVal MyFontCells As Font)

        Dim MAXCount As Integer
        Dim Lfree, Nstages, N, Ncount As Integer
        Dim MAXcmax, MAXdmax, MAXvmax As Double
        Dim MINcmin, MINdmin As Double
        Dim AVGc, AVGd, AVGv, AVGdv, AVGcmin, AVGdmin As Double
        Dim MAXdv As Double
        Dim MAXcmaxCONF, MAXvmaxCONF, MAXdmaxCONF, MINcminCONF, MINdminCONF, MAXdvCONF As Double
        Dim AVGfsEMBED, AVGfsPAS, AVGfsROT, AVGfsBASAL, AVGfsSLOPE As Double
        Dim MINfsEMBED, MINfsPAS, MINfsROT, MINfsBASAL, MINfsSLOPE As Double
        Dim MINfsEMBEDCONF, MINfsPASCONF, MINfsROTCONF, MINfsBASALCONF, MINfsSLOPECONF As Double
        Dim lll As Integer
        Dim f As New Font("Arial", 10, FontStyle.Regular)
        Dim b As New SolidBrush(Color.Black)
        Dim MySTR As String
        Dim tempCountEMB, tempCountROT, tempCountPAS, tempCountFS, tempCountSLOPE, tempCountMAXc, tempCountMAXd, tempCountMAXdv As Integer
        Dim tempCountEMBconf, tempCountPASconf, tempCountROTconf, tempCountFSconf, tempCountSLOPEconf As Integer

        ' The stage count still comes from ST(0). ST(MyN).STAT must have at least Nstages + 1
        ' entries, or the loop below goes out of range.
        Nstages = ST(0).STAT.GetUpperBound(0)

        Lfree = 0
        ' The failure count is still taken from ST(0), so the warning percentage describes ST(0)
        ' even when MyN points to another element.
        If ST(0).UseSprings = True Then
            For lll = 0 To Nstages
                If ST(0).STAT(lll).SpringHasFailed Then Lfree = Lfree + 1
            Next lll
        End If

        MINfsEMBED = 1000.0   'inflate
        MINfsROT = 1000.0   'inflate
        MINfsPAS = 1000.0   'inflate
        MINfsSLOPE = 1000.0   'inflate
        MINfsBASAL = 1000.0   'inflate
        MINfsEMBEDCONF = 1000.0   'inflate
        MINfsROTCONF = 1000.0   'inflate
        MINfsPASCONF = 1000.0   'inflate
        MINfsSLOPECONF = 1000.0   'inflate
        MINfsBASALCONF = 1000.0   'inflate

        ' Same layout as in the all-stages table: first index is the column, second is the row.
        Dim STATtable(4, 12) As String

        tempCountEMB = 0
        tempCountROT = 0
        tempCountPAS = 0
        tempCountFS = 0
        tempCountSLOPE = 0
        tempCountMAXc = 0
        tempCountMAXd = 0
        tempCountMAXdv = 0
        tempCountEMBconf = 0
        tempCountPASconf = 0
        tempCountROTconf = 0
        tempCountFSconf = 0
        tempCountSLOPEconf = 0

        ' Fixing N to MyN replaces the outer element loop. The rest of the stage loop matches the
        ' all-stages procedure.
        N = MyN

        For Ncount = 0 To Nstages

            ' The spring switch comes from ST(0), while the failure flag comes from ST(MyN). A
            ' skipped stage adds to no sum or counter.
            If ST(0).UseSprings = True Then
                If ST(N).STAT(Ncount).SpringHasFailed Then Continue For
            End If
            MAXCount = MAXCount + 1

            MAXcmax = Math.Max(ST(N).STAT(Ncount).Mmax, MAXcmax)
            MINcmin = Math.Min(ST(N).STAT(Ncount).Mmin, MINcmin)
            MAXdmax = Math.Max(ST(N).STAT(Ncount).Dmax, MAXdmax)
            MINdmin = Math.Min(ST(N).STAT(Ncount).Dmin, MINdmin)
            If ST(N).SETTL_Calc Then MAXdv = Math.Max(ST(N).STAT(Ncount).Dvmax, MAXdv)
            MAXvmax = Math.Max(MAXvmax, ST(N).STAT(Ncount).Vmax)

            If ST(N).Use_FS_Embed Then MINfsEMBED = Math.Min(MINfsEMBED, ST(N).STAT(Ncount).FSembed)
            If ST(N).Use_FS_PAS Then MINfsPAS = Math.Min(MINfsPAS, ST(N).STAT(Ncount).FSpass)
            If ST(N).Use_FS_ROT Then MINfsROT = Math.Min(MINfsROT, ST(N).STAT(Ncount).FSrot)

            If ST(N).Calculate_BasalFS And ST(N).FS_BasalIsCalculated Then MINfsBASAL = Math.Min(MINfsBASAL, ST(N).STAT(Ncount).FSbasal)
            If ST(N).AnalyzeSlopeStability And ST(N).SlopeStabIsCalculated Then MINfsSLOPE = Math.Min(MINfsSLOPE, ST(N).STAT(Ncount).FSslope)

            AVGd = AVGd + ST(N).STAT(Ncount).Dmax
            AVGdmin = AVGdmin + ST(N).STAT(Ncount).Dmin
            AVGc = AVGc + ST(N).STAT(Ncount).Mmax
            AVGcmin = AVGcmin + ST(N).STAT(Ncount).Mmin
            AVGv = AVGv + ST(N).STAT(Ncount).Vmax

            ' The settlement average uses only this element's stages, so tempCountMAXdv is either
            ' 0 or equal to MAXCount.
            If ST(N).SETTL_Calc Then
                AVGdv = AVGdv + ST(N).STAT(Ncount).Dvmax
                tempCountMAXdv = tempCountMAXdv + 1
            End If
            If ST(N).Use_FS_Embed Then
                AVGfsEMBED = AVGfsEMBED + ST(N).STAT(Ncount).FSembed
                tempCountEMB = tempCountEMB + 1
            End If
            If ST(N).Use_FS_PAS Then
                AVGfsPAS = AVGfsPAS + ST(N).STAT(Ncount).FSpass
                tempCountPAS = tempCountPAS + 1
            End If
            If ST(N).Use_FS_ROT Then
                AVGfsROT = AVGfsROT + ST(N).STAT(Ncount).FSrot
                tempCountROT = tempCountROT + 1
            End If

            If ST(N).Calculate_BasalFS And ST(N).FS_BasalIsCalculated Then
                AVGfsBASAL = AVGfsBASAL + ST(N).STAT(Ncount).FSbasal
                tempCountFS = tempCountFS + 1
            End If

            If ST(N).AnalyzeSlopeStability And ST(N).SlopeStabIsCalculated Then
                AVGfsSLOPE = AVGfsSLOPE + ST(N).STAT(Ncount).FSslope
                tempCountSLOPE = tempCountSLOPE + 1
            End If

        Next Ncount

        ' Only one confidence record is read, so every confidence counter ends at 0 or 1. Moment,
        ' shear and displacement cells show that record's value against the default 0, or N/C.
        If ST(N).STAT_ConfidenceParameters.SpringHasFailed = False Then

            tempCountMAXc = tempCountMAXc + 1

            MAXcmaxCONF = Math.Max(ST(N).STAT_ConfidenceParameters.Mmax, MAXcmaxCONF)
            MINcminCONF = Math.Min(ST(N).STAT_ConfidenceParameters.Mmin, MINcminCONF)
            MAXdmaxCONF = Math.Max(ST(N).STAT_ConfidenceParameters.Dmax, MAXdmaxCONF)
            MINdminCONF = Math.Min(ST(N).STAT_ConfidenceParameters.Dmin, MINdminCONF)
            If ST(N).SETTL_Calc Then
                tempCountMAXd = tempCountMAXd + 1
                MAXdvCONF = Math.Max(ST(N).STAT_ConfidenceParameters.Dvmax, MAXdvCONF)
            End If
            MAXvmaxCONF = Math.Max(MAXvmaxCONF, ST(N).STAT_ConfidenceParameters.Vmax)


            If ST(N).Use_FS_Embed Then
                tempCountEMBconf = tempCountEMBconf + 1
                MINfsEMBEDCONF = Math.Min(MINfsEMBEDCONF, ST(N).STAT_ConfidenceParameters.FSembed)
            End If
            If ST(N).Use_FS_PAS Then
                tempCountPASconf = tempCountPASconf + 1
                MINfsPASCONF = Math.Min(MINfsPASCONF, ST(N).STAT_ConfidenceParameters.FSpass)
            End If
            If ST(N).Use_FS_ROT Then
                tempCountROTconf = tempCountROTconf + 1
                MINfsROTCONF = Math.Min(MINfsROTCONF, ST(N).STAT_ConfidenceParameters.FSrot)
            End If

            If ST(N).Calculate_BasalFS And ST(N).FS_BasalIsCalculated Then
                MINfsBASALCONF = Math.Min(MINfsBASALCONF, ST(N).STAT_ConfidenceParameters.FSbasal)
                tempCountFSconf = tempCountFSconf + 1
            End If

            If ST(N).AnalyzeSlopeStability And ST(N).SlopeStabIsCalculated Then
                MINfsSLOPECONF = Math.Min(MINfsSLOPECONF, ST(N).STAT_ConfidenceParameters.FSslope)
                tempCountSLOPEconf = tempCountSLOPEconf + 1
            End If

        End If

        ' The zero-count guards keep the unused sums out of the table, and N/C is written for
        ' those rows below.
        If MAXCount > 0 Then
            AVGc = AVGc / MAXCount
            AVGcmin = AVGcmin / MAXCount
            AVGd = AVGd / MAXCount
            AVGdmin = AVGdmin / MAXCount
            AVGv = AVGv / MAXCount

        End If
        If tempCountMAXdv > 0 Then AVGdv = AVGdv / tempCountMAXdv
        If tempCountEMB > 0 Then AVGfsEMBED = AVGfsEMBED / tempCountEMB
        If tempCountPAS > 0 Then AVGfsPAS = AVGfsPAS / tempCountPAS
        If tempCountROT > 0 Then AVGfsROT = AVGfsROT / tempCountROT
        If tempCountFS > 0 Then AVGfsBASAL = AVGfsBASAL / tempCountFS
        If tempCountSLOPE > 0 Then AVGfsSLOPE = AVGfsSLOPE / tempCountSLOPE


        STATtable(0, 0) = "Parameter"
        STATtable(1, 0) = "Units"
        STATtable(2, 0) = "Average"
        STATtable(3, 0) = "Confidence"
        STATtable(4, 0) = "Number of"

        STATtable(0, 1) = "Description"
        STATtable(1, 1) = " - "
        STATtable(2, 1) = "Value"
        ' As in the all-stages table, the header shows the confidence level rounded to one
        ' decimal.
        STATtable(3, 1) = "Level " & Math.Round(DS.STAT_Confidence, 1) & "%"
        STATtable(4, 1) = "Data"

        STATtable(0, 2) = "Max + Wall M"
        STATtable(0, 3) = "Max - Wall M"
        STATtable(0, 4) = "Max Shear V"
        STATtable(0, 5) = "Max + Wall dx"
        STATtable(0, 6) = "Max - Wall dx"
        STATtable(0, 7) = "Max Settlement dv"
        STATtable(0, 8) = "Toe FS Embedment"
        STATtable(0, 9) = "Toe FS Passive"
        STATtable(0, 10) = "Toe FS Rotation"
        STATtable(0, 11) = "Basal FS Index"
        STATtable(0, 12) = "Slope Stab. FS"

        ' Unit strings are built from the project's force and length units. For example, UnitF
        ' "kN" and UnitL "m" give "kN-m/m" for moment and "kN/m" for shear. UnitD labels all three
        ' displacement rows.
        STATtable(1, 2) = DS.ProjectInfo.UnitF & "-" & DS.ProjectInfo.UnitL & "/" & DS.ProjectInfo.UnitL
        STATtable(1, 3) = DS.ProjectInfo.UnitF & "-" & DS.ProjectInfo.UnitL & "/" & DS.ProjectInfo.UnitL
        STATtable(1, 4) = DS.ProjectInfo.UnitF & "/" & DS.ProjectInfo.UnitL
        STATtable(1, 5) = DS.ProjectInfo.UnitD
        STATtable(1, 6) = DS.ProjectInfo.UnitD
        STATtable(1, 7) = DS.ProjectInfo.UnitD
        STATtable(1, 8) = " - "
        STATtable(1, 9) = " - "
        STATtable(1, 10) = " - "
        STATtable(1, 11) = " - "
        STATtable(1, 12) = " - "

        ' Rounding and N/C rules match the all-stages table: 2 decimals for rows 2–7 and 3 for the
        ' factor-of-safety rows.
        If MAXCount > 0 Then
            STATtable(2, 2) = Math.Round(AVGc, 2)
            STATtable(2, 3) = Math.Round(AVGcmin, 2)
            STATtable(2, 4) = Math.Round(AVGv, 2)
            STATtable(2, 5) = Math.Round(AVGd, 2)
            STATtable(2, 6) = Math.Round(AVGdmin, 2)
        Else
            STATtable(2, 2) = "N/C"
            STATtable(2, 3) = "N/C"
            STATtable(2, 4) = "N/C"
            STATtable(2, 5) = "N/C"
            STATtable(2, 6) = "N/C"
        End If

        If tempCountMAXdv > 0 Then
            STATtable(2, 7) = Math.Round(AVGdv, 2)
        Else
            STATtable(2, 7) = "N/C"
        End If
        If tempCountEMB > 0 Then
            STATtable(2, 8) = Math.Round(AVGfsEMBED, 3)
        Else
            STATtable(2, 8) = "N/C"
        End If
        If tempCountPAS > 0 Then
            STATtable(2, 9) = Math.Round(AVGfsPAS, 3)
        Else
            STATtable(2, 9) = "N/C"
        End If
        If tempCountROT > 0 Then
            STATtable(2, 10) = Math.Round(AVGfsROT, 3)
        Else
            STATtable(2, 10) = "N/C"
        End If
        If tempCountFS > 0 Then
            STATtable(2, 11) = Math.Round(AVGfsBASAL, 3)
        Else
            STATtable(2, 11) = "N/C"
        End If
        If tempCountSLOPE > 0 Then
            STATtable(2, 12) = Math.Round(AVGfsSLOPE, 3)
        Else
            STATtable(2, 12) = "N/C"
        End If

        ' With one confidence record, this branch depends only on
        ' ST(MyN).STAT_ConfidenceParameters.SpringHasFailed.
        If tempCountMAXc > 0 Then
            STATtable(3, 2) = Math.Round(MAXcmaxCONF, 2)
            STATtable(3, 3) = Math.Round(MINcminCONF, 2)
            STATtable(3, 4) = Math.Round(MAXvmaxCONF, 2)
            STATtable(3, 5) = Math.Round(MAXdmaxCONF, 2)
            STATtable(3, 6) = Math.Round(MINdminCONF, 2)
        Else
            STATtable(3, 2) = "N/C"
            STATtable(3, 3) = "N/C"
            STATtable(3, 4) = "N/C"
            STATtable(3, 5) = "N/C"
            STATtable(3, 6) = "N/C"
        End If

        If tempCountMAXd > 0 Then
            STATtable(3, 7) = Math.Round(MAXdvCONF, 2)
        Else
            STATtable(3, 7) = "N/C"
        End If
        If tempCountEMBconf > 0 Then
            STATtable(3, 8) = Math.Round(MINfsEMBEDCONF, 3)
        Else
            STATtable(3, 8) = "N/C"
        End If
        If tempCountPASconf > 0 Then
            STATtable(3, 9) = Math.Round(MINfsPASCONF, 3)
        Else
            STATtable(3, 9) = "N/C"
        End If
        If tempCountROTconf > 0 Then
            STATtable(3, 10) = Math.Round(MINfsROTCONF, 3)
        Else
            STATtable(3, 10) = "N/C"
        End If
        If tempCountFSconf > 0 Then
            STATtable(3, 11) = Math.Round(MINfsBASALCONF, 3)
        Else
            STATtable(3, 11) = "N/C"
        End If
        If tempCountSLOPEconf > 0 Then
            STATtable(3, 12) = Math.Round(MINfsSLOPECONF, 3)
        Else
            STATtable(3, 12) = "N/C"
        End If

        ' The counts cover only the stages of ST(MyN) that passed the spring filter. The
        ' confidence counts are not shown.
        STATtable(4, 2) = CStr(MAXCount)
        STATtable(4, 3) = CStr(MAXCount)
        STATtable(4, 4) = CStr(MAXCount)
        STATtable(4, 5) = CStr(MAXCount)
        STATtable(4, 6) = CStr(MAXCount)
        STATtable(4, 7) = CStr(tempCountMAXdv)
        STATtable(4, 8) = CStr(tempCountEMB)
        STATtable(4, 9) = CStr(tempCountPAS)
        STATtable(4, 10) = CStr(tempCountROT)
        STATtable(4, 11) = CStr(tempCountFS)
        STATtable(4, 12) = CStr(tempCountSLOPE)

        'DRAW CALC RESULTS COMMENTS

        Dim NotCalculatedTXT As String

        ' The stage index MyN is written into the title so that tables for different elements can
        ' be told apart.
        MySTR = "Statistical Analysis Results for Stage " & MyN & " " & tempTitleADD

        ' This call differs from the all-stages one only in its fourth argument, 12 instead of 10.
        Call DrawTableGR(g, True, 2, 12, 1, MyXo, MyYo, STATtable, True, MySTR, 10, 640, MyFontTitle, MyFontCells, False)

        NotCalculatedTXT = "Notes: N/C= Not Calculated"
        If Lfree > 0 Then
            NotCalculatedTXT = NotCalculatedTXT & vbCrLf
            ' The warning percentage uses the ST(0) failure count over ST(0)'s stage count, as in
            ' the all-stages table.
            NotCalculatedTXT = NotCalculatedTXT & "Warning: Above Results do not include " & Math.Round((Lfree * 100) / (Nstages + 1), 1) & "% Model Failure" & vbCrLf
            NotCalculatedTXT = NotCalculatedTXT & "Where results could not be obtained."
        End If

        ' The note is placed 290 units below MyYo, from 13 rows × 20 + 30, which matches the
        ' all-stages layout.
        g.DrawString(NotCalculatedTXT, f, b, MyXo, (MyYo + (STATtable.GetUpperBound(1) + 1) * 20 + 30))
        ' Only the local font and brush are released. The Graphics object and the two caller fonts
        ' stay in use after return.
        f.Dispose()
        b.Dispose()

    End Sub    'DRAW_StatisticalSummaryTableStage

End Module
