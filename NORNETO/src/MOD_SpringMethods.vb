' Implements a piecewise soil spring law for each stage index of a SoilSpring. Spring_R_Linear
' maps a displacement change to a reaction, and Spring_DX_Linear maps a reaction back to a
' displacement. Both depend on kLinP and kLinA for the stage. SetUp_LinearSpring derives these,
' and SetUp_WallLinearSprings applies it to the four spring sets of each node for every stage, so
' it must run before either law is evaluated.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Module MOD_SpringMethods

    ''' <summary>
    ''' The sign of (dx - dX0) relative to dxPOS selects the branch. The same-sign branch moves the
    ''' value from So toward Sp with slope kLinP and interpolates Rm from bA to bP. The opposite
    ''' branch moves the value from So toward Sa with slope kLinA and keeps Rm at bA. Example: So =
    ''' 10, Sp = 30, kLinP = 2, bA = 1, bP = 2, LY = 1 and d = 5 give dxp = 10, a value of 20, Rm =
    ''' 1.5 and a result of 30.
    ''' </summary>
    Public Function Spring_R_Linear(ByRef SP As SoilSpring, ByVal MyN As Integer, ByRef dx As Double, ByRef dxPOS As Integer, ByRef dX0 As Double, ByRef LY As Double, ByRef ReleaseSpring As Boolean) As Double
        Dim Sa As Double, SpLim As Double, Rm As Double, dxp As Double, kp As Double, ka As Double
        Dim d As Double = Math.Abs(dx - dX0)
        ReleaseSpring = False

        ' For an inactive spring, Rm and the function value keep their default of zero, so the
        ' result is 0 and ReleaseSpring stays False.
        If SP.IsActive(MyN) Then
            If ((dx - dX0) / dxPOS) >= 0 Then
                SpLim = SP.Sp(MyN)


                kp = SP.kLinP(MyN)
                dxp = (SpLim - SP.So(MyN)) / kp
                Rm = SP.bA(MyN) + (SP.bP(MyN) - SP.bA(MyN)) * d / dxp
                Rm = Math.Min(Rm, SP.bP(MyN))
                ' ReleaseSpring turns True once d reaches dxp. From there the value is held at Sp.
                If d < dxp Then
                    ReleaseSpring = False
                    Spring_R_Linear = SP.So(MyN) + (SP.Sp(MyN) - SP.So(MyN)) * d / dxp
                Else
                    ReleaseSpring = True
                    Spring_R_Linear = SpLim
                End If
                Spring_R_Linear = Math.Min(Spring_R_Linear, SP.Sp(MyN))

            Else
                Sa = SP.Sa(MyN)
                ka = SP.kLinA(MyN)
                Rm = SP.bA(MyN)
                dxp = Math.Abs(Sa - SP.So(MyN)) / ka
                Dim dxa As Double = 1
                ' On this side the value falls at rate kLinA from So. It is held at Sa, with
                ' ReleaseSpring True, once d reaches dxp.
                If d < dxp Then
                    Spring_R_Linear = SP.So(MyN) - (SP.So(MyN) - SP.Sa(MyN)) * d / dxp
                Else
                    ReleaseSpring = True
                    Spring_R_Linear = Sa
                End If
                Spring_R_Linear = Math.Max(Spring_R_Linear, SP.Sa(MyN))
            End If
        End If
        Spring_R_Linear = Spring_R_Linear * Rm * LY


    End Function

    ''' <summary>
    ''' Inverts Spring_R_Linear for the same spring and stage. Every clamped case leaves dX at 0, so
    ''' those cases return dX0 unchanged. RPOS only fixes the sign of R, and dxPOS gives the
    ''' returned displacement its direction.
    ''' </summary>
    Public Function Spring_DX_Linear(ByRef SP As SoilSpring, ByVal MyN As Integer, ByRef R As Double, ByRef dxPOS As Integer, ByRef RPOS As Integer, ByRef dX0 As Double, ByRef LY As Double, ByRef ReleaseSpring As Boolean) As Double
        Dim dX As Double, dxp As Double, Rp As Double, Ra As Double, mPRA As Double, Rpm As Double, Rp0 As Double
        Dim RA0 As Double, Rm As Double

        ReleaseSpring = False
        ' RA0, Rp0 and Rpm are the reactions Spring_R_Linear gives at the Sa limit, at zero
        ' displacement and at the Sp limit. Together they bound the three branches below.
        RA0 = SP.Sa(MyN) * LY * SP.bA(MyN)
        Rp0 = SP.So(MyN) * LY * SP.bA(MyN)
        Rpm = SP.Sp(MyN) * LY * SP.bP(MyN)
        If SP.IsActive(MyN) Then
            If RPOS >= 0 Then
                Rm = R
            Else
                Rm = -R
            End If
            If Rm < RA0 Then
                Rm = RA0
                ReleaseSpring = True
            ElseIf Rm >= RA0 And Rm < Rp0 Then
                ' Inverts the linear side, where the value equals So - kLinA * d. The result is
                ' negative whenever Rm lies below Rp0.
                dX = -(SP.So(MyN) - Rm / (LY * SP.bA(MyN))) / SP.kLinA(MyN)

            ElseIf Rm >= Rp0 And Rm <= Rpm Then
                dxp = (SP.Sp(MyN) - SP.So(MyN)) / SP.kLinP(MyN)

                Dim D0 As Double, dx1 As Double, dx2 As Double
                Dim rootOK As Boolean = False
                Dim RC As Double
                ' On the Sp side both the value and Rm grow linearly in d, so R / LY is quadratic
                ' in d. Multiplying by dxp squared gives RC d² + BB d + aa = 0. Using the example
                ' above with R = 30: RC = 20, BB = 300, aa = -2000, with roots 5 and -20.
                RC = (SP.Sp(MyN) - SP.So(MyN)) * (SP.bP(MyN) - SP.bA(MyN))
                Dim BB As Double
                BB = dxp * (SP.So(MyN) * (SP.bP(MyN) - SP.bA(MyN)) + (SP.Sp(MyN) - SP.So(MyN)) * SP.bA(MyN))
                Dim aa As Double
                aa = dxp * dxp * (SP.So(MyN) * SP.bA(MyN) - Rm / LY)
                rootOK = Solve_Quadratic(dx1, dx2, RC, BB, aa)
                If rootOK Then
                    ' The larger root is kept, which in the example is 5. If Solve_Quadratic
                    ' reports no root, dX stays 0.
                    dX = Math.Max(dx1, dx2)
                End If

            ElseIf Rm >= Rpm Then
                Rm = Rpm
                ReleaseSpring = True
            End If
        End If
        Spring_DX_Linear = dX0 + dX * dxPOS

    End Function


    ''' <summary>
    ''' With mAP = 1 every kLinA equals its kLinP. The stage count u is read from SpLJ(0), so all
    ''' four spring sets of every node must have at least that many stages.
    ''' </summary>
    Public Sub SetUp_WallLinearSprings(ByRef myW As Wall, ByVal myN As Integer, ByVal UseZeroStage As Boolean)
        Dim i As Integer, j As Integer, m As Integer, u As Integer
        Dim mAP As Double
        mAP = 1

        m = myW.Nd
        u = myW.SpLJ(0).So.GetUpperBound(0)
        Dim DXCONVERT As Double
        DXCONVERT = 12

        For j = 0 To u
            For i = 0 To m
                Call SetUp_LinearSpring(myW.SpLI(i), j, UseZeroStage, mAP, DXCONVERT)
                Call SetUp_LinearSpring(myW.SpLJ(i), j, UseZeroStage, mAP, DXCONVERT)
                Call SetUp_LinearSpring(myW.SpRI(i), j, UseZeroStage, mAP, DXCONVERT)
                Call SetUp_LinearSpring(myW.SpRJ(i), j, UseZeroStage, mAP, DXCONVERT)
            Next i
        Next j


    End Sub

    ''' <summary>
    ''' Sets the stiffness for stage MyN only. With UseZeroStage, the largest Sv over all stages is
    ''' used, and that loop assumes Sv is as long as So.
    ''' </summary>
    Public Sub SetUp_LinearSpring(ByRef SP As SoilSpring, ByVal MyN As Integer, ByVal UseZeroStage As Boolean, ByVal mAP As Double, ByVal DXCONVERT As Double)
        Dim SV_MAX As Double, i As Integer, u As Integer
        Dim DXP As Double

        u = SP.So.GetUpperBound(0)

        If UseZeroStage Then
            SV_MAX = SP.Sv(0)
            For i = 0 To u
                SV_MAX = Math.Max(SV_MAX, SP.Sv(i))
            Next i
        Else
            SV_MAX = SP.Sv(MyN)
        End If

        ' Example: SV_MAX = 100, gT = 20 and fDM7 = 50 give DXP = 5 and kLinP = 250. A gT of zero
        ' yields an infinite or NaN stiffness, since Double division does not throw.
        DXP = SV_MAX / SP.gT

        SP.kLinP(MyN) = SP.fDM7 * DXP


        SP.kLinA(MyN) = SP.kLinP(MyN) * mAP
    End Sub

    Public Sub SolveBeam_SpringLinear(ByRef myW As Wall, ByVal MyN As Integer)
    End Sub

End Module
