' Stand-in for the steel member checker stlw\steelw.exe. It does NOT check what the real checker
' checks (no buckling, no lateral-torsional buckling, no section classes, no code rules, no
' interaction formulas of a code): it reads the <job>.STW and the <job>.ACT it names and gives
' each number by this rule:
'   * section of each ELEMEN from its "shape" record (lengths in the UNITS of the .STW): area
'     A = AREA (else from the plates: 2 Bs Es + (HT - 2 Es) A for an H, pi (HT - A) A for a TUBO);
'     modulus S = WPLX, else WEX, else JX / (HT / 2), else from the plates of an H;
'     shear area Av = AVY, else HT x web (A) for an H or channel, 2 A / pi for a TUBO;
'   * steel grade fy from the MATERIAL name: its first number, in MPa when 100 or more, in ksi
'     below (A-36 gives 36 ksi = 248 MPa, S355 gives 355 MPa), 275 MPa when the name has none;
'     turned into the force and length UNITS of the .STW (kN and m, or kip and ft);
'   * capacities Np = A fy, Mp = S fy, Vp = Av fy / sqrt(3); at each point of the element's
'     actions (.ACT, N at columns 6-17, shears at 18-41, moment M2 at 54-65) the ratio is
'     |N| / Np + |M| / Mp and the shear ratio |V| / Vp.
' steelw <job> <code>   writes <job>.ERT: for each ELEMEN in the order of the .STW a block that
' starts with a line HEAD, five header lines, then for each pair of action points (the I and J
' positions of one wall node) two records of five lines: the data line (point number at columns
' 17-24, M and N in 8-character fields from column 33), a blank line, the line with the shear
' ratio at columns 25-32 and the ratio at columns 41-48, the moment capacity in kN m x 1,000,000
' and the shear capacity in kN x 1,000 at columns 29-48; the block ends with ENDCHECK (no zone
' records). The .ACT is the one named by "FILE ACTIONS=", in the current folder the caller sets.
' The code argument is ignored.
Module SteelChecker
    Private ReadOnly Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

    Private Function Num(ByVal s As String) As Double
        Return Double.Parse(s.Trim().TrimEnd(","c).Replace(",", "."), Inv)
    End Function

    Private Function Fld(ByVal d As Double, ByVal Width As Integer, ByVal Format As String) As String
        Return d.ToString(Format, Inv).PadLeft(Width).Substring(0, Width)
    End Function

    Private Function Value(ByVal Props As Dictionary(Of String, Double), ByVal Key As String) As Double
        If Props.ContainsKey(Key) Then Return Props(Key)
        Return 0
    End Function

    Function Main(ByVal Args() As String) As Integer
        If Args.Length < 1 Then Return 1
        Dim Job As String = Args(0).Replace("\"c, IO.Path.DirectorySeparatorChar)
        Dim FyUnit As Double = 1000, MUnit As Double = 1, FUnit As Double = 1 ' kN/m2 per MPa; kN m and kN per capacity unit
        Dim ActFile As String = Job & ".ACT"
        Dim Shapes As New Dictionary(Of String, Dictionary(Of String, Double))
        Dim ShapeType As New Dictionary(Of String, String)
        Dim Elements As New List(Of String())  ' name, shape, material
        Dim Record As String = ""
        Dim StwLines As New List(Of String)
        ' shape records go on over the next line when they end with a comma
        For Each L As String In IO.File.ReadAllLines(Job & ".STW")
            If Record <> "" Then
                Record &= " " & L.Trim()
            Else
                Record = L.Trim()
            End If
            If Record.ToLowerInvariant().StartsWith("shape ") And Record.EndsWith(",") Then Continue For
            StwLines.Add(Record)
            Record = ""
        Next
        For Each L As String In StwLines
            Dim U As String = L.ToUpperInvariant()
            If U.StartsWith("UNITS") And U.Contains("KIP") Then
                FyUnit = 20.885 : MUnit = 1.3558 : FUnit = 4.4482 ' kip/ft2 per MPa; kN m per kip ft, kN per kip
            ElseIf U.StartsWith("FILE ACTIONS=") Then
                ActFile = L.Substring(13).Trim() ' in the current folder, set by the caller
            ElseIf U.StartsWith("SHAPE ") Then
                Dim Props As New Dictionary(Of String, Double)
                Dim Name As String = L.Split("'"c)(1)
                Dim w() As String = L.Substring(L.LastIndexOf("'") + 1).Replace("= ", "=").Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                For Each Pair As String In w
                    Dim kv() As String = Pair.Split("="c)
                    If kv.Length <> 2 Then Continue For
                    If kv(0).ToUpperInvariant() = "TYPE" Then
                        ShapeType(Name) = kv(1).ToUpperInvariant()
                    Else
                        Props(kv(0).ToUpperInvariant()) = Num(kv(1))
                    End If
                Next
                Shapes(Name) = Props
            ElseIf U.StartsWith("ELEMEN") Then
                Elements.Add(New String() {L.Split("'"c)(1), "", ""})
            ElseIf U.StartsWith("SHAPE=") And Elements.Count > 0 Then
                Elements(Elements.Count - 1)(1) = L.Split("'"c)(1)
            ElseIf U.StartsWith("MATERIAL=") And Elements.Count > 0 Then
                Elements(Elements.Count - 1)(2) = L.Split("'"c)(1)
            End If
        Next

        ' actions of each element: N, V, M at each point
        Dim Act As New Dictionary(Of String, List(Of Double()))
        Dim Elem As String = ""
        For Each L As String In IO.File.ReadAllLines(ActFile)
            If L.StartsWith("ELEM") Then
                Elem = L.Substring(10, 19).Trim()
                Act(Elem) = New List(Of Double())
            ElseIf Elem <> "" And L.Length >= 77 And Not L.StartsWith("*") Then
                Act(Elem).Add(New Double() {Num(L.Substring(5, 12)), Math.Max(Math.Abs(Num(L.Substring(17, 12))), Math.Abs(Num(L.Substring(29, 12)))), Num(L.Substring(53, 12))})
            End If
        Next

        Dim Ert As New Text.StringBuilder
        For Each E As String() In Elements
            Dim P As Dictionary(Of String, Double) = If(Shapes.ContainsKey(E(1)), Shapes(E(1)), New Dictionary(Of String, Double))
            Dim T As String = If(ShapeType.ContainsKey(E(1)), ShapeType(E(1)), "H")
            Dim HT As Double = Value(P, "HT"), tw As Double = Value(P, "A")
            Dim Bs As Double = Value(P, "BS"), Es As Double = Value(P, "ES")
            Dim A As Double = Value(P, "AREA")
            If A <= 0 Then A = If(T = "TUBO", Math.PI * (HT - tw) * tw, 2 * Bs * Es + (HT - 2 * Es) * tw)
            Dim S As Double = Value(P, "WPLX")
            If S <= 0 Then S = Value(P, "WEX")
            If S <= 0 And Value(P, "JX") > 0 Then S = Value(P, "JX") / (HT / 2)
            If S <= 0 Then S = Bs * Es * (HT - Es) + tw * (HT - 2 * Es) ^ 2 / 4
            Dim Av As Double = Value(P, "AVY")
            If Av <= 0 Then Av = If(T = "TUBO", 2 * A / Math.PI, HT * tw)
            Dim Grade As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(E(2), "[0-9]+(\.[0-9]+)?")
            Dim fy As Double = 275
            If Grade.Success Then
                fy = Double.Parse(Grade.Value, Inv)
                If fy < 100 Then fy *= 6.895
            End If
            fy *= FyUnit
            Dim Np As Double = A * fy, Mp As Double = S * fy, Vp As Double = Av * fy / Math.Sqrt(3)

            Ert.Append("HEAD" & vbCrLf)
            Ert.Append("STEEL CHECKER STAND-IN: ELEMENT " & E(0) & ", SHAPE " & E(1) & ", MATERIAL " & E(2) & vbCrLf)
            Ert.Append("A=" & Fld(A, 12, "0.000E+00") & " S=" & Fld(S, 12, "0.000E+00") & " AV=" & Fld(Av, 12, "0.000E+00") & " FY=" & Fld(fy, 12, "0.000E+00") & vbCrLf)
            Ert.Append("RATIO = |N|/(A FY) + |M|/(S FY), SHEAR RATIO = |V|/(AV FY/SQRT(3))" & vbCrLf)
            Ert.Append("POINT, M, N; SHEAR RATIO, RATIO; MP x 1000000; VP x 1000" & vbCrLf)
            Ert.Append("*" & vbCrLf)
            Dim Pts As List(Of Double()) = If(Act.ContainsKey(E(0)), Act(E(0)), New List(Of Double()))
            For k As Integer = 0 To Pts.Count - 1
                Dim N As Double = Pts(k)(0), V As Double = Pts(k)(1), M As Double = Pts(k)(2)
                Dim Ratio As Double = If(Np > 0, Math.Abs(N) / Np, 0) + If(Mp > 0, Math.Abs(M) / Mp, 0)
                Dim RatioV As Double = If(Vp > 0, V / Vp, 0)
                Ert.Append("POINT".PadRight(16) & Fld(k + 1, 8, "0") & "        " & Fld(M, 8, "0.00") & Fld(M, 8, "0.00") & Fld(M, 8, "0.00") & Fld(N, 8, "0.00") & Fld(N, 8, "0.00") & Fld(N, 8, "0.00") & vbCrLf)
                Ert.Append(" " & vbCrLf)
                Ert.Append("RATIOS".PadRight(24) & Fld(Math.Min(RatioV, 999), 8, "0.0000") & "        " & Fld(Math.Min(Ratio, 999), 8, "0.0000") & vbCrLf)
                Ert.Append("MP x 1000000".PadRight(28) & Fld(Math.Round(Mp * MUnit * 1000000), 20, "0") & vbCrLf)
                Ert.Append("VP x 1000".PadRight(28) & Fld(Math.Round(Vp * FUnit * 1000), 20, "0") & vbCrLf)
            Next
            Ert.Append("ENDCHECK " & E(0) & vbCrLf)
        Next
        IO.File.WriteAllText(Job & ".ERT", Ert.ToString())
        Return 0
    End Function
End Module
