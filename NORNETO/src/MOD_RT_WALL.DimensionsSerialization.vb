' Draws the dimension lines of a retaining wall's polygon onto a Graphics surface, and also turns
' the same wall record into delimited text and back. RT_WallToString separates fields on a line
' with DIVS, ends each line with vbCrLf, and adds version-gated blocks once MyVER reaches each
' threshold. StringToRT_wall reads the fields back in exactly that order, starting from an offset,
' and returns the offset just past what it consumed, so the two functions must change together.
' For blocks that older versions lack, the reader fills in defaults. Once the polygon and the bars
' are known, it calls Set_RT_WallPath, Set_RT_Wall_Lines and SetNormalLine_Reinforcement.
Imports System.Drawing.Drawing2D
Imports NORNETO.ModMain

Partial Module MOD_RT_WALL


    ''' <summary>
    ''' Disegna le dimensioni
    ''' </summary>
    Public Sub RT_Wall_DrawDimensions(ByRef g As Graphics, ByRef MyF As Font, _
                ByRef MyG As GraphSetting, ByRef R As RT_Wall, _
                ByRef Xo As Integer, ByRef Zo As Integer, _
                ByRef MyI As ProjectInformation, ByRef MyFont As Font)

        Dim Brush As New SolidBrush(Color.Black)
        Dim Pen As New Pen(Color.Black)
        Dim s As String
        Dim i As Integer, j As Integer
        Dim Fi As Integer, Fo As Integer
        Dim nI As Integer, nO As Integer
        Dim nCI As Integer, nCO As Integer
        Dim Fs As Single
        Dim Y As Double
        Dim ZI As Double, ZOut As Double
        Dim XI As Double, XOut As Double

        ' Model units become pixels through these scales; Xo and Zo are the pixel origin of the
        ' drawing area.
        Dim ScaleX As Double = MyG.ScaleX
        Dim ScaleY As Double = MyG.ScaleY
        'LUNGHEZZE 
        j = R.x.GetUpperBound(0)
        ' The bounding box is seeded from vertex 0, so an empty R.x throws here; R.y is assumed to
        ' have at least the same upper bound as R.x.
        Dim Xmin As Double = R.x(0)
        Dim Xmax As Double = R.x(0)
        Dim Zmin As Double = R.y(0)
        Dim Zmax As Double = R.y(0)
        For i = 1 To j
            Xmin = Math.Min(Xmin, R.x(i))
            Xmax = Math.Max(Xmax, R.x(i))
            Zmin = Math.Min(Zmin, R.y(i))
            Zmax = Math.Max(Zmax, R.y(i))
        Next i
        'I COVNERTI IN PIXEL
        ZI = Zo + (MyG.Ymax - Zmin) * ScaleY
        ' Screen Y grows downward, so heights are measured down from MyG.Ymax. With Zo=30, Ymax=5
        ' and ScaleY=10, the base Zmin=0 maps to ZI=80 and the top Zmax=5 maps to ZOut=30.
        ZOut = Zo + (MyG.Ymax - Zmax) * ScaleY
        XI = Xo + (Xmin - MyG.Xmin) * ScaleX
        XOut = Xo + (Xmax - MyG.Xmin) * ScaleX
        ' Dimension lines sit 20 pixels outside the bounding box: left (dXI), right (dXO), below
        ' the base (dZI) and above the top (dZO).
        Dim dXI As Double = XI - 20.0
        Dim dXO As Double = XOut + 20.0
        Dim dZI As Double = ZI + 20.0
        Dim dZO As Double = ZOut - 20.0

        'DIMENSIONE ORIZZONTALE
        j -= 1
        ' Walks consecutive vertex pairs. j was reduced by one so that i+1 stays in range, and a
        ' one-vertex polygon draws nothing.
        For i = 0 To j
            ' Comparing at three decimals skips segments whose horizontal run rounds to zero, so
            ' vertical edges get no horizontal dimension.
            If (Math.Round(R.x(i), 3) <> Math.Round(R.x(i + 1), 3)) Then
                ' Segments that end higher than vertex 0 are dimensioned on the top line, with
                ' their endpoints swapped and -1 passed. All other segments go on the bottom line
                ' with 0.
                If (R.y(i + 1) > R.y(0)) Then
                    ' Assigning a Double to these Integer variables rounds to the nearest pixel,
                    ' with .5 going to the even value.
                    Fi = Xo + (R.x(i) - MyG.Xmin) * ScaleX
                    Fo = Xo + (R.x(i + 1) - MyG.Xmin) * ScaleX
                    Y = Math.Abs(R.x(i) - R.x(i + 1))
                    ' The label is the segment length rounded to two decimals plus the length
                    ' unit. For x from 1.0 to 3.456 it reads 2.46. The number is formatted with
                    ' the current culture.
                    s = Math.Round(Y, 2) & " " & MyI.UnitL
                    DrawDimension(g, Fo, dZO, Fi, dZO, 10, -1, s, Color.Red, MyFont)
                Else
                    Fi = Xo + (R.x(i) - MyG.Xmin) * ScaleX
                    Fo = Xo + (R.x(i + 1) - MyG.Xmin) * ScaleX
                    Y = Math.Abs(R.x(i) - R.x(i + 1))
                    s = Math.Round(Y, 2) & " " & MyI.UnitL
                    DrawDimension(g, Fi, dZI, Fo, dZI, 10, 0, s, Color.Red, MyFont)
                End If
            End If
            'DIMENSIONE VERTICALE
            If (Math.Round(R.y(i), 3) <> Math.Round(R.y(i + 1), 3)) Then
                ' Rising segments, such as y going from 0 to 4, are dimensioned on the left line
                ' dXI. Falling segments go on the right line dXO and pass -1.
                If (R.y(i + 1) > R.y(i)) Then
                    ' Each endpoint height is mapped to pixels with the same flip as ZI and ZOut.
                    nI = Zo + (MyG.Ymax - (R.y(i))) * ScaleY
                    nO = Zo + (MyG.Ymax - (R.y(i + 1))) * ScaleY
                    Y = Math.Abs(R.y(i) - R.y(i + 1))
                    s = Math.Round(Y, 2) & " " & MyI.UnitL
                    DrawDimension(g, dXI, nI, dXI, nO, 10, 0, s, Color.Red, MyFont)
                Else
                    nI = Zo + (MyG.Ymax - (R.y(i))) * ScaleY
                    nO = Zo + (MyG.Ymax - (R.y(i + 1))) * ScaleY
                    Y = Math.Abs(R.y(i) - R.y(i + 1))
                    s = Math.Round(Y, 2) & " " & MyI.UnitL
                    DrawDimension(g, dXO, nI, dXO, nO, 10, -1, s, Color.Red, MyFont)
                End If
            End If
        Next i
        Brush.Dispose()
        Pen.Dispose()
    End Sub



    ''' <summary>
    ''' Ritorna la stringa ...
    ''' </summary>
    Public Function RT_WallToString(ByRef R As RT_Wall, ByRef DIVS As String, _
                                    ByRef MyVER As Double, ByRef MyI As ProjectInformation) As String
        Dim s As String = ""
        Dim i As Integer, j As Integer
        'DATI PRINCIPALI
        s += R.B & DIVS & R.H & DIVS & R.Th & DIVS & R.Tk & DIVS & R.Ts & DIVS & R.Tt & DIVS
        ' Together with the previous statement this forms one text line of twelve values. The
        ' reader takes the first eleven up to DIVS and Ys up to vbCrLf, so this order fixes the
        ' layout.
        s += CStr(R.Xh) & DIVS & R.Xk & DIVS & R.Xs & DIVS & R.Xt & DIVS & R.Yk & DIVS & R.Ys & vbCrLf
        ' Booleans are written with CStr and read back with CBool.
        s += CStr(R.UseBackSlope) & DIVS & CStr(R.UseFrontSlope) & DIVS & CStr(R.UseKey) & vbCrLf
        s += CStr(R.IboTR) & DIVS & CStr(R.iKey1) & DIVS & CStr(R.iKey2) & DIVS & CStr(R.iTopL) & DIVS & CStr(R.iTopR) & vbCrLf
        'POLIGONALE
        Try
            ' The line holds the upper bound, not the count: four vertices write 3. If R.x is not
            ' allocated, GetUpperBound throws and -1 is written instead. The reader then reads no
            ' vertices and leaves its arrays unchanged.
            j = R.x.GetUpperBound(0)
            s += j & vbCrLf
            For i = 0 To j
                s += R.x(i) & DIVS & R.y(i) & vbCrLf
            Next i
        Catch ex As Exception
            s += "-1" & vbCrLf
        End Try
        '***ver.8
        If MyVER >= 8.062 Then
            Try
                ' This line is written only from 8.062 on, and the reader reads it under the same
                ' threshold. It holds five flags, with DrainBackFace last.
                s += R.UseStem & DIVS & R.UseToe & DIVS & R.UseHeel & DIVS & R.UseDriveAtBackEdge & DIVS & R.DrainBackFace & vbCrLf
                '***ver.8.080
                If MyVER >= 8.069 Then
                    ' The shrinkage bar line is gated at 8.069, the same value the reader tests
                    ' before reading it.
                    s += R.REB_Shrink.Name & DIVS
                    s += R.REB_Shrink.D & DIVS
                    s += R.REB_Shrink.Ast & DIVS
                    s += R.REB_ShrinkS & DIVS
                    s += R.nRshrink & vbCrLf
                Else
                    'nothig....
                End If

                'ARMATURE
                j = R.REB.GetUpperBound(0)
                ' The bar list is an upper-bound line followed by one line per bar with eight
                ' fields. A Name that contains DIVS would shift every later field when the text is
                ' read back.
                s += j & vbCrLf
                For i = 0 To j
                    s += R.REB_Use(i) & DIVS
                    s += R.REB(i).Name & DIVS
                    s += R.REB(i).D & DIVS
                    s += R.REB(i).Ast & DIVS
                    s += R.REB_Ast(i) & DIVS
                    s += R.REB_C(i) & DIVS
                    s += R.REB_N(i) & DIVS
                    s += R.REB_S(i) & vbCrLf
                Next i
            Catch ex As Exception
                ' A -1 at the bar-count position is what the reader treats as an empty list, and
                ' it then builds default bars.
                s += "-1" & vbCrLf
            End Try
        End If
        'CALCESTRUZZO/Ver.8.08
        If MyVER >= 8.08 Then
            ' Concrete and steel indices appear from 8.08 on; older files get 0 for both when
            ' read.
            s += R.ConcMatIndex & DIVS & R.ConcSteelIndex & vbCrLf
        End If
        'MURO A GRAVITA'
        If MyVER >= 9.051 Then
            ' The wall Type line appears from 9.051 on; older files read back as Type 0.
            s += R.Type & vbCrLf
        End If
        'RETURN
        Return s
    End Function

    ''' <summary>
    ''' Carica le info leggendo da stringa
    ''' </summary>
    Public Function StringToRT_wall(ByRef R As RT_Wall, ByVal nST As Integer, ByRef e As String, ByRef W As Wall, ByRef DIVS As String, ByVal MyVER As Double, _
                                    ByRef MyI As ProjectInformation) As Integer
        Dim s As String
        Dim nI As Integer
        Dim i As Integer, j As Integer
        Dim k As Integer
        Dim n As Integer

        ' nI is the moving cursor into e. It starts at nST and ends just past the last consumed
        ' line, which is the value returned.
        nI = nST
        nI = nST

        'Dati Principali
        s = e.Substring(nST, 50)

        ' Every field is read the same way: find the next separator from the cursor, take the text
        ' before it, then step past the text plus one character. So DIVS must be exactly one
        ' character long, and fields that end a line step two for vbCrLf. A missing separator
        ' makes IndexOf return -1 and Substring throw, and that exception
        ' reaches the caller.
        k = e.IndexOf(DIVS, nI)
        s = e.Substring(nI, k - nI)
        ' CDbl parses with the current culture, just as the writer formats with &, so reading
        ' assumes the same number format that wrote the text.
        R.B = CDbl(s)
        nI += (s.Length + 1)

        k = e.IndexOf(DIVS, nI)
        s = e.Substring(nI, k - nI)
        R.H = CDbl(s)
        nI += (s.Length + 1)

        k = e.IndexOf(DIVS, nI)
        s = e.Substring(nI, k - nI)
        R.Th = CDbl(s)
        nI += (s.Length + 1)

        k = e.IndexOf(DIVS, nI)
        s = e.Substring(nI, k - nI)
        R.Tk = CDbl(s)
        nI += (s.Length + 1)

        k = e.IndexOf(DIVS, nI)
        s = e.Substring(nI, k - nI)
        R.Ts = CDbl(s)
        nI += (s.Length + 1)

        k = e.IndexOf(DIVS, nI)
        s = e.Substring(nI, k - nI)
        R.Tt = CDbl(s)
        nI += (s.Length + 1)

        k = e.IndexOf(DIVS, nI)
        s = e.Substring(nI, k - nI)
        R.Xh = CDbl(s)
        nI += (s.Length + 1)

        k = e.IndexOf(DIVS, nI)
        s = e.Substring(nI, k - nI)
        R.Xk = CDbl(s)
        nI += (s.Length + 1)

        k = e.IndexOf(DIVS, nI)
        s = e.Substring(nI, k - nI)
        R.Xs = CDbl(s)
        nI += (s.Length + 1)

        k = e.IndexOf(DIVS, nI)
        s = e.Substring(nI, k - nI)
        R.Xt = CDbl(s)
        nI += (s.Length + 1)

        k = e.IndexOf(DIVS, nI)
        s = e.Substring(nI, k - nI)
        R.Yk = CDbl(s)
        nI += (s.Length + 1)

        k = e.IndexOf(vbCrLf, nI)
        ' Ys closes its line, so the cursor steps over the two characters of vbCrLf.
        s = e.Substring(nI, k - nI)
        R.Ys = CDbl(s)
        nI += (s.Length + 2)

        k = e.IndexOf(DIVS, nI)
        s = e.Substring(nI, k - nI)
        R.UseBackSlope = CBool(s)
        nI += (s.Length + 1)

        k = e.IndexOf(DIVS, nI)
        s = e.Substring(nI, k - nI)
        R.UseFrontSlope = CBool(s)
        nI += (s.Length + 1)

        k = e.IndexOf(vbCrLf, nI)
        s = e.Substring(nI, k - nI)
        R.UseKey = CBool(s)
        nI += (s.Length + 2)

        k = e.IndexOf(DIVS, nI)
        s = e.Substring(nI, k - nI)
        ' These five integers form the third line, in the writer's order.
        R.IboTR = CInt(s)
        nI += (s.Length + 1)

        k = e.IndexOf(DIVS, nI)
        s = e.Substring(nI, k - nI)
        R.iKey1 = CInt(s)
        nI += (s.Length + 1)

        k = e.IndexOf(DIVS, nI)
        s = e.Substring(nI, k - nI)
        R.iKey2 = CInt(s)
        nI += (s.Length + 1)

        k = e.IndexOf(DIVS, nI)
        s = e.Substring(nI, k - nI)
        R.iTopL = CInt(s)
        nI += (s.Length + 1)

        k = e.IndexOf(vbCrLf, nI)
        s = e.Substring(nI, k - nI)
        R.iTopR = CInt(s)
        nI += (s.Length + 2)

        'COLTRO DI BANCHINA
        Try
            'POLIGONALE
            k = e.IndexOf(vbCrLf, nI)
            s = e.Substring(nI, k - nI)
            ' nPOL is the vertex upper bound written by RT_WallToString.
            Dim nPOL As Integer = CInt(s)
            nI += (s.Length + 2)
            ' A negative value, such as the writer's -1, reads no vertices and keeps R.x and R.y
            ' as they were. ReDim Preserve keeps existing values up to the new bound.
            If (nPOL >= 0) Then
                ReDim Preserve R.x(nPOL)
                ReDim Preserve R.y(nPOL)
                For i = 0 To nPOL
                    k = e.IndexOf(DIVS, nI)
                    s = e.Substring(nI, k - nI)
                    R.x(i) = CDbl(s)
                    nI += (s.Length + 1)
                    k = e.IndexOf(vbCrLf, nI)
                    s = e.Substring(nI, k - nI)
                    R.y(i) = CDbl(s)
                    nI += (s.Length + 2)
                Next i
            End If
            '***ver.8
            If MyVER <= 8.061 Then
                ' Files up to 8.061 carry no flag line, so stem, toe and heel are on and the two
                ' back-edge options are off.
                R.UseStem = True
                R.UseToe = True
                R.UseHeel = True
                R.DrainBackFace = False
                R.UseDriveAtBackEdge = False
            ElseIf MyVER >= 8.062 Then
                k = e.IndexOf(DIVS, nI)
                s = e.Substring(nI, k - nI)
                R.UseStem = CBool(s)
                nI += (s.Length + 1)
                k = e.IndexOf(DIVS, nI)
                s = e.Substring(nI, k - nI)
                R.UseToe = CBool(s)
                nI += (s.Length + 1)
                k = e.IndexOf(DIVS, nI)
                s = e.Substring(nI, k - nI)
                R.UseHeel = CBool(s)
                nI += (s.Length + 1)
                k = e.IndexOf(DIVS, nI)
                s = e.Substring(nI, k - nI)
                R.UseDriveAtBackEdge = CBool(s)
                nI += (s.Length + 1)
                k = e.IndexOf(vbCrLf, nI)
                s = e.Substring(nI, k - nI)
                R.DrainBackFace = CBool(s)
                nI += (s.Length + 2)
            End If
            '***ver.8.080
            If MyVER >= 8.069 Then
                ' The shrinkage bar is read field by field in the writer's order, with the bar
                ' count closing the line.
                k = e.IndexOf(DIVS, nI)
                s = e.Substring(nI, k - nI)
                R.REB_Shrink.Name = s
                nI += (s.Length + 1)

                k = e.IndexOf(DIVS, nI)
                s = e.Substring(nI, k - nI)
                R.REB_Shrink.D = CDbl(s)
                nI += (s.Length + 1)

                k = e.IndexOf(DIVS, nI)
                s = e.Substring(nI, k - nI)
                R.REB_Shrink.Ast = CDbl(s)
                nI += (s.Length + 1)

                k = e.IndexOf(DIVS, nI)
                s = e.Substring(nI, k - nI)
                R.REB_ShrinkS = CDbl(s)
                nI += (s.Length + 1)

                k = e.IndexOf(vbCrLf, nI)
                s = e.Substring(nI, k - nI)
                R.nRshrink = CInt(s)
                nI += (s.Length + 2)
            Else
                'inserisco info mancanti
                With R
                    ' Files older than 8.069 get a fixed shrinkage bar: Name "N", D and Ast of 1,
                    ' spacing 12, and one bar.
                    .REB_Shrink.Ast = 1
                    .REB_Shrink.D = 1
                    .REB_Shrink.Name = "N"
                    .REB_ShrinkS = 12
                    .nRshrink = 1
                End With
            End If
            'RETROPARAMETRI........
            Try
                ' Exceptions from these two calls are swallowed, so reading goes on even if they
                ' fail.
                Set_RT_WallPath(R, W, MyI)
                Set_RT_Wall_Lines(R, W)
            Catch ex As Exception

            End Try

            'ARMATURE
            If MyVER <= 8.061 Then
                '***ver.8
                Dim n1 As Integer = R.RL.GetUpperBound(0)
                ' Old files get one default bar per R.RL index, and at least one bar. An
                ' unallocated R.RL throws here, and the outer Catch passes that on.
                If (n1 > 0) Then
                    n = n1
                Else
                    n = 0
                End If
                ReDim R.REB(n)
                ReDim R.REB_C(n)
                ReDim R.REB_S(n)
                ReDim R.REB_Use(n)
                ReDim R.REB_N(n)
                ReDim R.REB_Ast(n)
                '....
                For i = 0 To n
                    R.REB_Use(i) = True
                    R.REB(i) = W.Diaphragm(0).RBot(0)
                    R.REB_C(i) = W.Diaphragm(0).Cbot(0)
                    R.REB_N(i) = 1.0
                    If W.Diaphragm(0).NRbot(0) >= 1.0 Then
                        ' Spacing is the first diaphragm's Bf divided by its bottom bar count.
                        ' Bf=100 with 8 bars gives 12.5, and fewer than one bar falls back to 12.
                        R.REB_S(i) = Math.Round(W.Diaphragm(0).Bf / (W.Diaphragm(0).NRbot(0)), 2)
                    Else
                        R.REB_S(i) = 12.0
                    End If
                    ' With REB_N set to 1, the total area equals the copied bar's own Ast.
                    R.REB_Ast(i) = R.REB_N(i) * R.REB(i).Ast
                Next i
            ElseIf MyVER >= 8.062 Then
                k = e.IndexOf(vbCrLf, nI)
                s = e.Substring(nI, k - nI)
                ' n is the bar upper bound; a negative value means no bars are stored.
                n = CInt(s)
                nI += (s.Length + 2)
                If n >= 0 Then
                    ReDim R.REB(n)
                    ReDim R.REB_C(n)
                    ReDim R.REB_S(n)
                    ReDim R.REB_Use(n)
                    ReDim R.REB_N(n)
                    ReDim R.REB_Ast(n)
                    For i = 0 To n
                        k = e.IndexOf(DIVS, nI)
                        s = e.Substring(nI, k - nI)
                        ' The eight fields are read in the order the writer emits them: use flag,
                        ' name, diameter, bar area, total area, cover, count, spacing.
                        R.REB_Use(i) = CBool(s)
                        nI += (s.Length + 1)
                        k = e.IndexOf(DIVS, nI)
                        s = e.Substring(nI, k - nI)
                        R.REB(i).Name = s
                        nI += (s.Length + 1)
                        k = e.IndexOf(DIVS, nI)
                        s = e.Substring(nI, k - nI)
                        R.REB(i).D = CDbl(s)
                        nI += (s.Length + 1)
                        k = e.IndexOf(DIVS, nI)
                        s = e.Substring(nI, k - nI)
                        R.REB(i).Ast = CDbl(s)
                        nI += (s.Length + 1)
                        k = e.IndexOf(DIVS, nI)
                        s = e.Substring(nI, k - nI)
                        R.REB_Ast(i) = CDbl(s)
                        nI += (s.Length + 1)
                        k = e.IndexOf(DIVS, nI)
                        s = e.Substring(nI, k - nI)
                        R.REB_C(i) = CDbl(s)
                        nI += (s.Length + 1)
                        k = e.IndexOf(DIVS, nI)
                        s = e.Substring(nI, k - nI)
                        R.REB_N(i) = CDbl(s)
                        nI += (s.Length + 1)
                        k = e.IndexOf(vbCrLf, nI)
                        s = e.Substring(nI, k - nI)
                        R.REB_S(i) = CDbl(s)
                        nI += (s.Length + 2)
                    Next i
                Else 'nessun dato...di armatura presente: creo file con armatuira di banchina copiata da diaf.1
                    ' Unlike the older-file path, an unallocated R.RL falls back to a single
                    ' default bar instead of failing.
                    Try
                        n = R.RL.GetUpperBound(0)
                    Catch ex As Exception
                        n = 0
                    End Try
                    ReDim R.REB(n)
                    ReDim R.REB_C(n)
                    ReDim R.REB_S(n)
                    ReDim R.REB_Use(n)
                    ReDim R.REB_N(n)
                    ReDim R.REB_Ast(n)
                    '....
                    For i = 0 To n
                        R.REB_Use(i) = True
                        R.REB(i) = W.Diaphragm(0).RBot(0)
                        R.REB_C(i) = W.Diaphragm(0).Cbot(0)
                        R.REB_N(i) = 1.0
                        If W.Diaphragm(0).NRbot(0) >= 1.0 Then
                            R.REB_S(i) = Math.Round(W.Diaphragm(0).Bf / (W.Diaphragm(0).NRbot(0)), 2)
                        Else
                            R.REB_S(i) = 12.0
                        End If
                        R.REB_Ast(i) = R.REB_N(i) * R.REB(i).Ast
                    Next i
                End If
            End If

            'CALCESTRUZZO/Ver.8.08
            If MyVER >= 8.08 Then
                ' Both concrete indices share one line, split by DIVS.
                k = e.IndexOf(DIVS, nI)
                s = e.Substring(nI, k - nI)
                R.ConcMatIndex = CInt(s)
                nI += (s.Length + 1)

                k = e.IndexOf(vbCrLf, nI)
                s = e.Substring(nI, k - nI)
                R.ConcSteelIndex = CInt(s)
                nI += (s.Length + 2)
            Else
                'Nsolo il primo di ogni tipo di calcestruzzo....
                R.ConcMatIndex = 0
                R.ConcSteelIndex = 0
            End If

            'MURO A GRAVITA IBRIDO
            If MyVER >= 9.051 Then
                ' Type closes its own line and is 0 for files older than 9.051.
                k = e.IndexOf(vbCrLf, nI)
                s = e.Substring(nI, k - nI)
                R.Type = CInt(s)
                nI += (s.Length + 2)
            Else
                R.Type = 0
            End If

            'SHRINKAGE REINFORCEMENT/26.03.2020
            'inserisco unità di misura./12.12.2020
            Dim MyUvIS As String = GeneralInfo.UnitSystem
            Try
                ' There is one shrinkage entry per bar, and Preserve keeps earlier values. Bar i
                ' uses polygon edge i to i+1, so R.x needs more vertices than there are bars. If
                ' it has too few, the index error is caught and the remaining entries are left
                ' untouched.
                ReDim Preserve R.REB_ShrX(R.REB.GetUpperBound(0))
                n = R.REB_ShrX.GetUpperBound(0)
                For i = 0 To n
                    Dim i2 As Integer = i + 1
                    ' The cover REB_C(i) is passed once as is and twice negated, together with the
                    ' edge endpoints and the unit system.
                    SetNormalLine_Reinforcement(R.REB(i), R.REB_Shrink, R.REB_ShrinkS, R.REB_ShrX(i).X, R.REB_ShrX(i).Y, _
                                                R.x(i), R.x(i2), R.y(i), R.y(i2), R.REB_C(i), -R.REB_C(i), -R.REB_C(i), _
                                                MyUvIS, MyI)
                Next i
            Catch ex As Exception

            End Try


        Catch ex As Exception
            ' Rethrowing keeps the original stack. Any parse error reaches the caller, with R
            ' already partly filled.
            Throw
        End Try

        'RETURN
        Return nI
    End Function

End Module
