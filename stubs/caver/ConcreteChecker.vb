' Stand-in for the reinforced-concrete section checker cavr\caver.exe. It does NOT check what
' the real checker checks (no strain domains, no code rules, no cracking, no service stresses):
' it reads the <job>.CIN and <job>.ACT in its working folder and gives each number by this rule:
'   * section from the .CIN: "rettangoli B H" (cm) or "cerchio R Rin" (cm); bars from the
'     "strato x1 y1 x2 y2 n phi" lines (y in cm from the bottom face, phi in mm) or "arco r n phi";
'     fc and fy (MPa) from "materiale rbk rak om fc fy ess"; shear reinforcement from "pstaff A"
'     (cm2 per m);
'   * bending capacity Mu = As x fy x 0.9 x d, As the bars in tension (below mid-depth for a
'     positive moment, above for a negative one; half the ring of a circle), d from the
'     compressed face to their centroid;
'   * axial capacity Nu = fc x Ac on the concrete area; ratio = |N|/Nu + |M|/Mu;
'   * shear capacity Vc = 0.17 x sqrt(fc) x B x d (concrete), Vc + A x fy x 0.9 x d per metre with "pstaff";
'     shear ratio = |V|/capacity;
'   * actions (kN, m, per the section's width B) from the .ACT, M with the program's sign (the
'     opposite of the checker's: the program compares -M with the .COU), the shear the larger of its two
'     shear columns: each ELEM of the "includi [a-b]" ranges, taking the largest
'     ratios of its points.
' caver <job> -b 128 <code>   writes <job>.RAT (two header lines, then one block per element in
' the order of the "includi" ranges: 15 lines with "pstaff", 9 without; ratios in columns 17-24,
' capacities (N) in columns 33-44, those of lines 3-5 of a circle's 15 in columns 20-31) and
' <job>.COU (the N-M envelope of the same rule: straight lines from the axial capacities, Nu in
' compression (negative N, as in the .ACT) and As fy in tension, to the bending capacity at
' N = 0). The code is ignored.
Module ConcreteChecker
    Private ReadOnly Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

    Private Function Num(ByVal s As String) As Double
        Return Double.Parse(s.Replace(",", "."), Inv)
    End Function

    Private Function Fld(ByVal d As Double, ByVal Width As Integer, ByVal Format As String) As String
        Return d.ToString(Format, Inv).PadLeft(Width)
    End Function

    Private Function Line(ByVal Label As String, ByVal Ratio As Double, ByVal Capacity As Double, Optional ByVal Circle As Boolean = False) As String
        Return (Label.PadRight(16).Substring(0, 16) & Fld(Math.Min(Ratio, 999), 8, "0.0000") & "        ").Substring(0, If(Circle, 19, 32)) & Fld(Capacity, 12, "0.000E+00")
    End Function

    Function Main(ByVal Args() As String) As Integer
        If Args.Length < 1 Then Return 1
        Dim Job As String = Args(0)
        Dim B, H, R, fc, fy, Ashear As Double
        Dim IsCircle As Boolean = False
        Dim HasShear As Boolean = False
        Dim Bars As New List(Of Double())  ' y (cm), area (cm2)
        Dim Ranges As New List(Of Integer())
        For Each L As String In IO.File.ReadAllLines(Job & ".CIN")
            Dim w() As String = L.Trim().Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            If w.Length = 0 Then Continue For
            Select Case w(0).ToLowerInvariant()
                Case "materiale" : fc = Num(w(4)) : fy = Num(w(5))
                Case "rettangoli" : B = Num(w(1)) : H = Num(w(2))
                Case "cerchio" : IsCircle = True : R = Num(w(1)) : B = 2 * R : H = 2 * R
                Case "strato" : Bars.Add(New Double() {Num(w(2)), Num(w(5)) * Math.PI * (Num(w(6)) / 10) ^ 2 / 4})
                Case "arco" : Bars.Add(New Double() {-Num(w(1)), Num(w(2)) * Math.PI * (Num(w(3)) / 10) ^ 2 / 4})
                Case "pstaff" : HasShear = True : Ashear = Num(w(1))
                Case "includi"
                    Dim ab() As String = L.Substring(L.IndexOf("[") + 1, L.IndexOf("]") - L.IndexOf("[") - 1).Split("-"c)
                    Ranges.Add(New Integer() {CInt(ab(0)), CInt(ab(1))})
            End Select
        Next
        ' tension steel and lever arm (cm) for a positive (bottom in tension) and a negative moment
        Dim AsPos, AsNeg, dPos, dNeg, AsAll As Double
        For Each Bar As Double() In Bars
            AsAll += Bar(1)
            If Bar(0) < 0 Then ' ring of a circle: half the bars, centroid at R + 2r/pi
                AsPos += Bar(1) / 2 : AsNeg += Bar(1) / 2
                dPos = R - 2 * Bar(0) / Math.PI : dNeg = dPos
            ElseIf Bar(0) < H / 2 Then
                dPos = (dPos * AsPos + (H - Bar(0)) * Bar(1)) / (AsPos + Bar(1)) : AsPos += Bar(1)
            Else
                dNeg = (dNeg * AsNeg + Bar(0) * Bar(1)) / (AsNeg + Bar(1)) : AsNeg += Bar(1)
            End If
        Next
        Dim Ac As Double = If(IsCircle, Math.PI * R * R, B * H)        ' cm2
        Dim Nu As Double = fc * Ac * 0.1                                 ' kN
        Dim MuPos As Double = AsPos * fy * 0.9 * dPos * 0.001           ' kN m
        Dim MuNeg As Double = AsNeg * fy * 0.9 * dNeg * 0.001
        Dim dV As Double = Math.Max(dPos, dNeg)
        Dim Vc As Double = 0.17 * Math.Sqrt(fc) * B * dV * 100           ' N
        Dim Vu As Double = Vc + Ashear * fy * 0.9 * dV                     ' N (A per length, cm2/m)

        ' actions of each element: the largest N, V and M of either sign among its points
        Dim Act As New Dictionary(Of Integer, Double())
        Dim Elem As Integer = -1
        For Each L As String In IO.File.ReadAllLines(Job & ".ACT")
            If L.StartsWith("ELEM") Then
                Elem = CInt(L.Substring(10, 19).Trim())
                Act(Elem) = New Double() {0, 0, 0, 0}
            ElseIf Elem >= 0 And L.Length >= 77 And Not L.StartsWith("*") And Not L.StartsWith("UNIT") Then
                Dim N As Double = Num(L.Substring(5, 12).Trim())
                Dim V As Double = Math.Max(Math.Abs(Num(L.Substring(17, 12).Trim())), Math.Abs(Num(L.Substring(29, 12).Trim())))
                ' the .ACT carries the program's sign of M, the opposite of the checker's (the program
                ' compares -M with the .COU envelope)
                Dim M As Double = -Num(L.Substring(53, 12).Trim())
                Dim A As Double() = Act(Elem)
                A(0) = Math.Max(A(0), Math.Abs(N)) : A(1) = Math.Max(A(1), Math.Abs(V))
                A(2) = Math.Max(A(2), M) : A(3) = Math.Max(A(3), -M)
            End If
        Next

        Dim Rat As New Text.StringBuilder
        Rat.Append("CONCRETE CHECKER STAND-IN: RATIOS FROM " & Job & ".CIN AND " & Job & ".ACT" & vbCrLf)
        Rat.Append("ELEMENT         RATIO           CAPACITY" & vbCrLf)
        For Each Range As Integer() In Ranges
            For e As Integer = Range(0) To Range(1)
                Dim A As Double() = If(Act.ContainsKey(e), Act(e), New Double() {0, 0, 0, 0})
                Dim RatioM As Double = A(0) / Nu + Math.Max(A(2) / MuPos, A(3) / MuNeg)
                Dim RatioV As Double = A(1) * 1000 / If(HasShear, Vu, Vc)
                Rat.Append(Line("ELEM " & e, 0, 0) & vbCrLf)
                If HasShear Then
                    Rat.Append(Line("N M V", A(0), A(1) * 1000) & vbCrLf)
                    Rat.Append(Line("VRD CONCRETE", 0, Vc, IsCircle) & vbCrLf)
                    Rat.Append(Line("VRD STIRRUPS I", 0, Vu, IsCircle) & vbCrLf)
                    Rat.Append(Line("VRD STIRRUPS J", 0, Vu, IsCircle) & vbCrLf)
                    Rat.Append(Line("RATIO SHEAR", RatioV, 0) & vbCrLf)
                    Rat.Append(Line("RATIO N M", RatioM, 0).Substring(0, 32) & Fld(Ashear, 8, "0.00000") & vbCrLf)
                    For k As Integer = 1 To 8
                        Rat.Append(Line("*", 0, 0) & vbCrLf)
                    Next
                Else
                    Rat.Append(Line("RATIO SHEAR", RatioV, 0) & vbCrLf)
                    Rat.Append(Line("VRD CONCRETE", 0, Vc) & vbCrLf)
                    Rat.Append(Line("RATIO N M", RatioM, 0).Substring(0, 32) & Fld(0, 8, "0.00000") & vbCrLf)
                    For k As Integer = 1 To 5
                        Rat.Append(Line("*", 0, 0) & vbCrLf)
                    Next
                End If
            Next
        Next
        IO.File.WriteAllText(Job & ".RAT", Rat.ToString())

        ' envelope: 100 points on the lines of the ratio rule |N|/Nu + |M|/Mu = 1 (compression),
        ' |N|/(As fy) + |M|/Mu = 1 (tension), so that at N = 0 it gives Mu
        Dim Cou As New Text.StringBuilder
        For k As Integer = 0 To 35
            Cou.Append("* CONCRETE CHECKER STAND-IN: N-M ENVELOPE OF THE SECTION (kN, kN m)" & vbCrLf)
        Next
        Dim Nt As Double = -AsAll * fy * 0.1
        For k As Integer = 0 To 99
            Dim t As Double = 2 * Math.PI * k / 100
            Dim s As Double = Math.Abs(Math.Cos(t)) + Math.Abs(Math.Sin(t))
            Dim Mk As Double = If(Math.Sin(t) >= 0, MuPos, MuNeg) * Math.Sin(t) / s
            Dim Nk As Double = If(Math.Cos(t) >= 0, -Nt, Nu) * Math.Cos(t) / s
            Cou.Append((k + 1).ToString().PadRight(6) & Fld(Nk, 13, "0.0000E+00") & " " & Fld(Mk, 13, "0.0000E+00") & vbCrLf)
        Next
        Cou.Append("END" & vbCrLf)
        IO.File.WriteAllText(Job & ".COU", Cou.ToString())
        Return 0
    End Function
End Module
