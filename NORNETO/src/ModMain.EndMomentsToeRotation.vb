Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports DEEPEX_namespace
Imports ASPIRE_namespace
Imports System.Xml.Serialization
Imports STANDARD_namespace
Imports System.Drawing.Printing
Imports CS4D8
Imports DEEP07_Slope.STB
Imports DeepExCloud.Deep


Partial Module ModMain

    Public Function FX_M1N(ByVal MyN As Integer, ByRef W1() As Double, ByRef W2() As Double,
                           ByRef QL() As Double, ByVal nStart As Integer, ByVal nFinish As Integer,
                           ByRef MyW As Wall) As Double

        'Moment about top of current segment including top and bottom partial areas
        Dim ii As Double
        Dim bi As Double
        Dim ai As Double
        Dim wpp As Double
        Dim Cn As Double
        Dim Vsum As Double
        Dim MoT As Double = 0.0#
        Dim MoB As Double = 0.0#
        Dim w2i As Double
        Dim DELn As Double
        Dim Hrat As Double
        Dim Sratio As Double
        Dim Mtriangletop As Double
        Dim MTRAPbot As Double

        Dim t1 As Double
        Dim t2 As Double
        Dim MTRAPtop As Double

        ' DELn is the segment height, so elevations must fall as the index rises. If DELn <= 0,
        ' nothing is summed and the function returns 0.
        DELn = MyW.EL(nStart) - MyW.EL(nFinish)
        Dim Tav As Double
        If DELn > 0.0 Then
            For ii = nStart + 1 To nFinish
                ai = MyW.EL(nStart) - MyW.EL(ii - 1)
                bi = MyW.EL(nStart) - MyW.EL(ii)
                wpp = bi - ai
                If wpp > 0.0 Then
                    w2i = W2(ii - 1)

                    ' Vsum and Cn are the antiderivative x^2/2 - 2x^3/(3L) + x^4/(4L^2) of x(1 -
                    ' x/L)^2 at bi and ai, with L = DELn. Their difference is the top-end kernel
                    ' over this slice. Check: a uniform w = 1 over the whole span (ai = 0, bi = L
                    ' = 4) gives 8 - 10.667 + 4 = 1.333 = wL^2/12.
                    Vsum = (bi * bi / 2 - 2 * bi * bi * bi / (3 * DELn) + bi * bi * bi * bi / (4 * DELn * DELn))
                    Cn = (ai ^ 2 / 2 - 2 * ai ^ 3 / (3 * DELn) + (ai ^ 4) / (4 * DELn * DELn))
                    Mtriangletop = -w2i * (Vsum - Cn)
                    MoB = MoB + Mtriangletop

                    ' Tav is the slope from W2 at the upper node ii-1 to W1 at the lower node ii,
                    ' over the slice height wpp. The wpp > 0 test keeps this division finite.
                    Tav = ((W1(ii) - W2(ii - 1)) / wpp)

                    ' The linear part of the slice rises from 0 at ai with slope Tav, so its
                    ' integrand is (x - ai)·x(1 - x/L)^2. Vsum - Cn integrates x^2(1 - x/L)^2, and
                    ' t1 - t2 removes ai times the kernel used above.
                    Vsum = (bi ^ 3 / 3 - 2 * bi ^ 4 / (4 * DELn) + (bi ^ 5) / (5 * DELn * DELn))
                    Cn = (ai ^ 3 / 3 - 2 * ai ^ 4 / (4 * DELn) + (ai ^ 5) / (5 * DELn * DELn))
                    t1 = ai * (bi ^ 2 / 2 - 2 * bi ^ 3 / (3 * DELn) + (bi ^ 4) / (4 * DELn * DELn))
                    t2 = ai * (ai ^ 2 / 2 - 2 * ai ^ 3 / (3 * DELn) + (ai ^ 4) / (4 * DELn * DELn))
                    MTRAPbot = -(Tav * Vsum - Tav * Cn - (Tav * t1 - Tav * t2))
                    MoT = MoT + MTRAPbot

                End If

                ' A point load QL(ii) at depth bi adds P·b·(L - b)^2/L^2. Example: L = 4, bi = 2
                ' gives 0.5·0.25·4 = 0.5P = PL/8. This step sits outside the wpp test, so a node
                ' with zero slice height still adds its point load.
                Cn = bi / DELn
                Sratio = (DELn - bi) / DELn
                Vsum = QL(ii) * Cn * Sratio * Sratio * DELn

                MoB = MoB - Vsum
            Next

        End If

        ' Every term enters with a negative sign, so the top moment comes out with the sign
        ' opposite to the bottom moment from FX_M2N.
        FX_M1N = MoB + MoT

    End Function

    ''' <summary>
    ''' Bottom-end counterpart of FX_M1N. It uses the same slices and point loads, integrated
    ''' against the far-end kernel x^2(L - x)/L^2.
    ''' </summary>
    Public Function FX_M2N(ByVal MyN As Integer, ByRef W1() As Double, ByRef W2() As Double,
                           ByRef QL() As Double, ByVal nStart As Integer, ByVal nFinish As Integer,
                           ByRef MyW As Wall) As Double

        'Moment about top of current segment including top and bottom partial areas
        Dim ii As Double
        Dim bi As Double
        Dim ai As Double
        Dim wpp As Double
        Dim Cn As Double
        Dim Vsum As Double
        Dim MoT As Double = 0.0#
        Dim MoB As Double = 0.0#
        Dim w2i As Double
        Dim DELn As Double
        Dim Hrat As Double
        Dim Sratio As Double
        Dim Mtriangletop As Double
        Dim MTRAPbot As Double

        Dim t1 As Double
        Dim t2 As Double
        Dim MTRAPtop As Double

        DELn = MyW.EL(nStart) - MyW.EL(nFinish)

        If DELn > 0.0 Then
            For ii = nStart + 1 To nFinish
                ai = MyW.EL(nStart) - MyW.EL(ii - 1)
                bi = MyW.EL(nStart) - MyW.EL(ii)
                wpp = bi - ai
                If wpp > 0.0 Then
                    w2i = W2(ii - 1)

                    ' (L·x^3/3 - x^4/4)/L^2 is the antiderivative of x^2(L - x)/L^2. A full-span
                    ' uniform load (ai = 0, bi = L = 4) gives (85.333 - 64)/16 = 1.333 = wL^2/12,
                    ' the same size as in FX_M1N.
                    Vsum = w2i * (DELn * (bi ^ 3) / 3 - (bi ^ 4) / 4) / (DELn * DELn)
                    Cn = w2i * (DELn * (ai ^ 3) / 3 - (ai ^ 4) / 4) / (DELn * DELn)

                    MTRAPbot = Vsum - Cn
                    MoB = MoB - MTRAPbot

                    t1 = ((W1(ii) - W2(ii - 1)) / wpp)
                    ' The integrand (x - ai)·x^2(L - x)/L^2 is expanded to (-x^4 + (L + ai)x^3 -
                    ' ai·L·x^2)/L^2 and integrated term by term.
                    Vsum = t1 / (DELn * DELn) * (-(bi ^ 5) / 5 + (DELn + ai) * (bi ^ 4) / 4 - ai * DELn * (bi ^ 3) / 3)
                    Cn = t1 / (DELn * DELn) * (-(ai ^ 5) / 5 + (DELn + ai) * (ai ^ 4) / 4 - ai * DELn * (ai ^ 3) / 3)
                    MTRAPtop = Vsum - Cn

                    MoT = MoT + MTRAPtop

                End If

                Cn = bi / DELn
                Sratio = (DELn - bi) / DELn
                ' Bottom-end point load P·a^2·b/L^2. For L = 4 and bi = 1 this is 0.0625·0.75·4 =
                ' 0.1875P.
                Vsum = QL(ii) * Cn * Cn * Sratio * DELn

                MoB = MoB - Vsum
            Next

        End If

        ' MoB holds the uniform and point terms as negatives, so negating it makes all parts
        ' positive, opposite in sign to FX_M1N.
        FX_M2N = -MoB + MoT

    End Function

    Public Function FX_M_TRAPEZOID_RIGHT(ByRef w1 As Double, ByRef w2 As Double, ByRef X1 As Double,
                                         ByRef X2 As Double, ByRef XL As Double, ByRef XR As Double) As Double

        Try

            ' The trapezoid is split into a uniform w1 plus a triangle rising from 0 at X1 to w2 -
            ' w1 at X2. Both parts use the reversed-sign convention.
            Dim MT1 As Double = FX_M_RECT_SEGMENT_RIGHT(w1, X1, X2, XL, XR)

            Dim MT2 As Double = FX_M_TRIANGLE_SEGMENT_RIGHT(w2 - w1, X1, X2, XL, XR)

            FX_M_TRAPEZOID_RIGHT = MT1 + MT2
        Catch ex As Exception
            FX_M_TRAPEZOID_RIGHT = 0.0#
        End Try


    End Function

    Public Function FX_M_RECT_SEGMENT_RIGHT(ByRef w As Double, ByRef X1 As Double, ByRef X2 As Double,
                                            ByRef XL As Double, ByRef XR As Double) As Double

        Dim plen As Double = XR - XL


        Try

            Dim a As Double = X1 - XL
            Dim b As Double = X2 - XL

            ' This is the FX_M_RECT_R form at a minus the same form at b, which gives the
            ' right-end moment of the load on [a, b] with reversed sign. Example: w = 1, L = 4, a
            ' = 0, b = 4 gives -1.333. XR must exceed XL, because Double division by zero returns
            ' Infinity or NaN rather than raising an exception.
            FX_M_RECT_SEGMENT_RIGHT = (w / (12 * plen ^ 2)) * ((a ^ 3 * (4 * plen - 3 * a)) - (b ^ 3 * (4 * plen - 3 * b)))

        Catch ex As Exception
            FX_M_RECT_SEGMENT_RIGHT = 0.0#
        End Try

    End Function

    Public Function FX_M_TRIANGLE_SEGMENT_RIGHT(ByRef w As Double, ByRef X1 As Double, ByRef X2 As Double,
                                            ByRef XL As Double, ByRef XR As Double) As Double

        Dim MTR As Double
        Dim MT1 As Double
        Dim MT2 As Double

        Dim plen As Double = XR - XL

        Try
            Dim b As Double = X2 - XL
            Dim k1 As Double = (X1 - XL) / plen
            Dim k2 As Double = (X2 - XL) / plen


            ' w1 is the value at XL of the straight line that is 0 at X1 and w at X2. It is
            ' negative when XL lies left of X1, and X2 must differ from X1.
            Dim w1 As Double = (XL - X1) * w / (X2 - X1)


            MTR = FX_M_TRIANGLE_R(w1, k1, plen) 'RIGHT SIDE
            MT1 = FX_M_RECT_R(w, b, plen) 'RIGHT SIDE

            MT2 = FX_M_TRIANGLE_R(w1 - w, k2, plen)

            ' The line on [XL, X2] is a uniform w (MT1) plus a triangle w1 - w falling to zero at
            ' X2 (MT2). The line on [XL, X1] is the triangle MTR. Their difference leaves only the
            ' load on [X1, X2], returned with reversed sign. Example: XL = X1 = 0, X2 = XR = 4, w
            ' = 1 gives 0 - 1.333 + 0.533 = -0.8 = -wL^2/20.
            FX_M_TRIANGLE_SEGMENT_RIGHT = MTR - MT1 - MT2
        Catch ex As Exception
            FX_M_TRIANGLE_SEGMENT_RIGHT = 0.0#
        End Try


    End Function

    Public Function FX_M_TRIANGLE_R(ByRef w As Double, ByRef k As Double, ByRef L As Double) As Double

        Dim M_k1 As Double

        Try

            ' Right-end fixed-end moment of a triangular load that is w at the left support and
            ' falls to zero at k·L. For k = 1 this is wL^2/30.
            M_k1 = w * k ^ 3 * (L ^ 2 / 60) * (5 - 3 * k)
            FX_M_TRIANGLE_R = M_k1  'RIGHT SIDE
        Catch ex As Exception
            FX_M_TRIANGLE_R = 0.0#
        End Try

    End Function

    Public Function FX_M_RECT_R(ByRef w As Double, ByRef a As Double, ByRef L As Double) As Double

        Dim M_a As Double


        Try
            ' Right-end fixed-end moment of a uniform load w from the left support over length a.
            ' For a = L it is wL^2/12.
            M_a = w * a ^ 3 * (4 * L - 3 * a) / (12 * L ^ 2)
            FX_M_RECT_R = M_a  'RIGHT SIDE
        Catch ex As Exception
            FX_M_RECT_R = 0.0#
        End Try

    End Function

    ''' <summary>
    ''' Shifts and then tilts the moments of one segment so that M1(iST) ends at -FEMtop and M1(iFN)
    ''' ends at FEMbot.
    ''' </summary>
    Public Sub Recorrect_Fixed_FEM_M(ByRef M1() As Double,
                               ByRef MyW As Wall,
                               ByRef iST As Integer,
                               ByRef iFN As Integer,
                               ByRef FEMtop As Double,
                               ByRef FEMbot As Double)


        Dim ii As Integer
        'Set moments above top
        Dim C1 As Double = (-FEMtop - M1(iST))

        'Set moments below iFN
        Dim C3 As Double

        ' Example: M1(iST) = 5 and FEMtop = 2 give C1 = -7, so M1(iST) becomes -2.
        For ii = iST To iFN
            M1(ii) = M1(ii) + C1
        Next ii

        ' C3 is taken after the uniform shift, so it measures only what is still missing at the
        ' bottom.
        C3 = (FEMbot - M1(iFN))

        'reset moments from iFN=Bottom of Segment upwards

        For ii = iFN To iST Step -1
            ' The added term is 0 at iST and C3 at iFN, so the top value set above is kept.
            ' EL(iST) must differ from EL(iFN).
            M1(ii) = M1(ii) + C3 * (MyW.EL(iST) - MyW.EL(ii)) / (MyW.EL(iST) - MyW.EL(iFN))
        Next


    End Sub
    ''' <summary>
    ''' Returns the rotation safety factor Mresist / Mdrive about the lowest support i_SP. It then
    ''' searches downward from the excavation level for the first pivot where the resisting moment
    ''' reaches the driving moment. Mdrive, Mresist, ReqToe and tempECHO are written back.
    ''' </summary>
    Public Function FS_Toe_MULTI(ByVal MyN As Integer,
                             ByRef MyW As Wall,
                             ByRef ST As Stage,
                             ByVal DR_Side As Integer,
                             ByVal i_SP As Integer,
                             ByRef QL() As Double,
                             ByVal Elpass As Double,
                             ByRef ReqToe As Double,
                             ByRef WaterFDR As Double,
                             ByRef WaterFRES As Double, ByRef UseNetWaterMethodB As Boolean,
                             ByRef Mdrive As Double, ByRef Mresist As Double, ByRef MtopDR As Double,
                             ByRef tempECHO As String, ByRef MySpaceS As String) As Double


        Dim MyNds As Integer = MyW.Nd
        Dim wi(MyNds) As Double
        Dim wj(MyNds) As Double
        Dim wiRES(MyNds) As Double
        Dim wjRES(MyNds) As Double
        Dim QL_D(MyNds) As Double
        Dim QL_R(MyNds) As Double
        Dim FSrot As Double
        Dim FSrot1 As Double
        Dim FSratio As Double
        Dim i_BOT As Integer = Find_iAtEL(MyW, ST.WallBottomActive)
        Dim i As Integer
        Dim ii As Integer
        Dim tempMdrive As Double
        Dim tempMres As Double

        ' Calc Loading Side at support of interest
        If DR_Side = -1 Then
            ' The driving side takes its own pressures. The resisting side is the opposite one:
            ' My_Side = 1 here and -1 in the other branch.
            Place_SidePres(MyN, MyW, wi, wj, Elpass, DR_Side, DR_Side, WaterFDR, WaterFRES, UseNetWaterMethodB)
            Place_SidePresRES(MyN, MyW, wiRES, wjRES, Elpass, 1, DR_Side, WaterFDR, WaterFRES, UseNetWaterMethodB)


            'For calculation of an overturn shall consider P-active, P-passive and other soil pressures (WaterN for example) that can cause an overtutning of the wall.  
            'Stabilization forces in vertical direction like P max Res (because inclined elements in this case and it also influences EV-force), inclined walls and 
            'composite friction shall be ignored when checking the wall for an overturn. (7.3.2.4. RS and EUR 7 part 2 )

            'Assign positive and negative portions of support against sliding(QL) to QL_D() and QL_R()
            For ii = 0 To i_BOT
                ' With the left side driving, positive support loads count as driving and negative
                ' ones as resisting; the other branch swaps them. Each moment is then taken as an
                ' absolute value, so the sign convention of Mbot_about_iTOE does not affect the
                ' ratio.
                QL_D(ii) = Math.Max(QL(ii), 0.0#)
                QL_R(ii) = Math.Min(QL(ii), 0.0#)
            Next
            FSrot = Mbot_about_iTOE(i_SP, i_BOT, MyW, QL_D, wi, wj, 0, -1)
            FSrot = Abs(FSrot)

            FSrot1 = Mbot_about_iTOE(i_SP, i_BOT, MyW, QL_R, wiRES, wjRES, 0, 1)
            FSrot1 = Abs(FSrot1)
        Else
            Place_SidePres(MyN, MyW, wi, wj, Elpass, DR_Side, DR_Side, WaterFDR, WaterFRES, UseNetWaterMethodB)
            Place_SidePresRES(MyN, MyW, wiRES, wjRES, Elpass, -1, DR_Side, WaterFDR, WaterFRES, UseNetWaterMethodB)

            For ii = 0 To i_BOT
                QL_D(ii) = Math.Max(QL(ii), 0.0#)
                QL_R(ii) = Math.Min(QL(ii), 0.0#)
            Next

            FSrot = Mbot_about_iTOE(i_SP, i_BOT, MyW, QL_R, wi, wj, 0, 1)
            FSrot = Abs(FSrot)

            FSrot1 = Mbot_about_iTOE(i_SP, i_BOT, MyW, QL_D, wiRES, wjRES, 0, -1)
            FSrot1 = Abs(FSrot1)

        End If
        ' If anything in this block throws, the function keeps its default 0. That also skips the
        ' embedment search and leaves ReqToe unchanged.
        Try 'For Driving moment find "worst case" moment from whitepaper methodology
            Mdrive = FSrot + MtopDR
            Mresist = FSrot1
            tempECHO = tempECHO + MySpaceS & "* Calculate wall embedment safety factor based on Driving / Resisting moments" & vbCrLf
            tempECHO = tempECHO + MySpaceS & "* Moments summarized about point (lowest support) at Elevation ELtop = " & Math.Round(MyW.EL(i_SP), 3) & MODprojectInfo.GeneralInfo.UnitL & vbCrLf
            tempECHO = tempECHO + MySpaceS & "*                                       to bottom Elevation ELbottom = " & Math.Round(MyW.EL(i_BOT), 3) & MODprojectInfo.GeneralInfo.UnitL & vbCrLf
            tempECHO = tempECHO + MySpaceS & "*                            Driving moment below pivot point Mdrive = " & Math.Round(FSrot, 3) & MODprojectInfo.GeneralInfo.UnitM & vbCrLf
            tempECHO = tempECHO + MySpaceS & "*                      Resisting moment about pivot point Mresisting = " & Math.Round(FSrot1, 3) & MODprojectInfo.GeneralInfo.UnitM & vbCrLf

            'Calculate FSrotation based on worst case moment from previous step
            If FSrot <> 0.0 Then   'Normal condition, use RATIO METHOD for the wall FS
                ' Mdrive includes MtopDR, so this ratio differs from the search loop below, which
                ' compares the bare moments.
                FS_Toe_MULTI = FSrot1 / Mdrive
                tempECHO = tempECHO + MySpaceS & "*    Moment based wall embedment safety factor FSrotation = Mres/Mdr = " & Math.Round(FS_Toe_MULTI, 3) & vbCrLf
            ElseIf FSrot = 0.0 And FSrot1 <> 0.0 Then  'Driving moment =0.0, don't allow divide by zero, and set FSrotation=1000 so it doesn't become critical
                ' 1000 stands for an unbounded factor, so this stage never governs.
                FS_Toe_MULTI = 1000.0
                tempECHO = tempECHO + MySpaceS & "*    Driving moment is zero set safety factor to 1000 so that this stage does not become critical." & vbCrLf
            Else 'Both are zero
                FS_Toe_MULTI = 1000.0
                tempECHO = tempECHO + MySpaceS & "*    Driving moment is zero and resisting moment is zero. Safety factor cannot be calculated." & vbCrLf
            End If

        Catch ex As Exception
        End Try


        ' A zero or negative factor skips the search, and ReqToe then keeps the caller's value.
        If FS_Toe_MULTI > 0.0 Then 'Only calculate final (higher) toe if the FS > 0.00x

            'Start at Exc depth and move downward until the moment ratio is >= 1.000

            For ii = MyW.iExc(MyN) To i_BOT
                'assign driving vs resisting moments again at new pivot point

                If DR_Side = -1 Then
                    ' This is the same split as above, but with node ii as the pivot. MtopDR is
                    ' not added during the search.
                    FSrot = Mbot_about_iTOE(i_SP, ii, MyW, QL_D, wi, wj, 0, -1)
                    FSrot = Abs(FSrot)

                    FSrot1 = Mbot_about_iTOE(i_SP, ii, MyW, QL_R, wiRES, wjRES, 0, 1)
                    FSrot1 = Abs(FSrot1)
                Else
                    FSrot = Mbot_about_iTOE(i_SP, ii, MyW, QL_R, wi, wj, 0, 1)
                    FSrot = Abs(FSrot)
                    FSrot1 = Mbot_about_iTOE(i_SP, ii, MyW, QL_D, wiRES, wjRES, 0, -1)
                    FSrot1 = Abs(FSrot1)
                End If

                Try
                    If FSrot <> 0.0 Then
                        FSratio = FSrot1 / FSrot
                    ElseIf FSrot = 0.0 And FSrot1 <> 0.0 Then
                        FSratio = 1000.0
                    Else
                        FSratio = 1000.0
                    End If
                Catch ex As Exception
                End Try


                ' If iExc(MyN) is at or above i_SP, the first pass sums nothing and both moments
                ' are 0. FSratio then becomes 1000, and the loop stops at once with ReqToe = 0.
                If FSratio < 1.0 Then
                    Continue For
                Else 'Stop as soon as the ratio reaches 1, set the ReqToe and return the safety factor
                    ' Embedment below the excavation level. For EL(iExc) = -10 and EL(ii) = -14.5
                    ' it is 4.5.
                    ReqToe = MyW.EL(MyW.iExc(MyN)) - MyW.EL(ii)
                    tempECHO = tempECHO + MySpaceS & "* Required wall embedment for FSrotation determined iteratively, at Elevation.FS1 = " & Math.Round(MyW.EL(ii), 3) & MODprojectInfo.GeneralInfo.UnitL & vbCrLf
                    tempECHO = tempECHO + MySpaceS & "*   Where Moment.res = " & Math.Round(FSrot1, 3) & MODprojectInfo.GeneralInfo.UnitM & ">= Moment.drive = " & Math.Round(FSrot, 3) & MODprojectInfo.GeneralInfo.UnitM & vbCrLf
                    Exit Function
                End If
            Next

            ' -1 means no node down to the wall bottom reaches a ratio of 1.
            ReqToe = -1.0 'Didn't find a toe that works
        End If

    End Function
    ''' <summary>
    ''' Builds, for each node, the pressure just above it (wi) and just below it (wj).
    ''' Mbot_about_iTOE reads each segment as wj at its top node and wi at its bottom node. My_Side
    ''' &lt;= 0 fills the left side from the SpL values; any other value fills the right side from
    ''' the SpR values.
    ''' </summary>
    Public Sub Place_SidePres(ByVal MyN As Integer, ByRef MyW As Wall, ByRef wi() As Double, ByRef wj() As Double, ByVal ELpass As Double, ByVal My_Side As Integer, ByVal DR_Side As Integer, ByVal WaterFDR As Double, ByVal WaterFRES As Double, ByVal UseNetWaterPressureMethodB As Boolean)

        'Temporary variables for naming/clarity
        Dim swi As Double
        Dim swj As Double
        Dim swp As Double
        Dim sws As Double
        Dim swpRES As Double
        Dim swsRES As Double
        Dim swsWRES As Double
        Dim i As Integer

        Dim DWL As Double 'Design water level to be used in sliding/overturning
        Dim RWL As Double 'Design water level to be used in sliding/overturning

        i = 0

        ' DWL swaps with DR_Side: it is WaterFDR when DR_Side <= 0 and WaterFRES otherwise. Method
        ' A applies it on the left branch and RWL on the right branch.
        If DR_Side <= 0 Then
            DWL = WaterFDR
            RWL = WaterFRES
        Else
            DWL = WaterFRES
            RWL = WaterFDR
        End If

        Dim WP As Double

        For i = 0 To MyW.Nd

            'Pressure on the backside
            If My_Side <= 0.0 Then
                Select Case MyW.EL(i)
                    Case Is > ELpass
                        swi = MyW.S
                        swj = MyW.S
                        swp = MyW.S
                        sws = MyW.S
                        swpRES = MyW.S
                        swsRES = MyW.S
                        WP = MyW.S
                        swsWRES = MyW.S
                    ' At the node exactly at ELpass, the i factors still take the above-ELpass
                    ' values while the j factors take the below-ELpass ones. This gives a step in
                    ' pressure at that elevation.
                    Case Is = ELpass
                        swi = MyW.S
                        swj = MyW.Sact
                        swp = MyW.S
                        sws = MyW.Spass
                        swpRES = MyW.S
                        swsRES = MyW.Swater
                        WP = MyW.S
                        swsWRES = MyW.Sact
                    Case Is < ELpass
                        swi = MyW.Sact
                        swj = MyW.Sact
                        swp = MyW.Spass
                        sws = MyW.Spass
                        swpRES = MyW.Swater
                        swsRES = MyW.Swater
                        WP = MyW.Sact
                        swsWRES = MyW.Sact
                End Select

                ' Only positive surcharge and seismic values load this side. The other branch
                ' takes the magnitude of the negative parts.
                wi(i) = swi * MyW.SpLI(i).R(MyN) + WP * (Math.Max(MyW.QpresI(i, MyN), 0.0#) + Math.Max(MyW.EQI(i, MyN), 0.0#))
                wj(i) = swj * MyW.SpLJ(i).R(MyN) + swsWRES * (Math.Max(MyW.QpresJ(i, MyN), 0.0#) + Math.Max(MyW.EQJ(i, MyN), 0.0#))

                If UseNetWaterPressureMethodB = False Then 'METHOD A: full active pressure and active and passive water pressure individually on each side - USFOS style
                    wi(i) += swpRES * (DWL * MyW.WpresL(i, MyN))
                    wj(i) += swsRES * (DWL * MyW.WpresL(i, MyN))
                Else 'METHOD B: Active and Passive Dead Loads using submerged unit weights behind the wall 
                    ' Method B uses the net water difference. A net push toward the other side is
                    ' scaled, and net support is dropped. Example: WpresL = 50, WpresR = 30 and
                    ' WaterFDR = 1.2 give 24, while WpresL = 30 and WpresR = 50 give 0.
                    Dim thisWP As Double = (MyW.WpresL(i, MyN) - MyW.WpresR(i, MyN))
                    If DR_Side <= 0 Then 'Driving side has water to consider
                        If thisWP > 0.0 Then 'Driving side wall LOAD from water
                            thisWP = thisWP * WaterFDR
                        ElseIf thisWP < 0.0 Then 'Passive side wall SUPPORT from water
                            thisWP = 0.0# 'Ignore the effect of water support "behind" wall on other side
                        End If
                    Else
                        If thisWP < 0.0 Then 'Passive side wall SUPPORT from water
                            thisWP = 0.0# 'Ignore the effect of water support "behind" wall on other side
                        ElseIf thisWP > 0.0 Then 'Passive side wall SUPPORT from water
                            thisWP = thisWP * WaterFRES
                        End If
                    End If

                    wi(i) += swpRES * (thisWP)
                    wj(i) += swsRES * (thisWP)


                End If


            Else 'For My_Side >0 then this is the Resisting side

                Select Case MyW.EL(i)
                    Case Is > ELpass
                        swi = MyW.S
                        swj = MyW.S
                        swp = MyW.S
                        sws = MyW.S
                        swpRES = MyW.S
                        swsRES = MyW.S
                        WP = MyW.S
                        swsWRES = MyW.S
                    Case Is = ELpass
                        swi = MyW.S
                        swj = MyW.Spass
                        swp = MyW.S
                        sws = MyW.Sact
                        swpRES = MyW.S
                        swsRES = MyW.Swater
                        WP = MyW.S
                        swsWRES = MyW.Sact
                    Case Is < ELpass
                        swi = MyW.Spass
                        swj = MyW.Spass
                        swp = MyW.Sact
                        sws = MyW.Sact
                        swpRES = MyW.Swater
                        swsRES = MyW.Swater
                        WP = MyW.Sact
                        swsWRES = MyW.Sact
                End Select

                ' Right-side earth pressure enters as a magnitude, so the sign stored in SpRI or
                ' SpRJ does not flip the load.
                wi(i) = WP * (Math.Abs(Math.Min(MyW.QpresI(i, MyN), 0.0#)) + Math.Max(-MyW.EQI(i, MyN), 0.0#)) + Math.Abs(MyW.SpRI(i).R(MyN)) * swp
                wj(i) = swsWRES * (Math.Abs(Math.Min(MyW.QpresJ(i, MyN), 0.0#)) + Math.Max(-MyW.EQJ(i, MyN), 0.0#)) + Math.Abs(MyW.SpRJ(i).R(MyN)) * sws

                If UseNetWaterPressureMethodB = False Then 'METHOD A: full active pressure and active and passive water pressure individually on each side
                    wi(i) += swpRES * (RWL * MyW.WpresR(i, MyN))
                    wj(i) += swsRES * (RWL * MyW.WpresR(i, MyN))

                Else 'METHOD B: Active and Passive Dead Loads using submerged unit weights behind the wall 
                    Dim thisWP As Double = (MyW.WpresR(i, MyN) - MyW.WpresL(i, MyN))
                    If DR_Side > 0 Then
                        If thisWP > 0.0 Then 'Driving side wall LOAD from water
                            thisWP = thisWP * WaterFDR
                        ElseIf thisWP < 0.0 Then 'Passive side wall SUPPORT from water
                            thisWP = 0.0# 'Ignore the effect of water support "behind" wall on other side
                        End If
                    Else
                        If thisWP < 0.0 Then 'Passive side wall SUPPORT from water
                            thisWP = 0.0# 'Ignore the effect of water support "behind" wall on other side
                        ElseIf thisWP > 0.0 Then 'Passive side wall SUPPORT from water
                            thisWP = thisWP * WaterFRES
                        End If
                    End If

                    wi(i) += swpRES * (thisWP)
                    wj(i) += swsRES * (thisWP)


                End If

            End If

        Next

    End Sub
    ''' <summary>
    ''' Counterpart of Place_SidePres with the Spass and Sact roles swapped in both branches. No
    ''' seismic terms are added.
    ''' </summary>
    Public Sub Place_SidePresRES(ByVal MyN As Integer, ByRef MyW As Wall, ByRef wi() As Double, ByRef wj() As Double, ByVal ELpass As Double, ByVal My_Side As Integer, ByVal DR_Side As Integer, ByVal WaterFDR As Double, ByVal WaterFRES As Double, ByVal UseNetWaterPressureMethodB As Boolean)

        'Temporary variables for naming/clarity
        Dim swi As Double
        Dim swj As Double
        Dim swp As Double
        Dim sws As Double
        Dim swpRES As Double
        Dim swsRES As Double
        Dim swsWRES As Double
        Dim i As Integer

        Dim DWL As Double 'Design water level to be used in sliding/overturning
        Dim RWL As Double 'Design water level to be used in sliding/overturning

        If DR_Side <= 0 Then
            DWL = WaterFDR
            RWL = WaterFRES
        Else
            DWL = WaterFRES
            RWL = WaterFDR
        End If

        Dim WP As Double

        For i = 0 To MyW.Nd
            'Pressure on the backside
            If My_Side = -1 Then
                Select Case MyW.EL(i)
                    Case Is > ELpass
                        swi = MyW.S
                        swj = MyW.S
                        swp = MyW.S
                        sws = MyW.S
                        swpRES = MyW.S
                        swsRES = MyW.S
                        WP = MyW.S
                        swsWRES = MyW.S
                    Case Is = ELpass
                        swi = MyW.S
                        swj = MyW.Spass
                        swp = MyW.S
                        sws = MyW.Sact
                        swpRES = MyW.S
                        swsRES = MyW.Swater
                        WP = MyW.S
                        swsWRES = MyW.Sact
                    Case Is < ELpass
                        swi = MyW.Spass
                        swj = MyW.Spass
                        swp = MyW.Sact
                        sws = MyW.Sact
                        swpRES = MyW.Swater
                        swsRES = MyW.Swater
                        WP = MyW.Sact
                        swsWRES = MyW.Sact
                End Select

                wi(i) = swi * MyW.SpLI(i).R(MyN) + WP * Math.Max(MyW.QpresI(i, MyN), 0.0#)
                wj(i) = swj * MyW.SpLJ(i).R(MyN) + swsWRES * Math.Max(MyW.QpresJ(i, MyN), 0.0#)

                If UseNetWaterPressureMethodB = False Then 'METHOD A: full active pressure and active and passive water pressure individually on each side - USFOS style
                    wi(i) += swpRES * (DWL * MyW.WpresL(i, MyN))
                    wj(i) += swsRES * (DWL * MyW.WpresL(i, MyN))

                Else 'METHOD B: Active and Passive Dead Loads using submerged unit weights behind the wall 
                    Dim thisWP As Double = (MyW.WpresL(i, MyN) - MyW.WpresR(i, MyN))
                    If DR_Side <= 0 Then 'Driving side has water to consider
                        If thisWP > 0.0 Then 'Driving side wall LOAD from water
                            thisWP = thisWP * WaterFDR
                        ElseIf thisWP < 0.0 Then 'Passive side wall SUPPORT from water
                            thisWP = 0.0# 'Ignore the effect of water support "behind" wall on other side
                        End If

                    Else
                        If thisWP < 0.0 Then 'Passive side wall SUPPORT from water
                            thisWP = 0.0# 'Ignore the effect of water support "behind" wall on other side
                        ElseIf thisWP > 0.0 Then 'Passive side wall SUPPORT from water
                            thisWP = thisWP * WaterFRES
                        End If
                        wi(i) += swpRES * (thisWP)
                        wj(i) += swsRES * (thisWP)

                    End If
                End If


            Else

                Select Case MyW.EL(i)
                    Case Is > ELpass
                        swi = MyW.S
                        swj = MyW.S
                        swp = MyW.S
                        sws = MyW.S
                        swpRES = MyW.S
                        swsRES = MyW.S
                        WP = MyW.S
                        swsWRES = MyW.S
                    Case Is = ELpass
                        swi = MyW.S
                        swj = MyW.Sact
                        swp = MyW.S
                        sws = MyW.Spass
                        swpRES = MyW.S
                        swsRES = MyW.Swater
                        WP = MyW.S
                        swsWRES = MyW.Sact
                    Case Is < ELpass
                        swi = MyW.Sact
                        swj = MyW.Sact
                        swp = MyW.Spass
                        sws = MyW.Spass
                        swpRES = MyW.Swater
                        swsRES = MyW.Swater
                        WP = MyW.Sact
                        swsWRES = MyW.Sact
                End Select

                wi(i) = WP * Math.Abs(Math.Min(MyW.QpresI(i, MyN), 0.0#)) + Math.Abs((MyW.SpRI(i).R(MyN)) * swp)
                wj(i) = swsWRES * Math.Abs(Math.Min(MyW.QpresJ(i, MyN), 0.0#)) + Math.Abs((MyW.SpRJ(i).R(MyN)) * sws)

                If UseNetWaterPressureMethodB = False Then 'METHOD A: full active pressure and active and passive water pressure individually on each side - USFOS style
                    ' Method A here scales the right-side water by RWL, as Place_SidePres
                    ' does.
                    wi(i) += swpRES * (RWL * MyW.WpresR(i, MyN))
                    wj(i) += swsRES * (RWL * MyW.WpresR(i, MyN))

                Else 'METHOD B: Active and Passive Dead Loads using submerged unit weights behind the wall 
                    Dim thisWP As Double = (MyW.WpresR(i, MyN) - MyW.WpresL(i, MyN))
                    If DR_Side > 0 Then 'Driving side has water to consider
                        If thisWP > 0.0 Then 'Driving side wall LOAD from water
                            thisWP = thisWP * WaterFDR
                        ElseIf thisWP < 0.0 Then 'Passive side wall SUPPORT from water
                            thisWP = 0.0# 'Ignore the effect of water support "behind" wall on other side
                        End If

                    Else
                        If thisWP < 0.0 Then 'Passive side wall SUPPORT from water
                            thisWP = 0.0# 'Ignore the effect of water support "behind" wall on other side

                        ElseIf thisWP > 0.0 Then 'Passive side wall SUPPORT from water
                            thisWP = thisWP * WaterFRES
                        End If
                    End If
                    wi(i) += swpRES * (thisWP)
                    wj(i) += swsRES * (thisWP)
                End If

            End If

        Next

    End Sub

    ''' <summary>
    ''' Sums moments about node iSP from the side pressures and point loads between iSP and the
    ''' pivot node i0, starting from Mtop, and returns the negated total. QL(i0) is excluded because
    ''' the loop stops at i0 - 1.
    ''' </summary>
    Public Function Mbot_about_iTOE(ByVal iSP As Integer, ByVal i0 As Integer, ByRef MyW As Wall, ByRef QL() As Double,
                                   ByRef wi() As Double, ByVal wj() As Double, ByVal Mtop As Double, ByVal DR_Side As Integer) As Double
        'DR_Side is not used here
        Dim ii As Integer
        Dim hi As Double

        Dim zi As Double
        Dim ELT As Integer
        Dim ELB As Integer

        ELT = -1
        ELB = wi.GetUpperBound(0) 'This is the absolute deepest elevation of the wall 
        Mbot_about_iTOE = Mtop
        'Loop from the support down to the pivot point


        For ii = iSP To i0 - 1
            hi = MyW.EL(iSP) - MyW.EL(ii) 'Follow the intuitive approach and measure the moment arms of the resistance above the pivot point for driving above
            zi = MyW.EL(ii) - MyW.EL(ii + 1)  'Height of current segment

            ' Each segment is a rectangle wj(ii)·zi acting at hi + zi/2, plus a triangle of the
            ' pressure change acting at hi + 2zi/3. Example: hi = 2, zi = 1, wj = 10 and wi = 16
            ' give 25 + 8 = 33.
            Mbot_about_iTOE = Mbot_about_iTOE + (
                    wj(ii) * zi * (hi + zi / 2) +
                    (wi(ii + 1) - wj(ii)) * zi / 2 * (hi + 2 * zi / 3))
            ' A point load at node ii acts at arm hi, so a load at iSP itself adds nothing.
            Mbot_about_iTOE = Mbot_about_iTOE + (QL(ii) * hi)

        Next
        Mbot_about_iTOE = -Mbot_about_iTOE


    End Function

End Module
