' Prints a table of steel section properties on a page and searches for the lightest steel section
' whose stress check passes. PrintSteelBeamData fills a string grid with headers, unit labels and
' rounded properties, then draws it one column at a time as framed cells. Optimize_Steel_Beam
' takes candidates from a section list, filters them by required section modulus or by a depth
' window, and runs Analyze_SteelBeamComb on each. The two pipe optimizers instead generate pipes
' over a grid of diameter and wall thickness and analyze each one. Every optimizer re-analyzes its
' winner, so MyB and MyResult describe it, and copies the winner into MyS by reference. They
' return True only when some candidate passed.
Option Strict Off
Option Explicit On
Imports System.Drawing.Printing
Partial Module MOD_SteelBeams
    ''' <summary>
    ''' Draws the title at (MyHDX, MyHDY) and, 25 units below it, a grid of 18 columns. Each column
    ''' has a 40-unit header cell holding the name and unit, then one 20-unit cell per section in S.
    ''' Returns the y just below the last row.
    ''' </summary>
    Public Function PrintSteelBeamData(ByRef S() As SteelBeam, ByVal MyHDX As Integer, ByVal MyHDY As Integer, ByRef ev As System.Drawing.Printing.PrintPageEventArgs, ByVal MyTITL As String, ByRef MyI As ProjectInformation) As Integer
        Dim k, i, j, uBB, NN, LLL As Integer
        Dim MyNUM(,) As String, SizeColumn() As Integer
        Dim LineTop As Single, LineLeft As Single, LineSpacingY As Single, LineLenght As Single
        Dim MyDX As Single, MyStartX As Single, MyHDY2 As Single
        Dim MyTXT As String
        Dim PTM As New PointF, PTM1 As New PointF
        Dim FONTsize As Integer : FONTsize = 14
        Dim MyFonte As New Font("Arial", FONTsize, FontStyle.Bold)
        Dim MyPEN As New Pen(Color.Black)
        Dim r As Rectangle
        Dim MyDBL As Double, MyTHZ As Double
        Dim MyBrush As New SolidBrush(System.Drawing.Color.Black)
' Rows 0 and 1 of the grid hold headers and units, so section n goes to row n+2. For example,
' three sections (LLL = 2) use rows 0 to 4. An empty S gives LLL = -1, and only the header is
' drawn.
LLL = S.GetUpperBound(0)
' Index 0 of the first dimension is never filled; columns run 1 to 18.
ReDim Preserve Mynum(18, LLL + 2)
Dim MyCLMW(18) As Integer
Mynum(1, 0) = "Name"
Mynum(2, 0) = "Section"
Mynum(3, 0) = "W"
Mynum(4, 0) = "A"
Mynum(5, 0) = "D"
Mynum(6, 0) = "tw or tP"
Mynum(7, 0) = "bf"
Mynum(8, 0) = "tf"
Mynum(9, 0) = "k"
Mynum(10, 0) = "Ixx"
Mynum(11, 0) = "Sxx"
Mynum(12, 0) = "rX"
Mynum(13, 0) = "Iyy"
Mynum(14, 0) = "Syy"
Mynum(15, 0) = "rY"
Mynum(16, 0) = "rT"
Mynum(17, 0) = "Cw"
Mynum(18, 0) = "fy"
        ' Only unit systems 1 and 2 set the unit labels in row 1.
        Select Case MyI.UnitSystem
            Case 1
MyNum(1, 1) = ""
MyNum(2, 1) = ""
MyNum(3, 1) = "(plf)"
MyNum(4, 1) = "(in^2)"
MyNum(5, 1) = "(in)"
MyNum(6, 1) = "(in)"
MyNum(7, 1) = "(in)"
MyNum(8, 1) = "(in)"
MyNum(9, 1) = "(in)"
MyNum(10, 1) = "(in^4)"
MyNum(11, 1) = "(in^3)"
MyNum(12, 1) = "(in)"
MyNum(13, 1) = "(in^4)"
MyNum(14, 1) = "(in^3)"
MyNum(15, 1) = "(in)"
MyNum(16, 1) = "(in)"
MyNum(17, 1) = "(in^6)"
MyNum(18, 1) = "(ksi)"
            Case 2
MyNum(1, 1) = ""
MyNum(2, 1) = ""
MyNum(3, 1) = "(kN/m)"
MyNum(4, 1) = "(cm2)"
MyNum(5, 1) = "(cm)"
MyNum(6, 1) = "(cm)"
MyNum(7, 1) = "(cm)"
MyNum(8, 1) = "(cm)"
MyNum(9, 1) = "(cm)"
MyNum(10, 1) = "(cm4)"
MyNum(11, 1) = "(cm3)"
MyNum(12, 1) = "(cm)"
MyNum(13, 1) = "(cm4)"
MyNum(14, 1) = "(cm3)"
MyNum(15, 1) = "(cm)"
MyNum(16, 1) = "(cm)"
MyNum(17, 1) = "(cm6)"
MyNum(18, 1) = "(MPa)"
        End Select
        ' Row k shows section k-2. The pipe test runs second, so for a section flagged as both a
        ' beam and a pipe, the pipe values overwrite the row.
        For k = 2 To LLL + 2
            If (S(k - 2).IsBeam = True) Or (S(k - 2).IsCustom = True) Then
                Mynum(1, K) = S(k - 2).Name
                Mynum(2, K) = S(k - 2).Section
                ' With Option Strict Off the rounded Double is stored as text, so the digit count
                ' sets the printed precision: a W of 12.345 prints as 12.3.
                Mynum(3, K) = Math.Round(S(k - 2).W, 1)
                Mynum(4, K) = Math.Round(S(k - 2).A, 2)
                Mynum(5, K) = Math.Round(S(k - 2).D, 1)
                Mynum(6, K) = Math.Round(S(k - 2).tw, 3)
                Mynum(7, K) = Math.Round(S(k - 2).bf, 3)
                Mynum(8, K) = Math.Round(S(k - 2).tf, 3)
                Mynum(9, K) = Math.Round(S(k - 2).k, 3)
                Mynum(10, K) = Math.Round(S(k - 2).Ixx, 0)
                Mynum(11, K) = Math.Round(S(k - 2).Sxx, 1)
                Mynum(12, K) = Math.Round(S(k - 2).rX, 2)
                Mynum(13, K) = Math.Round(S(k - 2).Iyy, 0)
                Mynum(14, K) = Math.Round(S(k - 2).Syy, 1)
                Mynum(15, K) = Math.Round(S(k - 2).rY, 2)
                Mynum(16, K) = Math.Round(S(k - 2).rT, 2)
                Mynum(17, K) = Math.Round(S(k - 2).Cw, 1)
                Mynum(18, K) = Math.Round(S(k - 2).Fy, 1)
            End If
            ' Pipes have no flange or warping values, so columns 7, 8, 9 and 17 get a single
            ' space. Column 6 shows wall thickness tP, which matches its "tw or tP" header.
            If (S(k - 2).IsPipe = True) Then
                Mynum(1, K) = S(k - 2).Name
                Mynum(2, K) = S(k - 2).Section
                Mynum(3, K) = Math.Round(S(k - 2).W, 1)
                Mynum(4, K) = Math.Round(S(k - 2).A, 2)
                Mynum(5, K) = Math.Round(S(k - 2).D, 1)
                Mynum(6, K) = Math.Round(S(k - 2).tP, 3)
                Mynum(7, K) = " "
                Mynum(8, K) = " "
                Mynum(9, K) = " "
                Mynum(10, K) = Math.Round(S(k - 2).Ixx, 0)
                Mynum(11, K) = Math.Round(S(k - 2).Sxx, 1)
                Mynum(12, K) = Math.Round(S(k - 2).rX, 2)
                Mynum(13, K) = Math.Round(S(k - 2).Iyy, 0)
                Mynum(14, K) = Math.Round(S(k - 2).Syy, 1)
                Mynum(15, K) = Math.Round(S(k - 2).rY, 2)
                Mynum(16, K) = Math.Round(S(k - 2).rT, 2)
                Mynum(17, K) = " "
                Mynum(18, K) = Math.Round(S(k - 2).Fy, 1)
            End If
Next k


' Column widths are in page units. MyCLMW(0) is set to 0 further down so the first column starts at
' MyHDX.
MyCLMW(1) = 80
' Every column gets 40 by default, and some are then narrowed. After the overrides the widths are
' 80, 60, 30, 40, 30, five of 40, then 40, 30, 40, 40, 30, 30, 40, 30, for a total table width of
' 720 units.
For i = 2 To 16
    MyCLMW(i) = 40
Next i
MyCLMW(2) = 60
MyCLMW(3) = 30
MyCLMW(5) = 30
MyCLMW(12) = 30
MyCLMW(14) = 40
MyCLMW(15) = 30
MyCLMW(17) = 40
MyCLMW(16) = 30
MyCLMW(18) = 30


' Each font is disposed before being replaced, so only one font handle is open at a time. The last
' font is disposed after the loop.
MyFonte.Dispose()
MyFonte = New Font("Times New Roman", 12, FontStyle.Underline)
Dim MyW As Single, MyH As Single
MyTXT = MyTITL
ev.Graphics.DrawString(MyTXT, MyFonte, MyBrush, MyHDX, MyHDY)
MyHDY = MyHDY + 25


' j holds the running left edge. Because MyCLMW(0) is 0, column 1 starts at MyHDX, column 2 at
' MyHDX+80 and column 3 at MyHDX+140.
MyW = MyHDX
j = MyHDX
MyCLMW(0) = 0

For i = 1 To 18
    MyDX = MyCLMW(i)
    ' Here MyStartX is used as the header cell height (40), not as an x position.
    MyStartX = 40
    j = j + MyCLMW(i - 1)
    MyW = j
    MyH = MyHDY
        ev.Graphics.DrawRectangle(MyPEN, MyW, MyH, MyDX, MyStartX)
    MyFonte.Dispose()
    MyFonte = New Font("Times New Roman", 8, FontStyle.Italic)
    Dim MyL As Integer
    ' Centering is approximate, at 2.5 units per character. For "Name" in the 80-wide column 1,
    ' MyL = MyW + 40 - 10 = MyW + 30, and the Integer MyL drops the fraction.
    MyL = MyW + MyDX / 2 - Mynum(i, 0).Length * 2.5
    ev.Graphics.DrawString(Mynum(i, 0), MyFonte, MyBrush, MyL, MyHDY + 10)
    MyFonte.Dispose()
    MyFonte = New Font("Times New Roman", 8, FontStyle.Regular)
    MyL = MyW + MyDX / 2 - Mynum(i, 1).Length * 2.5
    ev.Graphics.DrawString(Mynum(i, 1), MyFonte, MyBrush, MyL, MyHDY + 25)
    ' Data rows start right below the 40-unit header and advance 20 units each.
    MyHDY2 = MyH + MyStartX
    For k = 2 To LLL + 2
    ev.Graphics.DrawRectangle(MyPEN, MyW, MyHDY2, MyDX, 20)
        ' Data text is centered at 3 units per character, a wider estimate than the 2.5 used for
        ' headers.
        MyL = MyW + MyDX / 2 - Mynum(i, k).Length * 3
        ev.Graphics.DrawString(Mynum(i, k), MyFonte, MyBrush, MyL, MyHDY2 + 5)
        MyHDY2 = MyHDY2 + 20
    Next k
Next i


MyFonte.Dispose()
MyPEN.Dispose()
MyBrush.Dispose()
' Every column has the same row count, so the last column's bottom is the table's bottom. For
' example, entering at MyHDY 100 with three sections gives 125 after the title, 165 after the
' header, and 225 as the return value.
PrintSteelBeamData = MyHDY2

    End Function
    ''' <summary>
    ''' MyS supplies E, Fy, D and IsChannel and receives the chosen section. The outcome depends on
    ''' the flags: KeepSameBeamDepth takes precedence, and otherwise KeepWithinLimits selects either
    ''' the depth-window scan or the section-modulus scan.
    ''' </summary>
    Public Function Optimize_Steel_Beam(ByRef MyS As SteelBeam, ByRef MyL As BeamLoad, ByRef MyB As Beam_Check, ByRef MyResult As String, ByRef MyC As Steel_Code, ByVal KeepSameBeamDepth As Boolean, ByVal KeepWithinLimits As Boolean, ByVal Dplus As Double, ByVal Dminus As Double, ByVal MyU As Integer, ByRef MyI As ProjectInformation, ByRef MyStandard As Integer, ByRef SteelMatIndex As Integer, ByRef IsDoubleChannelB As Boolean) As Boolean
        Dim MyS12, k, i As Integer
        Dim eBEAM() As String, eD(), eW(), eSXX() As Double
        Dim eYV() As Boolean
        Dim MyDES As String
        Dim eVALUE() As Integer

        Optimize_Steel_Beam = False

        Dim MaxWW1, MaxWW2 As Integer
        Dim SsmAX As Integer
        Dim SsmIN As Integer : SsmIN = 1
        Dim UC, DCHECK As Double
        ' These defaults apply when the working unit system matches the unit system of the
        ' database being read.
        Dim MF As Double : MF = 1
        Dim SpF As Double : SpF = 12
        Dim CovAREA As Double : CovAREA = 1
        Dim MyMAXD, MyMIND As Double
        Dim MyUCV() As Double

        Dim UA3, UB3 As ModMain.UnitConversion
        ' The imperial database is unit index 0 and the metric database is index 1. When MyU-1
        ' differs from that index, UA3 converts from working units to database units and UB3 from
        ' database units back. MF is the reciprocal of UA3.Dx cubed, which scales section moduli
        ' (length cubed). When the systems match, UB3 is left unassigned.
        If ReadMetricSteelMemberDatabase = False Then
            If MyU > 1 Then
                UA3 = ModMain.DetermineUnitConvertor(ModMain.UnitConvert(MyU - 1), ModMain.UnitConvert(0))
                UB3 = ModMain.DetermineUnitConvertor(ModMain.UnitConvert(0), ModMain.UnitConvert(MyU - 1))
                MF = 1 / (UA3.Dx ^ 3)
                SpF = MyI.ConvLD
                CovAREA = MyI.ConvE
            End If
        Else  'multiply by one when oringin is already in newton
            If MyU <> 2 Then
                UA3 = ModMain.DetermineUnitConvertor(ModMain.UnitConvert(MyU - 1), ModMain.UnitConvert(1))
                UB3 = ModMain.DetermineUnitConvertor(ModMain.UnitConvert(1), ModMain.UnitConvert(MyU - 1))
                MF = 1 / (UA3.Dx ^ 3)
                SpF = MyI.ConvLD
                CovAREA = MyI.ConvE
            End If
        End If
        Dim MyTY As Integer
        MyTY = 1
        ' Channels request list type -1; every other shape requests type 1.
        If MyS.IsChannel = True Then MyTY = -1

        ' Fills the parallel arrays of names, depths, weights, Sxx values and eVALUE. The size
        ' standard comes from DesignSections(nDesignSection), not from the MyStandard parameter.
        UpdateBeamListFromDataBase_ARRAY(eBEAM, eD, eW, eSXX, eVALUE, DesignSections(nDesignSection).SizeStandard, ReadMetricSteelMemberDatabase, MyTY)

        SsmAX = eBEAM.GetUpperBound(0)
        SsmIN = 0
        MaxWW1 = 0
        MaxWW2 = SsmAX
        ' eYV starts all False, so any entry skipped below stays rejected.
        ReDim MyUCV(SsmAX), eYV(SsmAX)
        Dim MyBEAM As SteelBeam
        MyBEAM = MyS
        Dim MyMX As Double
