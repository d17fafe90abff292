''' <summary>
''' Keeps a growable array of prescribed values, each placed at a point X,Z with one active flag per
''' stage, and edits, draws, hit-tests, saves and loads those entries. Add_PrescribedLoad appends an
''' entry and Delete_PrescribedLoad shifts later entries down through Copy_Prescribed. The three
''' stage routines resize every entry's flag array in step, reading the stage count from P(0), so
''' all entries must share one flag length. Draw_PrescribedLoad renders one entry for a chosen
''' stage, with iDIR selecting the glyph, and Detect_Prescribed tests a model point against it.
''' PrescribedLoadToString and StringToPrescribedLoad must write and read the same field order,
''' while the move and unit routines change position and value in place.
''' </summary>
Module MOD_PrescribedConditions
    ''' <summary>
    ''' iDIR selects drawing, label and unit scaling (1, 2 or 3). Type 0 is labelled "rel" and Type
    ''' 1 "abs".
    ''' </summary>
    Structure PrescribedLoad
        ''' <summary>
        ''' Indexed by stage from 0 to the last stage; the stage routines expect every entry's array
        ''' to have the same length as P(0)'s.
        ''' </summary>
        Dim IsActive() As Boolean
        Dim WallIndex As Integer
        Dim X As Double
        Dim Z As Double
        Dim VAL As Double
        Dim iDIR As Integer
        Dim Type As Integer
        Dim DetectPath As DetectionPath
    End Structure
    ''' <summary>
    ''' Appends one entry whose flags are off before stage MyN and on from MyN to nST; e.g. MyN=2,
    ''' nST=4 gives {F,F,T,T,T}. DetectPath is left unset.
    ''' </summary>
    Sub Add_PrescribedLoad(ByRef P() As PrescribedLoad, ByVal VAL As Double, ByRef X1 As Double, ByVal TYPE As Integer, ByVal Z As Double, ByVal Windex As Integer, ByVal iDIR As Integer, ByVal MyN As Integer, ByVal nST As Integer)

        Dim i As Integer
        Dim n As Integer
        ' GetUpperBound throws when P is Nothing, so the Catch creates a one-element array and
        ' writes the first entry at index 0.
        Try
            n = P.GetUpperBound(0)
            If n >= 0 Then
                n += 1
                ReDim Preserve P(n)
            End If
        Catch ex As Exception
            ReDim Preserve P(0)
            n = 0
        End Try

        P(n).iDIR = iDIR
        P(n).X = X1
        P(n).WallIndex = Windex
        P(n).Type = TYPE
        P(n).Z = Z

        ' The new element's flag array starts as Nothing; this allocates nST+1 flags, all cleared
        ' by the loop below.
        ReDim Preserve P(n).IsActive(nST)
        For i = 0 To nST
            P(n).IsActive(i) = False
        Next

        For i = MyN To nST
            P(n).IsActive(i) = True
        Next

        P(n).VAL = VAL

    End Sub

    ''' <summary>
    ''' Maps the model point to screen as x = Xo + SCLX*(X-Left), y = Zo + (Top-Z)*SCLY, so larger Z
    ''' is drawn higher; e.g. Xo=50, SCLX=10, X=3, Left=1 gives x1=70. Entries inactive at stage MyN
    ''' are drawn in grey with a blank label.
    ''' </summary>
    Public Sub Draw_PrescribedLoad(ByRef g As System.Drawing.Graphics, ByRef P As PrescribedLoad, ByRef MyN As Integer, ByRef SCLX As Double, ByRef SCLY As Double, ByRef Xo As Double, ByRef Zo As Double, ByRef MyI As ProjectInformation, ByRef SCLP As Double, ByRef MyF As Font)

        Dim cl As Color = Color.Red
        Dim pn As Pen = New Pen(Color.Red)

        Dim x1 As Double
        Dim x2 As Double
        Dim y1 As Double
        Dim y2 As Double
        Dim Myx As Single
        Dim Myy As Single
        Dim myT As String
        Dim myID As DataSeriesSettings

        Dim br As SolidBrush = New SolidBrush(Color.White)

        ' myID only supplies the pen and colours for the small marker circle; its pen is disposed
        ' at the end.
        myID.AutoLine = False

        myID.MarkStyle = 1
        myID.MyPen = New Pen(Color.DarkGray)
        myID.MyPen.Width = 2
        myID.UseBackColor = True
        myID.BackColor = Color.White
        myID.ForeColor = Color.DarkGray
        x1 = Xo + SCLX * (P.X - MyI.Left)
        y1 = Zo + (MyI.Top - P.Z) * SCLY

        If P.iDIR = 1 Then
            y2 = y1
            ' The arrow is horizontal with a length of 2*SCLP*VAL pixels, so a negative value
            ' points left; SCLP=5 and VAL=3 give 30 px.
            x2 = x1 + 2 * SCLP * P.VAL

            myT = CStr(Math.Round(P.VAL, 2)) & " " & MyI.UnitD

            If P.IsActive(MyN) = False Then
                cl = Color.DarkGray
                myT = " "
            Else
                myID.MyPen.Color = Color.Red

                If P.Type = 0 Then
                    myT = myT & " rel"
                ElseIf P.Type = 1 Then
                    myT = myT & " abs"
                End If
            End If

            Myx = x1 - 3
            Myy = y1 - 3
            g.FillEllipse(br, Myx, Myy, 6, 6)
            g.DrawEllipse(myID.MyPen, Myx, Myy, 6, 6)

            Try
                Call Draw_Arrow_FromToGR(g, 0, 0, x1, y1, x2, y2, myT, True, cl, MyF)

                ' A zero value gives an arrow of no length, so for an active entry the label is
                ' also written 10 px right of and 2 px above the marker's corner.
                If P.VAL = 0 And P.IsActive(MyN) = True Then
                    Myx = Myx + 10
                    Myy = Myy - 2
                    g.DrawString(myT, MyF, Brushes.Red, Myx, Myy)
                End If

            Catch ex As Exception
                myT = myT
            End Try
        ElseIf P.iDIR = 2 Then

            myT = CStr(Math.Round(P.VAL, 2)) & " deg."

            If P.IsActive(MyN) = False Then
                cl = Color.LightGray
                pn.Color = Color.LightGray
                myT = " "
            Else
                myID.MyPen.Color = Color.Red
                myID.ForeColor = Color.Red
                If P.Type = 0 Then
                    myT = myT & " rel"
                ElseIf P.Type = 1 Then
                    myT = myT & " abs"
                End If
                cl = Color.Red
                pn.Color = Color.Red
                pn.Width = 1
            End If

            ' Integer screen coordinates for the 20 px horizontal reference line drawn to the
            ' right of the point.
            Dim xi As Integer = CInt(x1)
            Dim yi As Integer = CInt(y1)

            Myx = x1 - 3
            Myy = y1 - 3

            g.FillEllipse(br, Myx, Myy, 6, 6)
            g.DrawEllipse(myID.MyPen, Myx, Myy, 6, 6)
            g.DrawLine(pn, xi, yi, xi + 20, yi)

            ' Degrees to radians, negated because screen y grows downward; VAL=90 gives -π/2. A
            ' zero angle becomes -0.01 rad so DrawLeaderAngle receives a small nonzero sweep.
            Dim ad As Double = -P.VAL * Math.PI / 180

            If ad = 0 Then
                ad = -0.01
            End If

            Call DrawLeaderAngle(g, x1, y1, 0, ad, 2, 10, 20, myT, cl)
        ElseIf P.iDIR = 3 Then
            myT = CStr(Math.Round(P.VAL, 3)) & " " & MyI.UnitM & "/" & MyI.UnitL

            If P.IsActive(MyN) = False Then
                cl = Color.LightGray
                pn.Color = Color.LightGray
                myT = " "
            Else
                cl = Color.Red
                pn.Color = Color.Red
                myID.ForeColor = Color.Red
            End If
            Dim xi As Integer = CInt(x1)
            Dim yi As Integer = CInt(y1)

            Myx = x1 - 3
            Myy = y1 - 3
            g.FillEllipse(br, Myx, Myy, 6, 6)
            g.DrawEllipse(pn, Myx, Myy, 6, 6)
            g.DrawLine(pn, xi, yi, xi + 20, yi)
            ' The value is treated as degrees here too, but a zero value is passed through
            ' unchanged.
            Call DrawLeaderAngle(g, x1, y1, 0, -P.VAL * Math.PI / 180, 2, 10, 20, myT, cl)
        End If
        pn.Dispose()
        br.Dispose()
        myID.MyPen.Dispose()
    End Sub
    ''' <summary>
    ''' Removes entry nDEL by copying each later entry one slot down and shrinking the array; e.g.
    ''' upper bound 3 and nDEL=1 copies P(2) to P(1) and P(3) to P(2), leaving 0..2. Removing the
    ''' only entry sets P to Nothing, and any exception is swallowed, so a Nothing array is left as
    ''' it is.
    ''' </summary>
    Public Sub Delete_PrescribedLoad(ByRef P() As PrescribedLoad, ByRef nDEL As Integer)
        Dim i As Integer
        Dim n As Integer

        Try
            n = P.GetUpperBound(0)
            If n = 0 Then
                P = Nothing
            ElseIf n > 0 Then

                If nDEL = n Then
                    ReDim Preserve P(n - 1)
                Else
                    For i = nDEL To n - 1
                        Copy_Prescribed(P(i + 1), P(i))
                    Next
                    ReDim Preserve P(n - 1)
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Structure assignment copies IsActive as a reference to the same array, so a fresh array is
    ''' allocated and filled so that the two entries do not share flags.
    ''' </summary>
    Public Sub Copy_Prescribed(ByRef P1 As PrescribedLoad, ByRef P2 As PrescribedLoad)

        Dim i As Integer
        Dim nstx As Integer = P1.IsActive.GetUpperBound(0)

        P2 = P1
        ReDim P2.IsActive(nstx)

        For i = 0 To nstx
            P2.IsActive(i) = P1.IsActive(i)
        Next


    End Sub
    ''' <summary>
    ''' Appends one stage to every entry, with the new flag copying that entry's previous last flag;
    ''' {F,T} becomes {F,T,T}.
    ''' </summary>
    Public Sub AddStage_PrescribedLoads(ByRef P() As PrescribedLoad)

        Dim i As Integer

        Try
            Dim n As Integer = P.GetUpperBound(0)
            Dim m As Integer

            If n >= 0 Then
                m = P(0).IsActive.GetUpperBound(0)
                m += 1
                For i = 0 To n
                    ReDim Preserve P(i).IsActive(m)
                    P(i).IsActive(m) = P(i).IsActive(m - 1)
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Removes stage MyN from every entry by shifting later flags down one and dropping the last;
    ''' with MyN=1, {a,b,c,d} becomes {a,c,d}.
    ''' </summary>
    Sub DeleteStage_PrescribedLoads(ByRef P() As PrescribedLoad, ByVal MyN As Integer)

        Dim i As Integer
        Dim m As Integer
        Dim j As Integer
        Try
            Dim n As Integer = P.GetUpperBound(0)

            If n >= 0 Then
                m = P(0).IsActive.GetUpperBound(0)

                For i = 0 To n
                    For j = MyN To m - 1
                        P(i).IsActive(j) = P(i).IsActive(j + 1)
                    Next
                    ReDim Preserve P(i).IsActive(m - 1)
                Next
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Grows every flag array through AddStage_PrescribedLoads, then shifts flags above MyN up one,
    ''' so the new stage copies stage MyN; with MyN=1, {a,b,c} becomes {a,b,b,c}.
    ''' </summary>
    Sub InsertStage_PrescribedLoads(ByRef P() As PrescribedLoad, ByVal MyN As Integer)

        Dim i As Integer
        Dim m As Integer
        Dim j As Integer
        Try
            Dim n As Integer = P.GetUpperBound(0)

            If n >= 0 Then
                Call AddStage_PrescribedLoads(P)
                m = P(0).IsActive.GetUpperBound(0)

                For i = 0 To n
                    For j = m To MyN + 1 Step -1
                        P(i).IsActive(j) = P(i).IsActive(j - 1)
                    Next

                Next
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns True when the point lies within er of the load in both X and Z, a square of
    ''' half-width 1, or 0.5 when UnitSystem is 2; X=3.4 against a load at 2.6 matches with er=1.
    ''' </summary>
    Public Function Detect_Prescribed(ByRef X As Double, ByRef Y As Double, ByRef MyL As PrescribedLoad, ByRef MyInfo As ProjectInformation) As Boolean

        Dim er As Double = 1
        Dim y1 As Integer
        If MyInfo.UnitSystem = 2 Then
            er = 0.5
        End If

        Dim W As Integer = 20
        Dim H As Integer = 8
        Dim Tbase As Double
        Dim Bol As Boolean = False
        Dim iC As Integer = 0

        ' The compare uses the exact load position. A load at X=2.6 is
        ' therefore matched around 2.6.
        If X <= MyL.X + er And X >= MyL.X - er Then
            If Y >= MyL.Z - er And Y <= MyL.Z + er Then
                Bol = True
            End If
        End If


        Detect_Prescribed = Bol
    End Function
    ''' <summary>
    ''' Appends two CRLF-ended lines: WallIndex, X, Z, iDIR, VAL, Type and the flags' upper bound,
    ''' then that many plus one flags. DetectPath is not written.
    ''' </summary>
    Sub PrescribedLoadToString(ByRef e As String, ByRef P As PrescribedLoad, ByVal DIVC As String)

        Dim i As Integer
        Dim nst As Integer = P.IsActive.GetUpperBound(0)

        e = e & CStr(P.WallIndex) & DIVC & CStr(P.X) & DIVC & CStr(P.Z) & DIVC & CStr(P.iDIR) & DIVC & CStr(P.VAL) & DIVC & CStr(P.Type) & DIVC & CStr(nst) & vbCrLf

        For i = 0 To nst
            e = e & CStr(P.IsActive(i))

            If i < nst Then
                e = e & DIVC
            Else
                e = e & vbCrLf
            End If
        Next
    End Sub
    ''' <summary>
    ''' Reads one record written by PrescribedLoadToString, starting at offset n and leaving n at
    ''' the start of the next record. Each field advances n by its length plus one, so DIVS must be
    ''' one character, and each line end advances by two for vbCrLf. A missing delimiter makes
    ''' IndexOf return -1 and Substring throw.
    ''' </summary>
    Sub StringToPrescribedLoad(ByRef e As String, ByRef n As Integer, ByRef P As PrescribedLoad, ByRef DIVS As String)

        Dim i As Integer
        Dim Ip As Integer = e.IndexOf(DIVS, n)
        Dim et As String = e.Substring(n, Ip - n)
        Dim nst As Integer
        P.WallIndex = CInt(et)
        n = n + et.Length + 1

        Ip = e.IndexOf(DIVS, n)
        et = e.Substring(n, Ip - n)
        P.X = CDbl(et)
        n = n + et.Length + 1

        Ip = e.IndexOf(DIVS, n)
        et = e.Substring(n, Ip - n)
        P.Z = CDbl(et)
        n = n + et.Length + 1

        Ip = e.IndexOf(DIVS, n)
        et = e.Substring(n, Ip - n)
        P.iDIR = CInt(et)
        n = n + et.Length + 1

        Ip = e.IndexOf(DIVS, n)
        et = e.Substring(n, Ip - n)
        P.VAL = CDbl(et)
        n = n + et.Length + 1

        Ip = e.IndexOf(DIVS, n)
        et = e.Substring(n, Ip - n)
        P.Type = CInt(et)
        n = n + et.Length + 1

        Ip = e.IndexOf(vbCrLf, n)
        et = e.Substring(n, Ip - n)
        nst = CInt(et)
        n = n + et.Length + 2

        ' Sizes the flag array to nst+1 entries to match the stored upper bound.
        ReDim Preserve P.IsActive(nst)

        For i = 0 To nst
            If i < nst Then
                Ip = e.IndexOf(DIVS, n)
                et = e.Substring(n, Ip - n)
                P.IsActive(i) = CBool(et)
                n = n + et.Length + 1
            ElseIf i = nst Then
                Ip = e.IndexOf(vbCrLf, n)
                et = e.Substring(n, Ip - n)
                P.IsActive(i) = CBool(et)
                n = n + et.Length + 2
            End If
        Next

    End Sub
    ''' <summary>
    ''' Shifts the entry by an offset in model coordinates.
    ''' </summary>
    Sub Move_Prescribed(ByRef P As PrescribedLoad, ByRef DX As Double, ByRef DZ As Double)

        P.X += DX
        P.Z += DZ

    End Sub

    ''' <summary>
    ''' Scales the position by U.L and the value by U.Dx for iDIR 1 or U.F for iDIR 3, leaving iDIR
    ''' 2 angles unchanged; U.L=3.28 turns X=2 into 6.56. When DoRound is set, each value is rounded
    ''' to its matching digit count: rL, rDx or rM.
    ''' </summary>
    Sub ModifyUnits_Prescribed(ByRef P As PrescribedLoad, ByRef U As UnitConversion, ByRef DoRound As Boolean)

        P.X *= U.L
        P.Z *= U.L

        Select Case P.iDIR
            Case 1
                P.VAL *= U.Dx
            Case 2
            Case 3
                P.VAL *= U.F
        End Select

        If DoRound Then

            P.X = Math.Round(P.X, U.rL)
            P.Z = Math.Round(P.Z, U.rL)
            Select Case P.iDIR
                Case 1
                    P.VAL = Math.Round(P.VAL, U.rDx)
                Case 2
                Case 3
                    P.VAL = Math.Round(P.VAL, U.rM)
            End Select
        End If

    End Sub
End Module
