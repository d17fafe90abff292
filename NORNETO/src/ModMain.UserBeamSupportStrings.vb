' Reads one beam record from delimited text and writes one support record to text, with some
' fields present only above certain version numbers. StringToUserBeam moves a cursor through the
' string field by field and returns the position just past the record, so a caller can keep
' parsing from there. SupportToString appends to the text it is given: fixed header lines, a count
' line, one delimited row per array index, then trailing lines that depend on the version.
Partial Module ModMain


    Function StringToUserBeam(ByRef e As String, nST As Integer, ByRef B As UserBeam, MyVer As Double, ByRef DIVS As String) As Integer
        Dim el As String
        Dim n As Integer
        ' Last valid index of e, passed to every field read as the search limit.
        Dim nn As Integer = e.Length - 1

        n = nST
        el = GetTextToChar(e, n, nn, DIVS, True)
        B.Ztop = el
        ' Adding the length plus 1 moves past the field and a one-character delimiter.
        n = n + el.Length + 1

        el = GetTextToChar(e, n, nn, DIVS, True)
        B.Zbot = el
        n = n + el.Length + 1

        el = GetTextToChar(e, n, nn, DIVS, True)
        B.E = el
        n = n + el.Length + 1

        If MyVer <= 8.081 Then
            B.UserMatIndex = 0
        End If
        ' Material index and t are read only from 8.148 on. For example, with MyVer 8.1 both
        ' become 0 and the next field read goes to I.
        If MyVer >= 8.148 Then
            el = GetTextToChar(e, n, nn, DIVS, True)
            B.UserMatIndex = el
            ' A negative stored index such as "-3" is clamped to 0.
            B.UserMatIndex = Math.Max(B.UserMatIndex, 0)
            n = n + el.Length + 1

            el = GetTextToChar(e, n, nn, DIVS, True)
            B.t = el
            n = n + el.Length + 1
        Else
            B.UserMatIndex = 0
            B.t = 0
        End If

        el = GetTextToChar(e, n, nn, DIVS, True)
        B.I = el
        n = n + el.Length + 1

        el = GetTextToChar(e, n, nn, DIVS, True)
        B.ERC1 = el
        n = n + el.Length + 1

        ' The record's last field ends at the line break, so adding 2 skips CR and LF and the
        ' returned n points at the start of the next line.
        el = GetTextToChar(e, n, nn, vbCrLf, True)
        B.ERC2 = el
        n = n + el.Length + 2

        Return n
    End Function


    Sub SupportToString(ByRef e As String, ByRef S As Support, ByRef DIVS As String, ByRef MyVER As Double)
        ' Output is appended to e. The field order and version checks here must match those of
        ' whatever reads the text back.
        e = e & S.Type & DIVS & S.Index & DIVS & S.WallIndex & vbCrLf
        e = e & S.Angle & DIVS & S.S & DIVS & S.X & DIVS & S.Z & DIVS & S.Lfix & DIVS & S.Lfree & DIVS
        e = e & S.LuH & DIVS & S.LuV & DIVS & S.UseCustomUnbraced & vbCrLf
        e = e & S.EA & DIVS & S.EI & DIVS & S.Kx & vbCrLf
        If MyVER >= 6.01 Then
            e = e & S.WallIndex & DIVS & S.WallIndexEnd & vbCrLf
            e = e & S.AnglePlane & DIVS & S.FSP_MAX & DIVS & S.FSP_MIN & DIVS & S.kROT & DIVS & S.kT & vbCrLf
        End If
        If MyVER >= 8.088 Then
            e = e & S.UseMaterialStiff & DIVS & S.ELPL_stiff & DIVS & S.MatType & DIVS & S.MatIndex & vbCrLf
        End If
        ' IsActive's upper bound sets the row count. The other arrays are resized to it so the row
        ' loop cannot index past them. Because S is ByRef, ReDim Preserve changes the caller's
        ' support: shorter arrays grow with default values and longer ones are cut.
        Dim N As Integer = S.IsActive.GetUpperBound(0)
        e = e & N & vbCrLf
        Dim I As Integer
        Dim V As Double
        ReDim Preserve S.AutoLength(N)
        ReDim Preserve S.Fx(N)
        ReDim Preserve S.Prestress(N)
        ReDim Preserve S.IsActive(N)
        ReDim Preserve S.IsFixedatEnd(N)
        ReDim Preserve S.IsFixedatWall(N)
        ReDim Preserve S.IsPrestressed(N)
        ReDim Preserve S.Pall(N)
        ReDim Preserve S.PallGEO(N)
        ReDim Preserve S.PallSTR(N)
        ReDim Preserve S.Prestress(N)
        ReDim Preserve S.Pult(N)
        ReDim Preserve S.PultGEO(N)
        ReDim Preserve S.PultSTR(N)
        ReDim Preserve S.ResultsExist(N)
        ReDim Preserve S.StressCheck(N)
        ReDim Preserve S.TreatSlabAsPlug(N)
        ReDim Preserve S.wL(N)

        ' Each index writes one line, and Prestress appears twice in each line.
        For I = 0 To N
            e = e & S.AutoLength(I) & DIVS
            V = S.Fx(I)
            e = e & V & DIVS
            e = e & S.Prestress(I) & DIVS
            e = e & S.IsActive(I) & DIVS
            e = e & S.IsFixedatEnd(I) & DIVS
            e = e & S.IsFixedatWall(I) & DIVS
            e = e & S.IsPrestressed(I) & DIVS
            e = e & S.Pall(I) & DIVS
            e = e & S.PallGEO(I) & DIVS
            e = e & S.PallSTR(I) & DIVS
            e = e & S.Prestress(I) & DIVS
            e = e & S.Pult(I) & DIVS
            e = e & S.PultGEO(I) & DIVS
            e = e & S.PultSTR(I) & DIVS
            e = e & S.wL(I) & DIVS
            e = e & S.ResultsExist(I) & DIVS
            ' ThermalE (read from version 8.132 on) is not resized above. If reading it fails, "0"
            ' is written so the row keeps its column count.
            If MyVER >= 8.132 Then
                Try
                    e = e & S.ThermalE(I) & DIVS
                Catch x As Exception
                    e = e & "0" & DIVS
                End Try
            End If
            If MyVER >= 8.185 Then
                e = e & S.TreatSlabAsPlug(I) & DIVS
            End If
            e = e & S.StressCheck(I) & vbCrLf

        Next
        ' Each trailing line is written only when MyVER reaches its threshold, so a reader has to
        ' apply the same thresholds in the same order.
        If MyVER >= 8.087 Then
            e = e & S.Rfix & vbCrLf
        End If
        If MyVER >= 8.091 Then e = e & S.UseElastoPlastic & vbCrLf
        If MyVER >= 8.094 Then e = e & S.IsPermanent & vbCrLf
        If MyVER >= 8.131 Then e = e & S.MomentEffective & vbCrLf
        If MyVER >= 8.146 Then e = e & S.IsHelicalAnchor & vbCrLf
        If MyVER >= 8.168 Then e = e & S.AllowTension & vbCrLf
        If MyVER >= 8.18 Then
            e = e & S.WaleBeamIndex & DIVS & S.WaleBeamIndexEnd & vbCrLf
        End If
        If MyVER >= 8.183 Then
            e = e & S.IsSlave & vbCrLf
        End If
    End Sub

End Module