' A value of 1e9 means no upper limit yet. It drops to the smallest Sxx of any passing beam.
MyMX = 1.0E+09
        Dim SXMIN As Double
SXMIN = 1.0E+09
        Dim SXREQ As Double
        ' The required modulus is the moment divided by the yield stress. In system 1, SXREQ =
        ' Mx*12/Fy, so Mx = 100 and Fy = 50 give 24. When Mx is 0, SXREQ stays 0 and both modulus
        ' filters are skipped.
        If MyL.Mx <> 0 Then
            If MyU = 1 Then
                SXREQ = MyL.Mx * 12 / (CovAREA * MyS.Fy)
            ElseIf MyU >= 2 Then
                SXREQ = MyL.Mx * MyI.ConvLD / (CovAREA * MyS.Fy / (MyI.ConvLD ^ 2)) 'convert length from m to cm and force from kN to kg
            End If
        End If
        SsmIN = 1

        If KeepSameBeamDepth = False Then
            If KeepWithinLimits = False Then
                ' Entries below the required Sxx, or above the smallest passing Sxx found so far,
                ' are skipped without analysis. The second filter tightens as the scan runs, so
                ' what gets analyzed depends on the list order.
                For i = MaxWW1 To MaxWW2 Step SsmIN
                    If MyL.Mx <> 0 Then
                        If eSXX(i) < SXREQ * MF Then
                            eYV(i) = False
                            GoTo NextBEAM
                        End If
                    End If
                    If MyL.Mx <> 0 And eSXX(i) > MyMX * MF Then
                        eYV(i) = False
                        GoTo NextBEAM
                    End If

                    GetSteelBeamFromDataBaseNew(eBEAM(i), MyBEAM, ReadMetricSteelMemberDatabase, MyU, UB3, False)
                    MyBEAM.E = MyS.E
                    MyBEAM.Fy = MyS.Fy
                    ' Analyze_SteelBeamComb fills MyB. StressCheck is the ratio used for
                    ' acceptance.
                    Analyze_SteelBeamComb(MyBEAM, MyL, MyB, MyResult, MyC, MyU, SteelMatIndex, IsDoubleChannelB)
                    ' Only this branch replaces eW with the analyzed weight. The depth-window
                    ' branches leave eW as loaded from the list.
                    eW(i) = MyBEAM.W   'VALUES TO BE COMPARED
                    MyUCV(i) = MyB.StressCheck
                    If MyL.Mx <> 0 Then
                        ' When there is a moment, a beam passes at 0 ≤ ratio ≤ 1. When there is
                        ' none, any nonnegative ratio is flagged here, and the ≤ 1 test comes in
                        ' the selection loop.
                        If MyUCV(i) <= 1.0# And MyUCV(i) >= 0 Then
                            MyMX = Math.Min(MyMX, MyBEAM.Sxx)  'find beam with lowest SXX which mean more economical
                            eYV(i) = True
                        End If
                    Else
                        If MyUCV(i) >= 0.0# Then eYV(i) = True
                    End If
