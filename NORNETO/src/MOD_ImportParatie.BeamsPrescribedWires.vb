' Parses space-separated text lines into a wall beam, a prescribed-load record and a wire record,
' and copies a parsed beam onto a WallElement. Each Set/get routine walks a late-bound array of
' lines. It passes each line to its matching RET_ helper, which returns the second token as the
' value and writes the first token back as the key. The routine then assigns that value to a
' record field by key. Parse failures inside a helper are swallowed and yield "~". An exception
' raised while a caller assigns or converts a value ends that caller's loop, so the remaining
' lines are not read.
Imports DeepExCloud

Partial Module MOD_ImportParatie
    Public Sub WINPARA_getWINPARABEAM(ByRef AO As Object, ByRef WIN_B As WINPARA_Beam)
        Dim TempIN As String
        Dim i As Integer
        Dim k As Integer
        Dim s As String = " "
        Dim prop As String

        Dim j As Integer
        Dim E1 As Double = 0
        Dim nu As Double = 0
        Dim gam As Double = 0
        Dim Area As Double = 1
        Dim Inertia As Double = 1
        Dim A As Double = 0
        Try

            ' AO is late-bound, so it must be an array whose elements support ToString;
            ' GetUpperBound(0) gives the last index.
            k = AO.getUpperbound(0)


            For i = 0 To k
                TempIN = TempIN & AO(i).ToString & vbCrLf
            Next

            For i = 0 To k
                ' The key is reset to a value no Case matches, so a line the helper cannot parse
                ' is ignored instead of reusing the previous line's key.
                s = " "
                ' The appended CRLF ends a value that is the last token: "TopElevation 12.5"
                ' becomes "TopElevation 12.5" + CRLF, no second space is found, and the value ends
                ' at CRLF, giving "12.5".
                TempIN = AO(i).ToString & vbCrLf
                prop = WINPARA_RET_propBEAM(TempIN, s)
                Select Case s

                    Case "Id"
                        WIN_B.Id = prop
                    Case "TopElevation"
                        WIN_B.TopElevation = prop
                    Case "BottomElevation"
                        WIN_B.BottomElevation = prop
                    Case "WallProperty"
                        WIN_B.WallProperty = prop
                    Case "LCActiveFromStep"
                        WIN_B.LCActiveFromStep = prop
                    Case "LCActiveToStep"
                        WIN_B.LCActiveToStep = prop
                    Case "BottomRotation"
                        WIN_B.BottomRotation = prop
                    Case "BottomTranstion"
                        WIN_B.BottomTranstion = prop
                    Case "TopRotation"
                        WIN_B.TopRotation = prop
                    Case "TopTranslation"
                        WIN_B.TopTranslation = prop

                End Select
            Next

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The key runs up to the first space; the value runs from there to the next space, or to CRLF
    ''' when there is none. A line without a space makes IndexOf return -1, Substring throws, and
    ''' the result stays "~" with INP untouched.
    ''' </summary>
    Public Function WINPARA_RET_propBEAM(ByRef tempIN As String, ByRef INP As String) As String
        Dim TR As String = "~"
        Try
            Dim index As Integer
            Dim index1 As Integer
            Dim vname As String
            index = tempIN.IndexOf(" ")
            vname = tempIN.Substring(0, index)
            index = index + 1
            index1 = tempIN.IndexOf(" ", index)
            If index1 = -1 Then
                index1 = tempIN.IndexOf(vbCrLf, index)
            End If
            ' Example: "Id "W1" 0" gives index 3 and index1 7, so TR is "W1" with its quotes,
            ' which are trimmed below.
            TR = tempIN.Substring(index, index1 - index)
            Select Case vname

                Case "Id"
                    TR = TR.Trim(Chr(34))
                Case "TopElevation"
                Case "BottomElevation"
                Case "WallProperty"
                    TR = TR.Trim(Chr(34))
                Case "LCActiveFromStep"
                Case "LCActiveToStep"
                Case "BottomRotation"
                Case "BottomTranstion"
                Case "TopRotation"
                Case "TopTranslation"

            End Select

            ' A line starting with a space yields an empty key, which is not copied out, so the
            ' caller's " " stays and the line is skipped.
            If vname <> "" Then
                INP = vname
            End If
        Catch ex As Exception

        End Try
        Return TR
    End Function
    Public Sub WINPARA_WALL_TODEEP_WallElement(ByRef WIN_W() As WINPARA_WallProp, ByRef WIN_B As WINPARA_Beam, ByRef MyW As WallElement, ByRef nST As Integer, ByRef Windex As Integer)

        Dim area As Double = 100
        Dim Inertia As Double = 1000
        Dim j As Integer

        MyW.WallIndex = Windex
        ' Stage arrays are reset for indexes 0..nST before the loops below fill them.
        MyW.ResetStages(nST)
        MyW.Top = WIN_B.TopElevation
        MyW.Bottom = WIN_B.BottomElevation
        ' Length is top minus bottom, e.g. top 10 and bottom -5 give 15.
        MyW.L = MyW.Top - MyW.Bottom
        If WIN_B.Id <> "" Then
            MyW.Name = WIN_B.Id
        End If


        Dim i As Integer

        Dim ToSTEP As Integer
        Dim FromSTEP As Integer
        Dim IWP As Integer
        Try
            ToSTEP = WIN_B.LCActiveToStep
            ' Both step bounds are clamped to 0..nST; with nST 5, a To of 9 becomes 5 and a From
            ' of -1 becomes 0, so stages 0..5 are active. When From exceeds To, every stage stays
            ' inactive.
            ToSTEP = Math.Min(ToSTEP, nST)
            ToSTEP = Math.Max(ToSTEP, 0)
            FromSTEP = WIN_B.LCActiveFromStep
            FromSTEP = Math.Min(FromSTEP, nST)
            FromSTEP = Math.Max(FromSTEP, 0)
            For i = 0 To nST
                MyW.IsActive(i) = False
            Next
            For i = FromSTEP To ToSTEP
                MyW.IsActive(i) = True
            Next


        Catch ex As Exception

        End Try
        ' The first wall property whose Name equals the beam's WallProperty wins. With no match
        ' IWP keeps 0, so the first property is used.
        For i = 0 To WIN_W.GetUpperBound(0)
            If WIN_B.WallProperty = WIN_W(i).Name Then
                IWP = i
                Exit For
            End If

        Next
        ' The property index is written for stages 0 through ToSTEP, including stages before
        ' FromSTEP.
        For i = 0 To ToSTEP

            MyW.WallProperty(i) = IWP
        Next

        ' A flag of exactly 1 fixes that degree of freedom; any other value leaves it free.
        If WIN_B.BottomRotation = 1 Then
            MyW.FIX_ROT_bot = True
        Else
            MyW.FIX_ROT_bot = False
        End If
        If WIN_B.BottomTranstion = 1 Then
            MyW.FIX_TR_bot = True
        Else
            MyW.FIX_TR_bot = False
        End If
        If WIN_B.TopRotation = 1 Then
            MyW.FIX_ROT_top = True
        Else
            MyW.FIX_ROT_top = False
        End If
        If WIN_B.TopTranslation = 1 Then
            MyW.FIX_TR_top = True
        Else
            MyW.FIX_TR_top = False
        End If

        area = area
    End Sub

    Public Sub WINPARA_SetPrescribed(ByRef AO As Object, ByRef Pr As PrescribedLoad, ByRef W_INDEX As Integer, ByVal nST As Integer, ByVal ConvL As Double, ByVal ConvF As Double)
        Dim TempIN As String
        Dim i As Integer
        Dim k As Integer
        Dim s As String = " "
        Dim prop As String

        Try

            k = AO.getUpperbound(0)
            ' ReDim recreates IsActive with all stages False, so only the range set at the end
            ' becomes active.
            ReDim Pr.IsActive(0 To nST)
            Pr.WallIndex = W_INDEX

            Dim ic As Integer
            Dim ToSTEP As Integer
            Dim FromSTEP As Integer
            For i = 0 To k
                s = " "
                TempIN = AO(i).ToString & vbCrLf
                prop = WINPARA_RET_prePARAM(TempIN, s)
                Select Case s
                    Case "Elevation"
                        Pr.Z = prop
                        ' Elevation is scaled by ConvL, e.g. 10 with ConvL 0.01 gives 0.1.
                        Pr.Z *= ConvL
                    Case "bTraslational"
                        ' "1" selects direction 1 and "0" selects 2; any other text leaves iDIR as
                        ' it was.
                        If prop = "1" Then
                            Pr.iDIR = 1
                        ElseIf prop = "0" Then
                            Pr.iDIR = 2
                        End If
                    Case "Width"
                        Pr.VAL = prop
                    Case "bAbsolute"
                        If prop = "1" Then
                            Pr.Type = 1
                        ElseIf prop = "0" Then
                            Pr.Type = 0
                        End If
                    Case "LCActiveFromStep"
                        ' FromSTEP is not clamped and ToSTEP is only capped at nST. A negative
                        ' FromSTEP makes the first IsActive write go out of range, the exception
                        ' is caught, and no stage is activated. Without an LCActiveToStep line,
                        ' ToSTEP stays 0.
                        FromSTEP = prop
                    Case "LCActiveToStep"
                        ToSTEP = CInt(prop)
                        ToSTEP = Math.Min(ToSTEP, nST)
                    Case "IdxLC"

                End Select
            Next
            Select Case Pr.iDIR
                Case 1
                Case 2
            End Select
            For i = FromSTEP To ToSTEP
                Pr.IsActive(i) = True
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Parses like WINPARA_RET_propBEAM but trims nothing and always writes the key back, even when
    ''' it is empty.
    ''' </summary>
    Public Function WINPARA_RET_prePARAM(ByRef tempIN As String, ByRef INP As String) As String
        Dim TR As String = "~"
        Try
            Dim index As Integer
            Dim index1 As Integer
            Dim vname As String
            index = tempIN.IndexOf(" ")
            vname = tempIN.Substring(0, index)
            index = index + 1
            index1 = tempIN.IndexOf(" ", index)
            If index1 = -1 Then
                index1 = tempIN.IndexOf(vbCrLf, index)
            End If
            TR = tempIN.Substring(index, index1 - index)
            Select Case vname

                Case "Elevation"

                Case "bTraslational"

                Case "Width"

                Case "bAbsolute"

                Case "LCActiveFromStep"
                Case "LCActiveToStep"
                Case "IdxLC"
            End Select

            INP = vname
        Catch ex As Exception

        End Try
        Return TR
    End Function

    Public Sub WINPARA_SetWires(ByRef AO As Object, ByRef WR As PARATIE_WIRE, ByRef W_INDEX As Integer, ByVal nST As Integer, ByVal MyUnitSystem As Integer, ByVal UnitFF As Integer, ByVal UnitLL As Integer, ByVal ConvL As Double, ByVal ConvF As Double, ByVal ConvDX As Double)
        Dim TempIN As String
        Dim i As Integer
        Dim k As Integer
        Dim s As String = " "
        Dim prop As String
        Dim ic As Integer
        Dim ToSTEP As Integer
        Dim FromSTEP As Integer
        Try
            WR.Windex = W_INDEX
            k = AO.getUpperbound(0)


            Dim indexB As Integer
            Dim indexE As Integer
            Dim sL As String
            Dim UnitFFout As Integer
            Dim UnitLLout As Integer
            Dim temp As Double

            For i = 0 To k

                s = " "
                TempIN = AO(i).ToString & vbCrLf

                prop = WINPARA_RET_wirePARAM(TempIN, s)
                Select Case s
                    Case "Id"
                        WR.ename = prop
                    Case "Elevation"
                        WR.Z = prop
                        ' The Elevation line carries extra tokens after its value; the offset
                        ' skips two spaces plus the key and the value. "Elevation 5 2 x 3 " gives
                        ' indexB 12, reads 2 as the force code, skips x, and reads 3 as the length
                        ' code. Each of these tokens needs a trailing space, or Substring/CInt
                        ' throws and the loop ends.
                        indexB = 2 + s.Length + prop.Length
                        indexE = TempIN.IndexOf(" ", indexB)
                        sL = TempIN.Substring(indexB, indexE - indexB)
                        UnitFFout = CInt(sL)
                        indexB = indexB + sL.Length + 1
                        If UnitFFout > 5 Or UnitFFout < 0 Then UnitFFout = UnitFF
                        indexE = TempIN.IndexOf(" ", indexB)
                        sL = TempIN.Substring(indexB, indexE - indexB)
                        indexB = indexB + sL.Length + 1
                        indexE = TempIN.IndexOf(" ", indexB)
                        sL = TempIN.Substring(indexB, indexE - indexB)
                        UnitLLout = CInt(sL)
                        If UnitLLout > 5 Or UnitLLout < 0 Then UnitLLout = UnitLL
                        ' Whatever was parsed, both unit codes end up equal to the caller's UnitLL
                        ' and UnitFF.
                        UnitLLout = UnitLL
                        UnitFFout = UnitFF
                        ' With ConvL 2, an elevation of 1.23456 becomes 2.46912 and is rounded to
                        ' 2.469.
                        WR.Z = Math.Round(WR.Z * ConvL, 3)
                    Case "RigidityMultiplier"
                        WR.a_L = prop
                    Case "InitForce"
                        WR.pinit = prop
                        ' The initial force is scaled by ConvF/ConvL, e.g. 100 with ConvF 10 and
                        ' ConvL 2 gives 500.
                        WR.pinit = WR.pinit * ConvF / ConvL
                    Case "Angle"
                        WR.alpha = prop
                    Case "Material"
                        WR.mat = prop

                        WR.mat = WR.mat.Trim(Chr(34))
                    Case "LCActiveFromStep"
                        WR.STEP1 = prop
                    Case "LCActiveToStep"
                        WR.STEP2 = prop
                    Case "Area"
                        WR.A = prop
                        ' Area is divided by 100, and by a further 6.4516 when MyUnitSystem is 1,
                        ' e.g. 645.16 becomes 6.4516 and then 1.
                        WR.A = WR.A / 100
                        If MyUnitSystem = 1 Then
                            WR.A = WR.A / 6.4516
                        End If

                    Case "Step"
                        WR.mySTEP = prop
                        temp = WINPARA_CONV("L", 0, MyUnitSystem)
                        ' The scaled step is rounded to 3 decimals and then to a whole number; the
                        ' outer Math.Round rounds halves to even, so 2.5 becomes 2.
                        WR.mySTEP = Math.Round(Math.Round(WR.mySTEP * temp, 3))
                    Case "Length"
                        WR.L = prop
                        temp = WINPARA_CONV("L", 0, MyUnitSystem)
                        WR.L = Math.Round(WR.L * temp, 3)
                End Select


            Next
            i = i

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Parses like the other helpers; only Id is unquoted here, while Material is unquoted by the
    ''' caller.
    ''' </summary>
    Public Function WINPARA_RET_wirePARAM(ByRef tempIN As String, ByRef INP As String) As String
        Dim TR As String = "~"
        Try
            Dim index As Integer
            Dim index1 As Integer
            Dim vname As String
            index = tempIN.IndexOf(" ")
            vname = tempIN.Substring(0, index)
            index = index + 1
            index1 = tempIN.IndexOf(" ", index)
            If index1 = -1 Then
                index1 = tempIN.IndexOf(vbCrLf, index)
            End If

            TR = tempIN.Substring(index, index1 - index)
            Select Case vname
                Case "Id"
                    TR = TR.Trim(Chr(34))
                Case "Elevation"

                Case "RigidityMultiplier"

                Case "InitForce"
                Case "Angle"
                Case "Material"
                Case "LCActiveFromStep"
                Case "LCActiveToStep"
                Case "Area"
                Case "Step"
                Case "Length"
            End Select

            INP = vname
        Catch ex As Exception

        End Try
        Return TR
    End Function

End Module
