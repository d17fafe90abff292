' These functions build plain-text command lines for a staged calculation input. Most of them
' check one soil parameter for one layer at one stage: undrained strength, or the kp, ka, kpcv,
' kacv, kppeak and kapeak coefficients, on the u side, the d side or both. A "change" line is
' written only when the value differs from the previous stage, or from a base value at stage 0.
' The IsCL flag of the layer decides which group writes anything: the SU, CV and PEAK functions
' need True, while Kp and Ka need False. PAR_ADD_WOOD and PAR_ADD_STRIP each format a single fixed
' record line.
Imports System.Math
Imports DeepExCloud.MOD_FONDAZIONI
Imports NORNETO.Modbinder
Imports NORNETO.ModBorings.Boring
Imports NORNETO.ModMain
Imports NORNETO.MODsheets
Imports NORNETO.MOD_PARATIE_CURVE
Imports CBIOS4NET.CBIProfile

Partial Module MOD_PARATIE


    ''' <summary>
    ''' For layer nL1 at stage MyN, returns the u-SU and d-SU lines for strength values that
    ''' changed, or Nothing when none changed or when IsCL(nL1) is False. MySUU and MySUD are
    ''' indexed by (layer, stage) and MySUB by layer alone. nL1 must be a valid index into all of
    ''' them and into IsCL.
    ''' </summary>
    Function PAR_CHANGE_SU(ByRef IsCL() As Boolean, ByRef MyB As Boring, ByRef MySUU(,) As Double, ByRef MySUD(,) As Double, ByRef MySUB() As Double, ByVal MyN As Integer, ByVal nL1 As Integer, ByVal isSIDE As Integer, ByRef tempSpace As String, ByRef MyWname As String, ByRef LayerBaseDes As String) As String
        Dim RES As String
        Dim LL As String
        Dim USER_LINE As String
        Dim SU As String = ""
        ' When MyWname is empty, USER_LINE stays Nothing, which concatenates as an empty string,
        ' so the line ends right after the value. Otherwise the name follows after one space.
        If MyWname <> "" Then
            USER_LINE = " " & MyWname
        End If
        Dim iL As Integer
        iL = nL1
        ' Strength lines are written only for layers flagged True. PAR_CHANGE_Kp and PAR_CHANGE_Ka
        ' handle the False layers, so for a given layer the two groups never both write output.
        If IsCL(iL) = True Then
            ' isSIDE picks the side. -1 checks only the u arrays, 1 checks only the d arrays, and
            ' 0 checks both, with the u line first. Any other value matches no Case, so nothing is
            ' written.
            Select Case isSIDE
                Case -1
                    ' Stage 0 has no earlier column, so the base value MySUB(iL) serves as the
                    ' reference. From stage 1 on, the comparison is against column MyN - 1, which
                    ' needs MyN >= 1 to stay in range.
                    If MyN = 0 Then
                        If MySUB(iL) <> MySUU(iL, MyN) Then
                            ' Assigning the Double to a String converts it with the current
                            ' culture and no rounding. The coefficient functions below round to 4
                            ' decimals first.
                            SU = MySUU(iL, MyN)
                            ' Example: with tempSpace of two spaces, LayerBaseDes "L", iL 3, value
                            ' 45 and MyWname "W1", this appends "  change L3 u-SU 45 W1" followed
                            ' by CRLF.
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " u-SU " & SU & USER_LINE & vbCrLf
                        End If
                    Else
                        If MySUU(iL, MyN) <> MySUU(iL, MyN - 1) Then
                            SU = MySUU(iL, MyN)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " u-SU " & SU & USER_LINE & vbCrLf
                        End If
                    End If
                Case 0
                    If MyN = 0 Then
                        If MySUB(iL) <> MySUU(iL, MyN) Then
                            SU = MySUU(iL, MyN)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " u-SU " & SU & USER_LINE & vbCrLf
                        End If
                    Else
                        If MySUU(iL, MyN) <> MySUU(iL, MyN - 1) Then
                            SU = MySUU(iL, MyN)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " u-SU " & SU & USER_LINE & vbCrLf
                        End If
                    End If
                    ' In the both-sides case the d check does not depend on the u check, so one
                    ' stage can produce zero, one or two lines for the same layer.
                    If MyN = 0 Then
                        If MySUB(iL) <> MySUD(iL, MyN) Then
                            SU = MySUD(iL, MyN)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " d-SU " & SU & USER_LINE & vbCrLf
                        End If
                    Else
                        If MySUD(iL, MyN) <> MySUD(iL, MyN - 1) Then
                            SU = MySUD(iL, MyN)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " d-SU " & SU & USER_LINE & vbCrLf
                        End If
                    End If
                Case 1
                    If MyN = 0 Then
                        If MySUB(iL) <> MySUD(iL, MyN) Then
                            SU = MySUD(iL, MyN)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " d-SU " & SU & USER_LINE & vbCrLf
                        End If
                    Else
                        If MySUD(iL, MyN) <> MySUD(iL, MyN - 1) Then
                            SU = MySUD(iL, MyN)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " d-SU " & SU & USER_LINE & vbCrLf
                        End If
                    End If
            End Select
        End If
        ' In VB, Nothing compares equal to "", so an untouched RES fails this test. LL then stays
        ' unassigned and the function returns Nothing, which callers that concatenate the result
        ' see as empty text.
        If RES <> "" Then LL = RES
        PAR_CHANGE_SU = LL
    End Function
    ''' <summary>
    ''' Uses the same comparison scheme as PAR_CHANGE_SU on the kp arrays MyKPU and MyKPD against
    ''' the base MyKPB. It runs only for layers whose IsCL flag is False and writes the keys u-kp
    ''' and d-kp.
    ''' </summary>
    Function PAR_CHANGE_Kp(ByRef IsCL() As Boolean, ByRef MyB As Boring, ByRef MyKPU(,) As Double, ByRef MyKPD(,) As Double, ByRef MyKPB() As Double, ByVal MyN As Integer, ByVal nL1 As Integer, ByVal isSIDE As Integer, ByRef tempSpace As String, ByRef MyWname As String, ByRef LayerBaseDes As String) As String
        Dim RES As String
        Dim LL As String
        Dim USER_LINE As String
        If MyWname <> "" Then
            USER_LINE = " " & MyWname
        End If

        Dim iL As Integer
        iL = nL1
        Dim kpu As String = ""
        Dim kpd As String = ""
        ' This is the reverse of the strength gate: a True flag skips all checks, and the empty
        ' Else leads to a Nothing result.
        If IsCL(iL) = False Then
            Select Case isSIDE
                Case -1
                    If MyN = 0 Then
                        ' The comparison is exact on the raw Doubles, but the printed value is
                        ' rounded. A change smaller than 0.00005 therefore still writes a line,
                        ' and its printed number can equal the previous one.
                        If MyKPB(iL) <> MyKPU(iL, MyN) Then
                            ' The value is rounded to 4 decimals with the default to-even midpoint
                            ' mode, then converted to String implicitly. For example, 0.333333
                            ' becomes "0.3333", and 2.5 stays "2.5" because trailing zeros are not
                            ' added.
                            kpu = Math.Round(MyKPU(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " u-kp " & kpu & USER_LINE & vbCrLf
                        End If
                    Else
                        If MyKPU(iL, MyN) <> MyKPU(iL, MyN - 1) Then
                            kpu = Math.Round(MyKPU(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " u-kp " & kpu & USER_LINE & vbCrLf
                        End If
                    End If
                ' With isSIDE 0, the u check always runs before the d check, so the u-kp line
                ' comes before the d-kp line in the returned text.
                Case 0
                    If MyN = 0 Then
                        If MyKPB(iL) <> MyKPU(iL, MyN) Then
                            kpu = Math.Round(MyKPU(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " u-kp " & kpu & USER_LINE & vbCrLf
                        End If
                    Else
                        If MyKPU(iL, MyN) <> MyKPU(iL, MyN - 1) Then
                            kpu = Math.Round(MyKPU(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " u-kp " & kpu & USER_LINE & vbCrLf
                        End If
                    End If
                    ' At stage 0 the d side is compared against the same single base MyKPB(iL)
                    ' used for the u side. There is no separate base per side.
                    If MyN = 0 Then
                        If MyKPB(iL) <> MyKPD(iL, MyN) Then
                            kpd = Math.Round(MyKPD(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " d-kp " & kpd & USER_LINE & vbCrLf
                        End If
                    Else
                        If MyKPD(iL, MyN) <> MyKPD(iL, MyN - 1) Then
                            kpd = Math.Round(MyKPD(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " d-kp " & kpd & USER_LINE & vbCrLf
                        End If
                    End If
                ' isSIDE 1 looks only at the d arrays; the u array is never read.
                Case 1
                    If MyN = 0 Then
                        If MyKPB(iL) <> MyKPD(iL, MyN) Then
                            kpd = Math.Round(MyKPD(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " d-kp " & kpd & USER_LINE & vbCrLf
                        End If
                    Else
                        If MyKPD(iL, MyN) <> MyKPD(iL, MyN - 1) Then
                            kpd = Math.Round(MyKPD(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " d-kp " & kpd & USER_LINE & vbCrLf
                        End If
                    End If
            End Select
        Else
        End If
        ' Follows the same Nothing-when-empty return rule as PAR_CHANGE_SU.
        If RES <> "" Then LL = RES
        PAR_CHANGE_Kp = LL
    End Function

    ''' <summary>
    ''' The ka counterpart of PAR_CHANGE_Kp. It uses the same False-flag gate, the arrays MyKaU,
    ''' MyKaD and MyKaB, the keys u-ka and d-ka, and 4-decimal rounding.
    ''' </summary>
    Function PAR_CHANGE_Ka(ByRef IsCL() As Boolean, ByRef MyB As Boring, ByRef MyKaU(,) As Double, ByRef MyKaD(,) As Double, ByRef MyKaB() As Double, ByVal MyN As Integer, ByVal nL1 As Integer, ByVal isSIDE As Integer, ByRef tempSpace As String, ByRef MyWname As String, ByRef LayerBaseDes As String) As String
        Dim RES As String
        Dim LL As String
        Dim USER_LINE As String
        If MyWname <> "" Then
            USER_LINE = " " & MyWname
        End If

        Dim iL As Integer
        iL = nL1
        ' One variable serves both sides. It is overwritten just before each append, so a u value
        ' never ends up in a d line.
        Dim ka_coeff As String
        If IsCL(iL) = False Then
            Select Case isSIDE
                Case -1
                    If MyN = 0 Then
                        ' Stage-0 example: with base 0.30 and u value 0.2857143 the values differ,
                        ' giving "... u-ka 0.2857". At stage 1, if the value is still 0.2857143,
                        ' nothing is written for u.
                        If MyKaB(iL) <> MyKaU(iL, MyN) Then
                            ka_coeff = Math.Round(MyKaU(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " u-ka " & ka_coeff & USER_LINE & vbCrLf
                        End If
                    Else
                        If MyKaU(iL, MyN) <> MyKaU(iL, MyN - 1) Then
                            ka_coeff = Math.Round(MyKaU(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " u-ka " & ka_coeff & USER_LINE & vbCrLf
                        End If
                    End If
                Case 0
                    If MyN = 0 Then
                        If MyKaB(iL) <> MyKaU(iL, MyN) Then
                            ka_coeff = Math.Round(MyKaU(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " u-ka " & ka_coeff & USER_LINE & vbCrLf
                        End If
                    Else
                        If MyKaU(iL, MyN) <> MyKaU(iL, MyN - 1) Then
                            ka_coeff = Math.Round(MyKaU(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " u-ka " & ka_coeff & USER_LINE & vbCrLf
                        End If
                    End If
                    If MyN = 0 Then
                        If MyKaB(iL) <> MyKaD(iL, MyN) Then
                            ka_coeff = Math.Round(MyKaD(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " d-ka " & ka_coeff & USER_LINE & vbCrLf
                        End If
                    Else
                        ' From stage 1 on, the d side is compared only with its own previous
                        ' column, never with the u side or the base.
                        If MyKaD(iL, MyN) <> MyKaD(iL, MyN - 1) Then
                            ka_coeff = Math.Round(MyKaD(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " d-ka " & ka_coeff & USER_LINE & vbCrLf
                        End If
                    End If
                Case 1
                    If MyN = 0 Then
                        If MyKaB(iL) <> MyKaD(iL, MyN) Then
                            ka_coeff = Math.Round(MyKaD(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " d-ka " & ka_coeff & USER_LINE & vbCrLf
                        End If
                    Else
                        If MyKaD(iL, MyN) <> MyKaD(iL, MyN - 1) Then
                            ka_coeff = Math.Round(MyKaD(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " d-ka " & ka_coeff & USER_LINE & vbCrLf
                        End If
                    End If
            End Select
        End If
        ' Returns the accumulated lines, or Nothing if no side changed.
        If RES <> "" Then LL = RES
        PAR_CHANGE_Ka = LL
    End Function
    ''' <summary>
    ''' Applies the strength gate (IsCL True) to the kpcv coefficients, writing the keys u-kpcv and
    ''' d-kpcv with values rounded to 4 decimals.
    ''' </summary>
    Function PAR_CHANGE_KpCV(ByRef IsCL() As Boolean, ByRef MyB As Boring, ByRef MyKPcvU(,) As Double, ByRef MyKPcvD(,) As Double, ByRef MyKPcvB() As Double, ByVal MyN As Integer, ByVal nL1 As Integer, ByVal isSIDE As Integer, ByRef tempSpace As String, ByRef MyWname As String, ByRef LayerBaseDes As String) As String
        Dim RES As String
        Dim LL As String
        Dim USER_LINE As String
        If MyWname <> "" Then
            USER_LINE = " " & MyWname
        End If

        Dim iL As Integer
        iL = nL1
        Dim kp_coeff As String
        ' A layer flagged False yields Nothing here, even when its kpcv arrays change between
        ' stages.
        If IsCL(iL) = True Then
            Select Case isSIDE
                Case -1
                    ' The reference is the base MyKPcvB(iL) at stage 0 and column MyN - 1
                    ' otherwise, as in the other functions.
                    If MyN = 0 Then
                        If MyKPcvB(iL) <> MyKPcvU(iL, MyN) Then
                            kp_coeff = Math.Round(MyKPcvU(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " u-kpcv " & kp_coeff & USER_LINE & vbCrLf
                        End If
                    Else
                        If MyKPcvU(iL, MyN) <> MyKPcvU(iL, MyN - 1) Then
                            kp_coeff = Math.Round(MyKPcvU(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " u-kpcv " & kp_coeff & USER_LINE & vbCrLf
                        End If
                    End If
                Case 0
                    If MyN = 0 Then
                        If MyKPcvB(iL) <> MyKPcvU(iL, MyN) Then
                            kp_coeff = Math.Round(MyKPcvU(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " u-kpcv " & kp_coeff & USER_LINE & vbCrLf
                        End If
                    Else
                        If MyKPcvU(iL, MyN) <> MyKPcvU(iL, MyN - 1) Then
                            kp_coeff = Math.Round(MyKPcvU(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " u-kpcv " & kp_coeff & USER_LINE & vbCrLf
                        End If
                    End If
                    ' The d-side check runs after the u-side check for isSIDE 0, so the output
                    ' order is u-kpcv then d-kpcv.
                    If MyN = 0 Then
                        If MyKPcvB(iL) <> MyKPcvD(iL, MyN) Then
                            kp_coeff = Math.Round(MyKPcvD(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " d-kpcv " & kp_coeff & USER_LINE & vbCrLf
                        End If
                    Else
                        If MyKPcvD(iL, MyN) <> MyKPcvD(iL, MyN - 1) Then
                            kp_coeff = Math.Round(MyKPcvD(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " d-kpcv " & kp_coeff & USER_LINE & vbCrLf
                        End If
                    End If
                Case 1
                    If MyN = 0 Then
                        If MyKPcvB(iL) <> MyKPcvD(iL, MyN) Then
                            kp_coeff = Math.Round(MyKPcvD(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " d-kpcv " & kp_coeff & USER_LINE & vbCrLf
                        End If
                    Else
                        If MyKPcvD(iL, MyN) <> MyKPcvD(iL, MyN - 1) Then
                            kp_coeff = Math.Round(MyKPcvD(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " d-kpcv " & kp_coeff & USER_LINE & vbCrLf
                        End If
                    End If
            End Select
        Else
        End If
        ' An empty result comes back as Nothing rather than "".
        If RES <> "" Then LL = RES
        PAR_CHANGE_KpCV = LL
    End Function
    ''' <summary>
    ''' The kacv version of PAR_CHANGE_KpCV, gated on IsCL True and using the arrays MyKAcvU,
    ''' MyKAcvD and MyKAcvB.
    ''' </summary>
    Function PAR_CHANGE_KaCV(ByRef IsCL() As Boolean, ByRef MyB As Boring, ByRef MyKAcvU(,) As Double, ByRef MyKAcvD(,) As Double, ByRef MyKAcvB() As Double, ByVal MyN As Integer, ByVal nL1 As Integer, ByVal isSIDE As Integer, ByRef tempSpace As String, ByRef MyWname As String, ByRef LayerBaseDes As String) As String
        Dim RES As String
        Dim LL As String
        Dim USER_LINE As String
        If MyWname <> "" Then
            USER_LINE = " " & MyWname
        End If

        Dim iL As Integer
        iL = nL1
        Dim ka_coeff As String
        ' Only True-flagged layers are examined, so callers can call every coefficient function
        ' for each layer and rely on the flag to mute the ones that do not apply.
        If IsCL(iL) = True Then
            Select Case isSIDE
                Case -1
                    If MyN = 0 Then
                        ' Example: base 0.25 and stage-0 u value 0.25 give no line, while 0.2499
                        ' gives "... u-kacv 0.2499".
                        If MyKAcvB(iL) <> MyKAcvU(iL, MyN) Then
                            ka_coeff = Math.Round(MyKAcvU(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " u-kacv " & ka_coeff & USER_LINE & vbCrLf
                        End If
                    Else
                        If MyKAcvU(iL, MyN) <> MyKAcvU(iL, MyN - 1) Then
                            ka_coeff = Math.Round(MyKAcvU(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " u-kacv " & ka_coeff & USER_LINE & vbCrLf
                        End If
                    End If
                Case 0
                    If MyN = 0 Then
                        If MyKAcvB(iL) <> MyKAcvU(iL, MyN) Then
                            ka_coeff = Math.Round(MyKAcvU(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " u-kacv " & ka_coeff & USER_LINE & vbCrLf
                        End If
                    Else
                        If MyKAcvU(iL, MyN) <> MyKAcvU(iL, MyN - 1) Then
                            ka_coeff = Math.Round(MyKAcvU(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " u-kacv " & ka_coeff & USER_LINE & vbCrLf
                        End If
                    End If
                    ' The d side at stage 0 uses the same base as the u side.
                    If MyN = 0 Then
                        If MyKAcvB(iL) <> MyKAcvD(iL, MyN) Then
                            ka_coeff = Math.Round(MyKAcvD(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " d-kacv " & ka_coeff & USER_LINE & vbCrLf
                        End If
                    Else
                        If MyKAcvD(iL, MyN) <> MyKAcvD(iL, MyN - 1) Then
                            ka_coeff = Math.Round(MyKAcvD(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " d-kacv " & ka_coeff & USER_LINE & vbCrLf
                        End If
                    End If
                Case 1
                    If MyN = 0 Then
                        If MyKAcvB(iL) <> MyKAcvD(iL, MyN) Then
                            ka_coeff = Math.Round(MyKAcvD(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " d-kacv " & ka_coeff & USER_LINE & vbCrLf
                        End If
                    Else
                        If MyKAcvD(iL, MyN) <> MyKAcvD(iL, MyN - 1) Then
                            ka_coeff = Math.Round(MyKAcvD(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " d-kacv " & ka_coeff & USER_LINE & vbCrLf
                        End If
                    End If
            End Select
        Else
        End If
        ' Returns the collected lines, or Nothing.
        If RES <> "" Then LL = RES
        PAR_CHANGE_KaCV = LL
    End Function
    ''' <summary>
    ''' The kppeak version of the scheme: IsCL True gate, arrays MyKPpkU, MyKPpkD and MyKPpkB, keys
    ''' u-kppeak and d-kppeak, and 4-decimal rounding.
    ''' </summary>
    Function PAR_CHANGE_KpPEAK(ByRef IsCL() As Boolean, ByRef MyB As Boring, ByRef MyKPpkU(,) As Double, ByRef MyKPpkD(,) As Double, ByRef MyKPpkB() As Double, ByVal MyN As Integer, ByVal nL1 As Integer, ByVal isSIDE As Integer, ByRef tempSpace As String, ByRef MyWname As String, ByRef LayerBaseDes As String) As String
        Dim RES As String
        Dim LL As String
        Dim USER_LINE As String
        If MyWname <> "" Then
            USER_LINE = " " & MyWname
        End If

        Dim iL As Integer
        iL = nL1
        Dim kp_coeff As String
        If IsCL(iL) = True Then
            Select Case isSIDE
                Case -1
                    ' Stage 0 compares against the base, and later stages compare against the
                    ' previous column, so a value that stays constant after its first change
                    ' writes a line only once.
                    If MyN = 0 Then
                        If MyKPpkB(iL) <> MyKPpkU(iL, MyN) Then
                            kp_coeff = Math.Round(MyKPpkU(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " u-kppeak " & kp_coeff & USER_LINE & vbCrLf
                        End If
                    Else
                        If MyKPpkU(iL, MyN) <> MyKPpkU(iL, MyN - 1) Then
                            kp_coeff = Math.Round(MyKPpkU(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " u-kppeak " & kp_coeff & USER_LINE & vbCrLf
                        End If
                    End If
                Case 0
                    If MyN = 0 Then
                        If MyKPpkB(iL) <> MyKPpkU(iL, MyN) Then
                            kp_coeff = Math.Round(MyKPpkU(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " u-kppeak " & kp_coeff & USER_LINE & vbCrLf
                        End If
                    Else
                        If MyKPpkU(iL, MyN) <> MyKPpkU(iL, MyN - 1) Then
                            kp_coeff = Math.Round(MyKPpkU(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " u-kppeak " & kp_coeff & USER_LINE & vbCrLf
                        End If
                    End If
                    ' With isSIDE 0 both sides are checked separately, and the u line comes first.
                    If MyN = 0 Then
                        If MyKPpkB(iL) <> MyKPpkD(iL, MyN) Then
                            kp_coeff = Math.Round(MyKPpkD(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " d-kppeak " & kp_coeff & USER_LINE & vbCrLf
                        End If
                    Else
                        If MyKPpkD(iL, MyN) <> MyKPpkD(iL, MyN - 1) Then
                            kp_coeff = Math.Round(MyKPpkD(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " d-kppeak " & kp_coeff & USER_LINE & vbCrLf
                        End If
                    End If
                Case 1
                    If MyN = 0 Then
                        If MyKPpkB(iL) <> MyKPpkD(iL, MyN) Then
                            kp_coeff = Math.Round(MyKPpkD(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " d-kppeak " & kp_coeff & USER_LINE & vbCrLf
                        End If
                    Else
                        If MyKPpkD(iL, MyN) <> MyKPpkD(iL, MyN - 1) Then
                            kp_coeff = Math.Round(MyKPpkD(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " d-kppeak " & kp_coeff & USER_LINE & vbCrLf
                        End If
                    End If
            End Select
        Else
        End If
        ' Nothing is returned when no line was built.
        If RES <> "" Then LL = RES
        PAR_CHANGE_KpPEAK = LL
    End Function
    ''' <summary>
    ''' The kapeak version of the scheme, with the IsCL True gate, arrays MyKApkU, MyKApkD and
    ''' MyKApkB, and keys u-kapeak and d-kapeak.
    ''' </summary>
    Function PAR_CHANGE_KaPEAK(ByRef IsCL() As Boolean, ByRef MyB As Boring, ByRef MyKApkU(,) As Double, ByRef MyKApkD(,) As Double, ByRef MyKApkB() As Double, ByVal MyN As Integer, ByVal nL1 As Integer, ByVal isSIDE As Integer, ByRef tempSpace As String, ByRef MyWname As String, ByRef LayerBaseDes As String) As String
        Dim RES As String
        Dim LL As String
        Dim USER_LINE As String
        If MyWname <> "" Then
            USER_LINE = " " & MyWname
        End If

        Dim iL As Integer
        iL = nL1
        Dim ka_coeff As String
        If IsCL(iL) = True Then
            Select Case isSIDE
                Case -1
                    If MyN = 0 Then
                        ' The reference is MyKApkB(iL) at stage 0 and column MyN - 1 afterwards;
                        ' an unchanged value writes nothing.
                        If MyKApkB(iL) <> MyKApkU(iL, MyN) Then
                            ka_coeff = Math.Round(MyKApkU(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " u-kapeak " & ka_coeff & USER_LINE & vbCrLf
                        End If
                    Else
                        If MyKApkU(iL, MyN) <> MyKApkU(iL, MyN - 1) Then
                            ka_coeff = Math.Round(MyKApkU(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " u-kapeak " & ka_coeff & USER_LINE & vbCrLf
                        End If
                    End If
                Case 0
                    If MyN = 0 Then
                        If MyKApkB(iL) <> MyKApkU(iL, MyN) Then
                            ka_coeff = Math.Round(MyKApkU(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " u-kapeak " & ka_coeff & USER_LINE & vbCrLf
                        End If
                    Else
                        If MyKApkU(iL, MyN) <> MyKApkU(iL, MyN - 1) Then
                            ka_coeff = Math.Round(MyKApkU(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " u-kapeak " & ka_coeff & USER_LINE & vbCrLf
                        End If
                    End If
                    ' At stage 0 the d side is compared with the same per-layer base as the u
                    ' side.
                    If MyN = 0 Then
                        If MyKApkB(iL) <> MyKApkD(iL, MyN) Then
                            ka_coeff = Math.Round(MyKApkD(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " d-kapeak " & ka_coeff & USER_LINE & vbCrLf
                        End If
                    Else
                        If MyKApkD(iL, MyN) <> MyKApkD(iL, MyN - 1) Then
                            ka_coeff = Math.Round(MyKApkD(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " d-kapeak " & ka_coeff & USER_LINE & vbCrLf
                        End If
                    End If
                Case 1
                    If MyN = 0 Then
                        If MyKApkB(iL) <> MyKApkD(iL, MyN) Then
                            ka_coeff = Math.Round(MyKApkD(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " d-kapeak " & ka_coeff & USER_LINE & vbCrLf
                        End If
                    Else
                        If MyKApkD(iL, MyN) <> MyKApkD(iL, MyN - 1) Then
                            ka_coeff = Math.Round(MyKApkD(iL, MyN), 4)
                            RES = RES & tempSpace & "change " & LayerBaseDes & iL & " d-kapeak " & ka_coeff & USER_LINE & vbCrLf
                        End If
                    End If
            End Select
        Else
        End If
        ' Follows the same Nothing-when-empty return rule as the other change functions.
        If RES <> "" Then LL = RES
        PAR_CHANGE_KaPEAK = LL
    End Function
    ''' <summary>
    ''' Writes one WOOD line from the EQ fields of the stage, with no leading spacing and no layer
    ''' or name suffix.
    ''' </summary>
    Function PAR_ADD_WOOD(ByRef ST As Stage) As String
        Dim RES As String = ""

        ' The first field is the absolute value of EQ_Ubot and the second the absolute value of
        ' EQ_Utop, so either sign in the stage data prints as positive. For example, EQ_Ubot -0.02
        ' prints as 0.02.
        Dim Utop As String = Math.Abs(ST.EQ_Ubot)
        Dim UBot As String = Math.Abs(ST.EQ_Utop)
        ' The Z fields keep their sign and are not rounded. Their order is EQ_Zbot first, then
        ' EQ_Ztop.
        Dim Ztop As String = ST.EQ_Zbot
        Dim Zbot As String = ST.EQ_Ztop

        ' Each value goes through an implicit Double-to-String conversion, so the current culture
        ' decides the decimal separator.
        RES = "WOOD " & Utop & " " & UBot & " " & Ztop & " " & Zbot & vbCrLf

        PAR_ADD_WOOD = RES
    End Function
    ''' <summary>
    ''' Formats one STRIP line for the named item over the range tStart to tEnd. The numeric fields
    ''' are rounded to 4 decimals.
    ''' </summary>
    Function PAR_ADD_STRIP(ByVal Wname As String, ByVal tStart As Integer, ByVal tEnd As Integer, ByVal DY As Double, ByVal B As Double, ByVal QF As Double, ByVal Zf As Double, ByVal BETA As Double) As String
        Dim RES As String = ""

        ' The field order differs from the parameter order: Zf is written before QF, then BETA.
        ' For example, DY 1.23456, B 2, Zf 0.5, QF 10 and BETA 0 give "STRIP W 1 3 1.2346 2 0.5 10
        ' 0" when tStart is 1 and tEnd is 3.
        RES = RES & "STRIP " & Wname & " " & tStart & " " & tEnd & " " & Math.Round(DY, 4) & " " & Math.Round(B, 4) & " " & Math.Round(Zf, 4) & " " & Math.Round(QF, 4) & " " & Math.Round(BETA, 4) & vbCrLf

        PAR_ADD_STRIP = RES
    End Function
End Module