NextBEAM:
                Next i
            Else
                ' Depth window: for D = 18, Dminus = 2 and Dplus = 4, depths from 16 to 22 are
                ' analyzed. Each section in the window is flagged whatever its ratio, and the
                ' selection loop applies the limit.
                MyMIND = MyS.D - Dminus
                MyMAXD = MyS.D + Dplus
                For i = 0 To SsmAX Step 1  'check only beams within limits
                    If eD(i) >= MyMIND And eD(i) <= MyMAXD Then
                        GetSteelBeamFromDataBaseNew(eBEAM(i), MyBEAM, ReadMetricSteelMemberDatabase, MyU, UB3, False)
                        MyBEAM.E = MyS.E
                        MyBEAM.Fy = MyS.Fy
                        Analyze_SteelBeamComb(MyBEAM, MyL, MyB, MyResult, MyC, MyU, SteelMatIndex, IsDoubleChannelB)
                        MyUCV(i) = MyB.StressCheck
                        eYV(i) = True
                    Else
                        eYV(i) = False
                    End If

                Next i
            End If
        End If

        ' This scan runs whatever KeepWithinLimits is. Setting the ByVal parameter does not reach
        ' the caller.
        If KeepSameBeamDepth = True Then
            KeepWithinLimits = True
            MyMIND = MyS.D - Dminus
            MyMAXD = MyS.D + Dplus
            'findmin max
            For i = 0 To SsmAX Step 1
                If eD(i) >= MyMIND And eD(i) <= MyMAXD Then
                    GetSteelBeamFromDataBaseNew(eBEAM(i), MyBEAM, ReadMetricSteelMemberDatabase, MyU, UB3, False)
                    MyBEAM.E = MyS.E
                    MyBEAM.Fy = MyS.Fy
                    Analyze_SteelBeamComb(MyBEAM, MyL, MyB, MyResult, MyC, MyU, SteelMatIndex, IsDoubleChannelB)
                    MyUCV(i) = MyB.StressCheck
                    eYV(i) = True
                Else
                    eYV(i) = False
                End If
            Next i
        End If
        ' Picks the lightest flagged entry with ratio ≤ 1. Because the test is <=, the later index
        ' wins a tie in weight. In the depth-window branches a negative ratio also passes here.
        Dim Smallest As Double
        Smallest = 10000000000.0#
        Dim SMINPoint As Integer
        SMINPoint = -1
        For i = 0 To SsmAX Step 1
            If eYV(i) And MyUCV(i) <= 1 Then
                Try
                    If eW(i) <= Smallest Then
                        Smallest = eW(i)
                        SMINPoint = i
                    End If
                Catch ex As Exception
                End Try
            End If
        Next i
        ' The winner is fetched and analyzed again so that MyB and MyResult describe it. Its DES
        ' then becomes the Section, DES and Name of MyS. With no winner, MyS is untouched and the
        ' function returns False.
        If SMINPoint >= 0 Then
            GetSteelBeamFromDataBaseNew(eBEAM(SMINPoint), MyBEAM, ReadMetricSteelMemberDatabase, MyU, UB3, False)
            MyBEAM.E = MyS.E
            MyBEAM.Fy = MyS.Fy
            Analyze_SteelBeamComb(MyBEAM, MyL, MyB, MyResult, MyC, MyU, SteelMatIndex, IsDoubleChannelB)
            MyDES = MyBEAM.DES
            MyS = MyBEAM
            MyS.tw = MyBEAM.tw
            MyS.Section = MyDES
            MyS.DES = MyDES
            MyS.Name = MyDES
            Optimize_Steel_Beam = True
        End If
    End Function
    ''' <summary>
    ''' Builds pipes over diameters Dmin to Dmax in steps of DR and thicknesses Tmin to Tmax in
    ''' steps of DT. KeepSameRadius = True generates nothing and returns False, and KeepWithinLimits
    ''' is not read.
    ''' </summary>
    Public Function Optimize_Steel_Pipe_OLD(ByRef MyS As SteelBeam, ByRef MyL As BeamLoad, ByRef MyB As Beam_Check, ByRef MyResult As String, ByRef MyC As Steel_Code, ByVal KeepSameRadius As Boolean, ByVal KeepWithinLimits As Boolean, ByVal Dmax As Double, ByVal Dmin As Double, ByVal DR As Double, ByVal Tmin As Double, ByVal Tmax As Double, ByVal DT As Double, ByRef MyU As Integer, ByRef MyI As ProjectInformation, ByRef SteelMatIndex As Integer) As Boolean
        Dim MyS12, k, i As Integer
        Dim eBEAM() As String, eRADIUS(), eTHK(), eW(), eCFY() As Double
        Dim eYV() As Boolean
        Dim MyDES As String
        Dim DMAXX, TTHKX As Double

        Optimize_Steel_Pipe_OLD = False

        Dim MaxWW1, MaxWW2 As Double
        Dim SsmAX As Integer
        Dim SsmIN As Integer : SsmIN = 1
        Dim UC, DCHECK, RF As Double
        Dim MyMAXD, MyMIND As Double

        ' Multiplying the area by RF gives the weight W. For MyU ≥ 2 the factor is rebuilt from
        ' the project's length conversion.
        RF = 3.4027777777777777

        If MyU < 2 Then
        Else
            RF = 222.46  'must convert into newton
            RF = RF / 0.028316846592000004
            RF = RF / (MyI.ConvLD ^ 2)
        End If
        Dim UV2 As ModMain.UnitConversion
        ' UV2 converts from unit system 0 to the working system. It is applied to each generated
        ' pipe when MyU ≥ 2.
        Dim MyS2 As SteelBeam = MyS
        SsmAX = -1
        If MyU >= 2 Then
            UV2 = ModMain.DetermineUnitConvertor(ModMain.UnitConvert(0), ModMain.UnitConvert(MyU - 1))
        End If
        Dim DMaxP, DMinP As Double
        Dim TMINP, TMAXP, TVAR As Double
        If KeepSameRadius = False Then
            DMinP = Dmin
            DMaxP = Dmax
            TVAR = DR
            ' The step is fixed at loop entry, and a zero step never advances. For example, 4 to 8
            ' in steps of 2 gives 4, 6 and 8. A fractional step added repeatedly can land just
            ' past the limit and skip the last value.
            For DMAXX = DMinP To DMaxP Step TVAR
                TMINP = Tmin
                TMAXP = Tmax
                TVAR = DT
                For TTHKX = TMINP To TMAXP Step TVAR
                    ' MyS2 is reset from MyS for every candidate, so the unit conversion below
                    ' never compounds.
                    MyS2 = MyS
                    MyS2.tP = TTHKX
                    MyS2.D = DMAXX
                    ' Here Sxx and Zxx use RoundSX and A uses RoundA. The winner's rebuild uses
                    ' RoundDX for all three.
                    MyS2.Sxx = PipeSxx(DMAXX, TTHKX, MODprojectInfo.GeneralInfo.RoundSX)
                    ' Syy and Zyy keep the values copied from MyS.
                    MyS2.Syy = MyS2.Syy
                    MyS2.Zxx = PipeZ(DMAXX, TTHKX, MODprojectInfo.GeneralInfo.RoundSX)
                    MyS2.Zyy = MyS2.Zyy
                    MyS2.A = PipeA(DMAXX, TTHKX, MODprojectInfo.GeneralInfo.RoundA)
                    MyS2.W = MyS2.A * RF
                    SsmAX = SsmAX + 1
                    ' The arrays grow by one per candidate. An exception in the analysis leaves
                    ' that entry's eYV False, so the selection loop skips it.
                    ReDim Preserve eBEAM(SsmAX), eRADIUS(SsmAX), eTHK(SsmAX), eCFY(SsmAX), eYV(SsmAX), eW(SsmAX)
                    Try
                        If MyU >= 2 Then
                            ModMain.ModifyUnits_SteelBeam(MyS2, UV2, False)
                        End If
                        Analyze_SteelBeamComb(MyS2, MyL, MyB, MyResult, MyC, MyU, SteelMatIndex, False)
                        ' For D = 6 and t = 0.25 the candidate is named "PP6x0.25".
                        eBEAM(SsmAX) = "PP" & Math.Round(DMAXX, 3) & "x" & Math.Round(TTHKX, 3)
                        eCFY(SsmAX) = MyB.StressCheck
                        eYV(SsmAX) = True
                        eW(SsmAX) = MyS2.W
                        eRADIUS(SsmAX) = DMAXX
                        eTHK(SsmAX) = TTHKX
                    Catch ex As Exception
                        eYV(SsmAX) = False
                    End Try
                Next TTHKX
            Next DMaxx
        Else
        End If

        Dim Smallest As Double
        Smallest = 10000000000.0#
        Dim SMINPoint As Integer
        SMINPoint = -1
        For i = 0 To SsmAX Step 1
            If eYV(i) And eCFY(i) <= 1 Then
                Try
                    If eW(i) <= Smallest Then
                        Smallest = eW(i)
                        SMINPoint = i
                    End If
                Catch ex As Exception
                End Try
            End If
        Next i

        ' The winner is rebuilt from its stored diameter and thickness, converted and analyzed
        ' again, so MyB and MyResult describe it.
        If SMINPoint >= 0 Then
            TTHKX = eTHK(SMINPoint)
            DMAXX = eRADIUS(SMINPoint)
            MyS2 = MyS
            MyS2.tP = TTHKX
            MyS2.D = DMAXX
            MyS2.DES = eBEAM(SMINPoint)
            MyS2.Sxx = PipeSxx(DMAXX, TTHKX, MODprojectInfo.GeneralInfo.RoundDX)
            MyS2.Syy = MyS2.Syy
            MyS2.Zxx = PipeZ(DMAXX, TTHKX, MODprojectInfo.GeneralInfo.RoundDX)
            MyS2.Zyy = MyS2.Zyy
            MyS2.A = PipeA(DMAXX, TTHKX, MODprojectInfo.GeneralInfo.RoundDX)
            MyS2.W = MyS2.A * RF

            If MyU >= 2 Then
                ModMain.ModifyUnits_SteelBeam(MyS2, UV2, False)
            End If
            Analyze_SteelBeamComb(MyS2, MyL, MyB, MyResult, MyC, MyU, SteelMatIndex, False)
            MyDES = MyS2.DES
            MyS = MyS2
            MyS.Section = MyDES
            MyS.DES = MyDES
            MyS.Name = MyDES
            Optimize_Steel_Pipe_OLD = True
        End If
    End Function

    ''' <summary>
    ''' Same grid search as Optimize_Steel_Pipe_OLD, with several differences. MyS2 is not reset for
    ''' each candidate and no unit conversion is applied. The y-axis moduli copy the x-axis values,
    ''' J is computed, and metric candidates get "PM" names.
    ''' </summary>
    Public Function Optimize_Steel_Pipe(ByRef MyS As SteelBeam, ByRef MyL As BeamLoad, ByRef MyB As Beam_Check, ByRef MyResult As String, ByRef MyC As Steel_Code, ByVal KeepSameRadius As Boolean, ByVal KeepWithinLimits As Boolean, ByVal Dmax As Double, ByVal Dmin As Double, ByVal DR As Double, ByVal Tmin As Double, ByVal Tmax As Double, ByVal DT As Double, ByRef MyU As Integer, ByRef MyI As ProjectInformation, ByRef SteelMatIndex As Integer) As Boolean
        Dim MyS12, k, i As Integer
        Dim eBEAM() As String, eRADIUS(), eTHK(), eW(), eCFY() As Double
        Dim eYV() As Boolean
        Dim MyDES As String
        Dim DMAXX, TTHKX As Double

        Optimize_Steel_Pipe = False

        Dim MaxWW1, MaxWW2 As Double
        Dim SsmAX As Integer
        Dim SsmIN As Integer : SsmIN = 1
        Dim UC, DCHECK, RF As Double
        Dim MyMAXD, MyMIND As Double

        RF = 3.4027777777777777

        If MyU < 2 Then
        Else
            RF = 222.46  'must convert into newton
            RF = RF / 0.028316846592000004
            RF = RF / (MyI.ConvLD ^ 2)
            ' The weight factor is further scaled by the ratio of the force factors of unit system
            ' 1 and the project's unit system.
            RF = RF * (0.00980665 * UnitConvert(1).F / UnitConvert(MyI.UnitSystem - 1).F)
        End If
        Dim UV2 As ModMain.UnitConversion
        Dim MyS2 As SteelBeam = MyS
        SsmAX = -1
        If MyU >= 2 Then
            UV2 = ModMain.DetermineUnitConvertor(ModMain.UnitConvert(0), ModMain.UnitConvert(MyU - 1))
        End If
        ' A zero step would keep the loops below from advancing: the steps then take the
        ' defaults of the SteelWorld pipe optimization.
        If DR = 0 Then DR = 2.0# * If(MyU > 2, UV2.Dx, 1.0#)
        ' The default thickness step is 0.125 in system 1 and 0.25 in system 2. Above system 2 it
        ' is 0.25 scaled by UV2.Dx.
        If DT = 0 Then DT = If(MyU = 1, 0.125#, 0.25# * If(MyU > 2, UV2.Dx, 1.0#))
        Dim DMaxP, DMinP As Double
        Dim TMINP, TMAXP, TVAR As Double
        If KeepSameRadius = False Then
            DMinP = Dmin
            DMaxP = Dmax
            TVAR = DR
            For DMAXX = DMinP To DMaxP Step TVAR
                TMINP = Tmin
                TMAXP = Tmax
                TVAR = DT
                For TTHKX = TMINP To TMAXP Step TVAR
                    ' Each candidate overwrites only the fields set here. Every other field of
                    ' MyS2 keeps whatever the previous iteration left in it.
                    MyS2.tP = TTHKX
                    MyS2.D = DMAXX
                    MyS2.Sxx = PipeSxx(DMAXX, TTHKX, MODprojectInfo.GeneralInfo.RoundDX)
                    ' A round pipe is symmetric, so its y-axis moduli equal its x-axis values.
                    MyS2.Syy = MyS2.Sxx
                    MyS2.Zxx = PipeZ(DMAXX, TTHKX, MODprojectInfo.GeneralInfo.RoundDX)
                    MyS2.Zyy = MyS2.Zxx
                    MyS2.J = PipeJ(DMAXX, TTHKX, MODprojectInfo.GeneralInfo.RoundDX)
                    MyS2.A = PipeA(DMAXX, TTHKX, MODprojectInfo.GeneralInfo.RoundDX)
                    MyS2.W = MyS2.A * RF
                    SsmAX = SsmAX + 1
                    ReDim Preserve eBEAM(SsmAX), eRADIUS(SsmAX), eTHK(SsmAX), eCFY(SsmAX), eYV(SsmAX), eW(SsmAX)
                    Try
                        ' DES and Name are set before the analysis call, so each candidate carries
                        ' its own label into it.
                        MyS2.DES = "PI" & Math.Round(DMAXX, 3) & "X" & Math.Round(TTHKX, 3)
                        MyS2.Name = "PI" & Math.Round(DMAXX, 3) & "X" & Math.Round(TTHKX, 3)
                        Analyze_SteelBeamComb(MyS2, MyL, MyB, MyResult, MyC, MyU, SteelMatIndex, False)
                        eBEAM(SsmAX) = "PP" & Math.Round(DMAXX, 3) & "x" & Math.Round(TTHKX, 3)
                        ' Metric names scale both numbers by 10: D = 20 and t = 0.8 give
                        ' "PM200x8".
                        If MyI.UnitSystem >= 2 Then
                            eBEAM(SsmAX) = "PM" & Math.Round(DMAXX * 10, 3) & "x" & Math.Round(TTHKX * 10, 3)
                        End If
                        eCFY(SsmAX) = MyB.StressCheck
                        eYV(SsmAX) = True
                        eW(SsmAX) = MyS2.W
                        ' These equal the loop values, because D and tP were set from them above.
                        eRADIUS(SsmAX) = MyS2.D
                        eTHK(SsmAX) = MyS2.tP
                    Catch ex As Exception
                        eYV(SsmAX) = False
                    End Try
                Next TTHKX
            Next DMaxx
        Else
        End If

        Dim Smallest As Double
        Smallest = 10000000000.0#
        Dim SMINPoint As Integer
        SMINPoint = -1
        For i = 0 To SsmAX Step 1
            If eYV(i) And eCFY(i) <= 1 Then
                Try
                    If eW(i) <= Smallest Then
                        Smallest = eW(i)
                        SMINPoint = i
                    End If
                Catch ex As Exception
                End Try
            End If
        Next i

        ' The winner is rebuilt with the same rounding and without unit conversion, as in the
        ' loop, so its properties match those it was judged with.
        If SMINPoint >= 0 Then
            TTHKX = eTHK(SMINPoint)
            DMAXX = eRADIUS(SMINPoint)
            MyS2.tP = TTHKX
            MyS2.D = DMAXX
            MyS2.DES = eBEAM(SMINPoint)
            MyS2.Sxx = PipeSxx(DMAXX, TTHKX, MODprojectInfo.GeneralInfo.RoundDX)
            MyS2.Syy = MyS2.Sxx
            MyS2.Zxx = PipeZ(DMAXX, TTHKX, MODprojectInfo.GeneralInfo.RoundDX)
            MyS2.Zyy = MyS2.Zxx
            MyS2.J = PipeJ(DMAXX, TTHKX, MODprojectInfo.GeneralInfo.RoundDX)
            MyS2.A = PipeA(DMAXX, TTHKX, MODprojectInfo.GeneralInfo.RoundDX)
            MyS2.W = MyS2.A * RF

            ' The final analysis leaves MyB and MyResult holding the chosen pipe's results.
            Analyze_SteelBeamComb(MyS2, MyL, MyB, MyResult, MyC, MyU, SteelMatIndex, False)
            MyDES = MyS2.DES
            MyS = MyS2
            MyS.Section = MyDES
            MyS.DES = MyDES
            MyS.Name = MyDES
            Optimize_Steel_Pipe = True
        End If
    End Function
End Module
