' Builds text commands that change a wall analysis model's soil layer properties between
' construction steps. PAR_GEN_CHANGES walks every layer of a boring and, for each one, calls a
' fixed sequence of per-property builders, appending their output in that order.
' PAR_CHANGE_UNDRAIN is the undrained/drained builder. It emits a command only when a layer's flag
' at step MyN differs from its state at the step before. For step 0, it compares against the
' soil's own default instead.
Imports NORNETO.MODsoils

Partial Module MOD_PARATIE

    ''' <summary>
    ''' Returns the undrained-behaviour change lines for layer nL1 at step MyN. It is indexed as
    ''' IsUND(layer, step). isSIDE picks which side keywords are written. Example: with LayerBaseDes
    ''' "L", layer 3, MyN 2, IsUND(3,1) False, IsUND(3,2) True, isSIDE 0 and MyWname "W1", it yields
    ''' "change L3 u-behavi U W1" and "change L3 d-behavi U W1".
    ''' </summary>
    Function PAR_CHANGE_UNDRAIN(ByRef IsCL() As Boolean, ByRef MyB As ModBorings.Boring, ByRef IsUND(,) As Boolean, ByVal MyN As Integer, ByVal nL1 As Integer, ByVal isSIDE As Integer, ByRef MySoils() As Soil, ByRef MyWname As String, ByRef LayerBaseDes As String) As String
        Dim backS, tempS, CHANG_S As String
        Dim A As Integer
        ' When no name is given, CHANG_S stays empty, so each line ends right after the U/D value
        ' with no trailing space.
        If MyWname <> "" Then CHANG_S = Space(1) & MyWname
        A = nL1
        ' Layers not flagged in IsCL produce nothing, whatever their undrained flags say.
        If IsCL(A) Then
            '----------cl--------
            If MyN > 0 Then '«««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««« CONCRETO
                ' A line is written only on a transition between consecutive steps, so a layer
                ' that stays undrained over several steps yields one command, at the step where it
                ' first became undrained.
                If Not CBool(IsUND(A, MyN - 1) = IsUND(A, MyN)) Then
                    Dim UD_VAL As String
                    If CBool(IsUND(A, MyN)) Then
                        UD_VAL = "U"
                    Else
                        UD_VAL = "D"
                    End If
                    ' -1 writes only the u-behavi keyword, 1 only d-behavi, and 0 both. Any other
                    ' value writes nothing.
                    Select Case isSIDE
                        Case -1
                            tempS = tempS & "change " & LayerBaseDes & A & " u-behavi " & UD_VAL & CHANG_S & vbCrLf
                        Case 0
                            tempS = tempS & "change " & LayerBaseDes & A & " u-behavi " & UD_VAL & CHANG_S & vbCrLf
                            tempS = tempS & "change " & LayerBaseDes & A & " d-behavi " & UD_VAL & CHANG_S & vbCrLf
                        Case 1
                            tempS = tempS & "change " & LayerBaseDes & A & " d-behavi " & UD_VAL & CHANG_S & vbCrLf
                    End Select
                End If
            ElseIf MyN = 0 Then '«««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««« ACCIAIO BASE LIMIT
                ' At step 0 there is no earlier step, so the flag is compared with the IsUndrained
                ' default of the soil that MyB.Layers maps this layer to. Negative MyN falls
                ' through both branches and yields nothing.
                If Not CBool(MySoils(MyB.Layers(A)).IsUndrained = IsUND(A, MyN)) Then
                    Dim UD_VAL As String
                    If CBool(IsUND(A, MyN)) Then
                        UD_VAL = "U"
                    Else
                        UD_VAL = "D"
                    End If
                    Select Case isSIDE
                        Case -1
                            tempS = tempS & "change " & LayerBaseDes & A & " u-behavi " & UD_VAL & CHANG_S & vbCrLf
                        Case 0
                            tempS = tempS & "change " & LayerBaseDes & A & " u-behavi " & UD_VAL & CHANG_S & vbCrLf
                            tempS = tempS & "change " & LayerBaseDes & A & " d-behavi " & UD_VAL & CHANG_S & vbCrLf
                        Case 1
                            tempS = tempS & "change " & LayerBaseDes & A & " d-behavi " & UD_VAL & CHANG_S & vbCrLf
                    End Select
                End If
            End If

        End If
        ' With no lines built, backS is returned unassigned. Callers test the result against "",
        ' which VB treats as equal to an unassigned string.
        If tempS <> "" Then backS = tempS
        Return backS
    End Function
    Function PAR_GEN_CHANGES(ByRef MyN As Integer, ByRef IsCL() As Boolean, ByRef IsUND(,) As Boolean, ByRef MyB As ModBorings.Boring, ByRef MyFRU(,) As Double, ByRef MyFRD(,) As Double, ByRef MyFRB() As Double, ByRef MyCU(,) As Double, ByRef MyCD(,) As Double, ByRef MyCB() As Double, ByRef MySUB() As Double, ByRef MySUU(,) As Double, ByRef MySUD(,) As Double, ByRef MySoils() As Soil, ByRef MyKAD(,) As Double, ByRef MyKAB() As Double, ByRef MyKAU(,) As Double, ByRef MyKPB() As Double, ByRef MyKPD(,) As Double, ByRef MyKPU(,) As Double, ByRef tempSpace As String, ByRef MyWname As String, ByRef MyKAcvD(,) As Double, ByRef MyKAcvB() As Double, ByRef MyKAcvU(,) As Double, ByRef MyKPcvD(,) As Double, ByRef MyKPcvB() As Double, ByRef MyKPcvU(,) As Double, ByRef MyKApkD(,) As Double, ByRef MyKApkB() As Double, ByRef MyKApkU(,) As Double, ByRef MyKPpkD(,) As Double, ByRef MyKPpkB() As Double, ByRef MyKPpkU(,) As Double, ByRef LayerBaseDes As String) As String

        Dim tempS As String
        Dim A As Integer
        ' Layers are numbered from 1 to Nlayers. The same number indexes IsCL and the first
        ' dimension of every per-layer array passed down.
        For A = 1 To MyB.Nlayers
            Dim RIS As String
            '......UNDRAIN
            RIS = PAR_CHANGE_UNDRAIN(IsCL, MyB, IsUND, MyN, A, 0, MySoils, MyWname, LayerBaseDes)
            If Not RIS = "" Then tempS = tempS & RIS

            '......friction
            RIS = PAR_CHANGE_FRICTION(IsCL, MyB, MyFRU, MyFRD, MyFRB, MyN, A, 0, tempSpace, MyWname, LayerBaseDes)
            If Not RIS = "" Then tempS = tempS & RIS

            '......COHESION
            RIS = PAR_CHANGE_COHE(IsCL, MyB, MyCU, MyCD, MyCB, MyN, A, 0, tempSpace, MyWname, LayerBaseDes)
            If Not RIS = "" Then tempS = tempS & RIS

            '......SU
            RIS = PAR_CHANGE_SU(IsCL, MyB, MySUU, MySUD, MySUB, MyN, A, 0, tempSpace, MyWname, LayerBaseDes)
            If Not RIS = "" Then tempS = tempS & RIS

            '......Ka
            RIS = PAR_CHANGE_Ka(IsCL, MyB, MyKAU, MyKAD, MyKAB, MyN, A, 0, tempSpace, MyWname, LayerBaseDes)
            If Not RIS = "" Then tempS = tempS & RIS

            '......Kp
            RIS = PAR_CHANGE_Kp(IsCL, MyB, MyKPU, MyKPD, MyKPB, MyN, A, 0, tempSpace, MyWname, LayerBaseDes)
            If Not RIS = "" Then tempS = tempS & RIS

            '......Ka Collasso
            RIS = PAR_CHANGE_KaCV(IsCL, MyB, MyKAcvU, MyKAcvD, MyKAcvB, MyN, A, 0, tempSpace, MyWname, LayerBaseDes)
            If Not RIS = "" Then tempS = tempS & RIS

            '......Kp Collasso
            RIS = PAR_CHANGE_KpCV(IsCL, MyB, MyKPcvU, MyKPcvD, MyKPcvB, MyN, A, 0, tempSpace, MyWname, LayerBaseDes)
            If Not RIS = "" Then tempS = tempS & RIS

            '......Ka Peak 
            RIS = PAR_CHANGE_KaPEAK(IsCL, MyB, MyKApkU, MyKApkD, MyKApkB, MyN, A, 0, tempSpace, MyWname, LayerBaseDes)
            If Not RIS = "" Then tempS = tempS & RIS

            '......Kp PEAK 
            RIS = PAR_CHANGE_KpPEAK(IsCL, MyB, MyKPpkU, MyKPpkD, MyKPpkB, MyN, A, 0, tempSpace, MyWname, LayerBaseDes)
            If Not RIS = "" Then tempS = tempS & RIS
        Next A

        ' Returns an explicit empty string when no layer changed at this step, rather than an
        ' unassigned value.
        If tempS <> "" Then
            Return tempS
        End If

        Return ""

    End Function

End Module
