' Turns a block of key-value text lines describing one external load on a wall into a new entry
' appended to one of three caller-owned arrays. The main routine passes each line, with a line
' break appended, to the parsing function. That function returns the key through its ByRef
' argument and the first value as its result, and the routine collects these into local settings.
' After all lines are read, the concentrated and horizontal-force flags pick the target: a
' pressure surcharge, a horizontal line load or a moment load, each placed at Xw on wall W_INDEX
' and switched on for a step range.
Imports System.Math
Imports NORNETO.ModMain
Partial Module MOD_ImportParatie
    ''' <summary>
    ''' Lengths are scaled by ConvL and forces by ConvF. The arrays are ByRef because ReDim Preserve
    ''' replaces them, and the grown array must reach the caller. An exception outside the parsing
    ''' of a single line abandons the load silently.
    ''' </summary>
    Sub WINPARA_SetEXTLoad(ByRef AO As Object, ByRef SUR() As ModMain.Surcharge, ByRef LL() As ModMain.LineLoad, ByRef ML() As MOD_PARATIE.MomentLoad,
                           ByRef W_INDEX As Integer, ByRef Xw As Double, ByVal nST As Integer, ByVal IsLeftWallB As Boolean,
                           ByRef MyUnitSystem As Integer, ByRef ConvL As Double, ByRef ConvF As Double)

        Dim i, N, j As Integer
        Dim K As Integer
        Dim tempIN As String
        Dim INP As String = " "
        Dim OUT As String

        Dim LCActiveFromstep As Integer
        Dim LCActiveTostep As Integer


        ' Both flags start False, so a block with no bConcentrated line, or with any value other
        ' than "1", produces a surcharge.
        Dim bMomentII As Boolean = False
        Dim bHorizForceII As Boolean = False
        Dim EL, bTC, bTO As Double


        Dim tempValue As Double

        Dim ZI As Integer
        Dim ZII As Integer
        Dim j1 As Integer
        Dim strELEV As String

        ' Two-point envelope where index 0 is the top and index 1 the bottom; any entry with no
        ' matching line stays 0.
        Dim QV As ModMain.CustomPressureEnvelope
        ReDim QV.Y(1)
        ReDim QV.P(1)

        Try
            N = AO.getUpperbound(0)
            ' The end step defaults to the last step nST, and the start step defaults to 0 because
            ' Integer locals start at zero.
            LCActiveTostep = nST


            For i = 0 To N
                INP = " "
                tempIN = AO(i).ToString & vbCrLf
                ' Each line has its own Try, so a line whose value fails to convert is skipped and
                ' earlier settings stay in place.
                Try
                OUT = WINPARA_RET_extloadPARAM(tempIN, INP)


                Select Case INP

                    Case "bConcentrated"
                        If OUT = "1" Then
                            bMomentII = True
                        Else
                            bMomentII = False
                        End If


                    Case "Elevation"
                        EL = CDbl(OUT)
                        EL = EL * ConvL
                        ' The offset skips the key, the value and two separating spaces, so it
                        ' lands on the next token. For example, "Elevation 3.5 7 x 2 " gives 9 + 3
                        ' + 2 = 14, the start of "7". Each of the following three tokens must end
                        ' with a space, or Substring throws and the rest of this line is skipped.
                        ZI = INP.Length + OUT.Length + 2
                        K = tempIN.IndexOf(" ", ZI)
                        strELEV = tempIN.Substring(ZI, K - ZI)

                        ZII = CInt(strELEV)
                        ZI = ZI + strELEV.Length + 1
                        K = tempIN.IndexOf(" ", ZI)
                        strELEV = tempIN.Substring(ZI, K - ZI)
                        ZI = ZI + strELEV.Length + 1
                        K = tempIN.IndexOf(" ", ZI)
                        strELEV = tempIN.Substring(ZI, K - ZI)
                        j1 = CInt(strELEV)

                    Case "Value"
                        tempValue = CDbl(OUT)

                    Case "bHorizForce"
                        If OUT = "1" Then
                            bHorizForceII = True
                        Else
                            bHorizForceII = False
                        End If

                    Case "TopElevation"
                        QV.Y(0) = CDbl(OUT)
                        QV.Y(0) = QV.Y(0) * ConvL

                    Case "TopValue"
                        QV.P(0) = CDbl(OUT)
                        ' Pressure converts as force per length squared: with ConvF 2 and ConvL
                        ' 0.5, an input of 10 becomes 10*2/0.25 = 80.
                        QV.P(0) = QV.P(0) * ConvF / (ConvL ^ 2)
                        If Not IsLeftWallB Then
                        End If

                    Case "BottomElevation"
                        QV.Y(1) = CDbl(OUT)
                        QV.Y(1) *= ConvL

                    Case "BottomValue"

                        QV.P(1) = CDbl(OUT)
                        QV.P(1) = QV.P(1) * ConvF / (ConvL ^ 2)
                        If Not IsLeftWallB Then
                        End If
                    Case "LCActiveFromStep"
                        LCActiveFromstep = CInt(OUT)

                    Case "LCActiveToStep"
                        LCActiveTostep = CInt(OUT)
                        ' The end step is clamped so the per-step arrays sized to nST stay in
                        ' range; for example, 12 with nST 8 becomes 8. The start step is not
                        ' clamped, and a start above the end makes the activation loops below do
                        ' nothing.
                        LCActiveTostep = Min(LCActiveTostep, nST)

                End Select
                Catch ex As Exception
                End Try
            Next

            j = -1
            If bMomentII = False Then

                Try
                    ' GetUpperBound on an array that is Nothing throws, and the catch treats that
                    ' as empty, so the first load lands at index 0.
                    N = SUR.GetUpperBound(0)
                Catch ex As Exception
                    N = -1
                End Try


                N += 1
                ReDim Preserve SUR(N)

                ZI = N

                ' Per-step tables have nST+1 columns, with row 0 for the top and row 1 for the
                ' bottom. qZ is sized here but never filled, so only qX carries the envelope.
                ReDim SUR(ZI).qX(1, nST)
                ReDim SUR(ZI).qZ(1, nST)

                ReDim SUR(ZI).X(1)
                ReDim SUR(ZI).Z(1, nST)
                ReDim SUR(ZI).IsActive(nST)

                SUR(ZI).IsOnWall = True
                SUR(ZI).WallIndex = W_INDEX
                ' Both X ends equal Xw, so the surcharge has no width and lies on the wall line.
                SUR(ZI).X(0) = Xw
                SUR(ZI).X(1) = Xw
                ' The same envelope is copied into every step; the IsActive flags alone decide
                ' which steps use it.
                For i = 0 To nST
                    SUR(ZI).Z(0, i) = QV.Y(0)
                    SUR(ZI).Z(1, i) = QV.Y(1)
                    SUR(ZI).qX(0, i) = QV.P(0)
                    SUR(ZI).qX(1, i) = QV.P(1)
                Next

                For i = LCActiveFromstep To LCActiveTostep
                    SUR(ZI).IsActive(i) = True
                Next


            Else
                If bHorizForceII = True Then

                    Try
                        N = LL.GetUpperBound(0)
                    Catch ex As Exception
                        N = -1
                    End Try


                    N += 1
                    ReDim Preserve LL(N)

                    LL(N).IsElastic = True
                    LL(N).IsOnWall = True
                    LL(N).IsSurface = False
                    LL(N).WallIndex = W_INDEX
                    ReDim LL(N).Px(nST)
                    ReDim LL(N).Pz(nST)
                    ReDim LL(N).Z(nST)

                    ReDim LL(N).IsActive(nST)
                    LL(N).X = Xw

                    ' A line load converts as force per length: with ConvF 2 and ConvL 0.5, a
                    ' value of 10 becomes 40.
                    tempValue = tempValue * ConvF / ConvL
                    For i = 0 To nST
                        ' Every step is first cleared, then only the parsed range is switched on
                        ' below.
                        LL(N).IsActive(i) = False
                        LL(N).Px(i) = tempValue
                        LL(N).Z(i) = EL
                    Next

                    For i = LCActiveFromstep To LCActiveTostep
                        LL(N).IsActive(i) = True
                    Next


                Else
                    Try
                        N = ML.GetUpperBound(0)
                    Catch ex As Exception
                        N = -1
                    End Try


                    N += 1
                    ReDim Preserve ML(N)
                    ' The constructor takes a wall from the first design section, so
                    ' DesignSections(0) must already hold a wall. If it does not, the exception
                    ' reaches the outer Catch with ML already one element longer.
                    ML(N) = New MOD_PARATIE.MomentLoad("Moment " & N, 0, nST, W_INDEX, 0, ModMain.DesignSections(0).MyWall(0))


                    ML(N).IsPerm = False

                    ML(N).Z = EL
                    ML(N).X = Xw


                    ' Only steps 0 through the end step receive the moment, and later steps keep
                    ' what the constructor set. Moments scale by ConvF alone.
                    For i = 0 To LCActiveTostep
                        ML(N).M(i) = tempValue
                        ML(N).M(i) *= ConvF

                    Next

                    ML(N).SetState(True, 0, 0, False)
                    ML(N).SetState(False, LCActiveFromstep, LCActiveTostep, True)
                End If
            End If


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Splits one line into its key, which is the text before the first space, and its value, which
    ''' runs up to the next space or, if there is none, up to the line break. For example, "Value
    ''' 12.5 7" gives key "Value" and result "12.5". A line with no space makes Substring throw; INP
    ''' then keeps its prior value and "~" is returned, which matches no key in the caller.
    ''' </summary>
    Function WINPARA_RET_extloadPARAM(ByRef tempIN As String, ByRef INP As String) As String

        Dim OUT As String = "~"
        Dim K As Integer
        Dim ZI As Integer
        Dim tempINP As String
        Try

            K = tempIN.IndexOf(" ")
            tempINP = tempIN.Substring(0, K)
            K = K + 1
            ZI = tempIN.IndexOf(" ", K)
            If ZI = -1 Then
                ' The caller appends vbCrLf, so a value that is the last token on its line still
                ' finds an end.
                ZI = tempIN.IndexOf(vbCrLf, K)
            End If

            OUT = tempIN.Substring(K, ZI - K)

            Select Case tempINP

                Case "bConcentrated"


                Case "Elevation"

                Case "Value"


                Case "bHorizForce"

                Case "TopElevation"


                Case "TopValue"


                Case "BottomElevation"

                Case "BottomValue"


                Case "LCActiveFromStep"


                Case "LCActiveToStep"
            End Select

            ' Surrounding double quotes are stripped, so a quoted 5 comes back as 5.
            OUT = OUT.Trim(""""c)
            ' INP is assigned only after every earlier step has succeeded.
            INP = tempINP
        Catch ex As Exception

        End Try
        Return OUT
    End Function

End Module
