' Stand-in for the non-linear spring-model (elasto-plastic) engine, the three programs
' ParatieFiles\wgen.exe, PMain.exe and ppara.exe; the build copies this one program under the
' three names and it acts by the name it was started as. It does NOT solve what the real engine
' solves (no soil springs, no elasto-plastic iterations, no water, loads or soil changes): it
' only reads the .d the program writes, of it only the wall Leftwall (its "wall" and "BEAM"
' lines and the "geom" lines after "setwall Leftwall"), and gives every number by this rule:
'   * nodes every "delta" from the wall top to its bottom ("wall Leftwall X bottom top side");
'   * load: earth pressure at rest on the side of the higher ground of the step ("geom": the two
'     grounds, the left first when the wall line's side is 1, the right first when it is -1),
'     p(z) = K0 x sigma_v(z), sigma_v from the first unit weight of each layer ("Ldata",
'     "weight", "atrest"), acting from that ground down to the lower ground (the excavation);
'   * each support added so far ("ADD SPL_n"; elevation = 4th word of its first "SPL_n" line) takes
'     the load between the mid-points to its neighbours (the top one from the higher ground,
'     the lowest one down to the excavation);
'   * moment and shear by statics from the top down to the excavation; below it the moment
'     falls linearly to zero at the wall bottom (constant shear);
'   * displacement from the curvature M/EI (E of the wall beam's material, I = t^3/12), fixed
'     (no displacement, no rotation) at the excavation level, zero below it, positive toward
'     the lower ground when the left ground is the higher one;
'   * soil results: at-rest pressure on both sides below their ground, no water.
' wgen <job> kbd < <job>.d   keeps the model: writes <job>.INP (the .d without comment lines).
' PMain <job> <code>          solves: writes the result blocks to <job>.OUT (the code is ignored).
' ppara <folder><job> export  writes <job>.XYE (the blocks) and <job>.JOU (one line per step).
Module SpringEngine
    Private ReadOnly Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

    Function Main(ByVal Args() As String) As Integer
        Dim Name As String = IO.Path.GetFileNameWithoutExtension(Reflection.Assembly.GetEntryAssembly().Location).ToLowerInvariant()
        If Args.Length < 1 Then Return 1
        Dim Job As String = Args(0)
        Select Case Name
            Case "wgen"
                Dim Lines As New List(Of String)
                For Each L As String In IO.File.ReadAllLines(Job & ".d")
                    If L.Trim() <> "" And Not L.Trim().StartsWith("*") Then Lines.Add(L.Trim())
                Next
                IO.File.WriteAllLines(Job & ".INP", Lines)
            Case "pmain"
                IO.File.WriteAllText(Job & ".OUT", Solve(IO.File.ReadAllLines(Job & ".INP")))
            Case Else
                If Not IO.File.Exists(Job & ".OUT") Then Return 1
                Dim Out As String = IO.File.ReadAllText(Job & ".OUT")
                IO.File.WriteAllText(Job & ".XYE", Out)
                Dim Jou As String = "Spring-model engine stand-in" & vbCrLf & "Job: " & Job & vbCrLf
                For i As Integer = 1 To 7
                    Jou &= "*" & vbCrLf
                Next
                For i As Integer = 1 To CountSteps(Out)
                    Jou &= "Step " & i & " solved:YES" & vbCrLf
                Next
                IO.File.WriteAllText(Job & ".JOU", Jou)
        End Select
        Return 0
    End Function

    Private Function Num(ByVal s As String) As Double
        Return Double.Parse(s, Inv)
    End Function

    Private Function F(ByVal d As Double) As String
        Return d.ToString("0.000000E+00", Inv)
    End Function

    Private Function CountSteps(ByVal Out As String) As Integer
        Dim n As Integer = 0
        For Each L As String In Out.Split(New String() {vbCrLf}, StringSplitOptions.None)
            If L.StartsWith("\TITLE WALL Leftwall: DISPLACEMENTS AT STEP") Then n += 1
        Next
        Return n
    End Function

    Private Sub Block(ByVal sb As Text.StringBuilder, ByVal Title As String, ByVal Rows As List(Of String))
        sb.Append("\NEWDATA" & vbCrLf & "\TITLE " & Title & vbCrLf & "\NPOINTS " & Rows.Count & vbCrLf & "\START" & vbCrLf)
        For Each r As String In Rows
            sb.Append(r & vbCrLf)
        Next
        sb.Append("\END" & vbCrLf)
    End Sub

    Private Function Solve(ByVal Lines() As String) As String
        Dim Top, Bot, Delta, E, T As Double
        Dim LeftFirst As Boolean = True, OnLeft As Boolean = True
        Delta = 0.5 : E = 1 : T = 1
        Dim LayerTop As New List(Of Double), LayerW As New List(Of Double), LayerK0 As New List(Of Double)
        Dim Mats As New Dictionary(Of String, Double)(StringComparer.OrdinalIgnoreCase)
        Dim SupName As New List(Of String), SupZ As New List(Of Double)
        Dim StepGeom As New List(Of Double()), StepAdd As New List(Of List(Of String))
        For Each L As String In Lines
            Dim w() As String = L.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If w.Length = 0 Then Continue For
            Select Case w(0).ToLowerInvariant()
                Case "delta" : Delta = Num(w(1))
                Case "wall" : If w(1) = "Leftwall" Then Top = Num(w(4)) : Bot = Num(w(3)) : LeftFirst = Num(w(5)) > 0
                Case "setwall" : OnLeft = w(1) = "Leftwall"
                Case "ldata" : LayerTop.Add(Num(w(2))) : LayerW.Add(0) : LayerK0.Add(0.5)
                Case "weight" : LayerW(LayerW.Count - 1) = Num(w(1))
                Case "atrest" : LayerK0(LayerK0.Count - 1) = Num(w(1))
                Case "material", "mate" : If w.Length > 2 Then Mats(w(1)) = Num(w(2))
                Case "beam" : If w(2) = "Leftwall" And Mats.ContainsKey(w(5)) Then E = Mats(w(5))
                    If w(2) = "Leftwall" Then T = Num(w(6))
                Case "step" : StepGeom.Add(New Double() {Top, Top}) : StepAdd.Add(New List(Of String))
                Case "geom" : If StepGeom.Count > 0 And OnLeft Then StepGeom(StepGeom.Count - 1) = If(LeftFirst, New Double() {Num(w(1)), Num(w(2))}, New Double() {Num(w(2)), Num(w(1))})
                Case "add" : If StepAdd.Count > 0 Then StepAdd(StepAdd.Count - 1).Add(w(1).ToUpperInvariant())
                Case Else
                    If w.Length > 3 AndAlso w(1).ToUpperInvariant().StartsWith("SPL_") AndAlso Not SupName.Contains(w(1).ToUpperInvariant()) Then SupName.Add(w(1).ToUpperInvariant()) : SupZ.Add(Num(w(3)))
            End Select
        Next
        Dim EI As Double = E * T * T * T / 12
        Dim n As Integer = Math.Max(2, CInt(Math.Round((Top - Bot) / Delta)))
        Dim Z(n) As Double
        For i As Integer = 0 To n
            Z(i) = Top - i * (Top - Bot) / n
        Next
        Dim nSt As Integer = StepGeom.Count
        Dim Dx(n, nSt - 1), Mo(n, nSt - 1), Ve(n, nSt - 1), PL(n, nSt - 1), PR(n, nSt - 1), SupF(SupName.Count, nSt - 1) As Double
        Dim Active As New HashSet(Of String)
        For s As Integer = 0 To nSt - 1
            For Each a As String In StepAdd(s)
                Active.Add(a)
            Next
            Dim zHigh As Double = Math.Max(StepGeom(s)(0), StepGeom(s)(1))
            Dim zLow As Double = Math.Min(StepGeom(s)(0), StepGeom(s)(1))
            Dim LeftHigh As Boolean = StepGeom(s)(0) >= StepGeom(s)(1)
            ' pressures at rest on both sides, load on the high side between the two grounds
            Dim P(n) As Double
            For i As Integer = 0 To n
                PL(i, s) = AtRest(Z(i), StepGeom(s)(0), LayerTop, LayerW, LayerK0)
                PR(i, s) = AtRest(Z(i), StepGeom(s)(1), LayerTop, LayerW, LayerK0)
                If Z(i) >= zLow Then P(i) = If(LeftHigh, PL(i, s), PR(i, s))
            Next
            ' active supports in the loaded zone, top to bottom, and their tributary loads
            Dim Idx As New List(Of Integer)
            For k As Integer = 0 To SupName.Count - 1
                If Active.Contains(SupName(k)) And SupZ(k) <= zHigh And SupZ(k) >= zLow Then Idx.Add(k)
            Next
            Idx.Sort(Function(a, b) SupZ(b).CompareTo(SupZ(a)))
            For m As Integer = 0 To Idx.Count - 1
                Dim zA As Double = If(m = 0, zHigh, (SupZ(Idx(m - 1)) + SupZ(Idx(m))) / 2)
                Dim zB As Double = If(m = Idx.Count - 1, zLow, (SupZ(Idx(m)) + SupZ(Idx(m + 1))) / 2)
                For i As Integer = 0 To n - 1
                    Dim zc As Double = (Z(i) + Z(i + 1)) / 2
                    If zc <= zA And zc > zB Then SupF(Idx(m), s) += (P(i) + P(i + 1)) / 2 * (Z(i) - Z(i + 1))
                Next
            Next
            ' statics from the top down to the excavation
            Dim iCut As Integer = n
            For i As Integer = 0 To n
                If Z(i) >= zLow Then iCut = i
            Next
            For i As Integer = 1 To iCut
                Dim V As Double = 0, M As Double = 0
                For j As Integer = 0 To i - 1
                    Dim q As Double = (P(j) + P(j + 1)) / 2 * (Z(j) - Z(j + 1))
                    V += q
                    M += q * ((Z(j) + Z(j + 1)) / 2 - Z(i))
                Next
                For Each k As Integer In Idx
                    If SupZ(k) > Z(i) Then V -= SupF(k, s) : M -= SupF(k, s) * (SupZ(k) - Z(i))
                Next
                Mo(i, s) = M : Ve(i, s) = V
            Next
            For i As Integer = iCut + 1 To n
                Mo(i, s) = Mo(iCut, s) * (Z(i) - Bot) / (Z(iCut) - Bot)
                Ve(i, s) = Mo(iCut, s) / (Z(iCut) - Bot)
            Next
            ' displacement from M/EI, fixed at the excavation level
            Dim Rot As Double = 0
            For i As Integer = iCut - 1 To 0 Step -1
                Dim h As Double = Z(i) - Z(i + 1)
                Dim RotNew As Double = Rot + (Mo(i, s) + Mo(i + 1, s)) / 2 * h / EI
                Dx(i, s) = Dx(i + 1, s) + (Rot + RotNew) / 2 * h
                Rot = RotNew
            Next
            ' positive toward the lower ground when the left ground is the higher one
            If LeftHigh Then
                For i As Integer = 0 To n
                    Dx(i, s) = -Dx(i, s)
                Next
            End If
        Next

        Dim sb As New Text.StringBuilder
        Dim R As New List(Of String)
        For i As Integer = 0 To n
            Dim mx As Double = 0
            For s As Integer = 0 To nSt - 1
                If Math.Abs(Dx(i, s)) > Math.Abs(mx) Then mx = Dx(i, s)
            Next
            R.Add(F(mx) & " " & F(Z(i)))
        Next
        Block(sb, "WALL Leftwall: MIN/MAX DISPLACEMENTS - ALL STEPS INCLUDED", R)
        For s As Integer = 0 To nSt - 1
            R = New List(Of String)
            For i As Integer = 0 To n
                R.Add(F(Dx(i, s)) & " " & F(Z(i)))
            Next
            Block(sb, "WALL Leftwall: DISPLACEMENTS AT STEP " & (s + 1), R)
            ' beam rows: element ends, top node, a pair at each inner node, bottom node
            R = New List(Of String)
            For i As Integer = 0 To n - 1
                R.Add(F(Z(i)) & " " & F(-Mo(i, s)) & " " & F(-Ve(i, s)))
                R.Add(F(Z(i + 1)) & " " & F(-Mo(i + 1, s)) & " " & F(-Ve(i + 1, s)))
            Next
            Block(sb, "WALL Leftwall: RESULTS FOR BEAMS Leftwall_BEAM AT STEP " & (s + 1), R)
            R = New List(Of String)
            For i As Integer = 0 To n
                R.Add(F(Z(i)) & " " & F(PL(i, s)) & " " & F(PL(i, s) * Delta) & " " & F(0))
            Next
            Block(sb, "WALL Leftwall: RESULTS FOR SOIL 0_L AT STEP " & (s + 1), R)
            R = New List(Of String)
            For i As Integer = 0 To n
                R.Add(F(Z(i)) & " " & F(PR(i, s)) & " " & F(PR(i, s) * Delta) & " " & F(0))
            Next
            Block(sb, "WALL Leftwall: RESULTS FOR SOIL 0_R AT STEP " & (s + 1), R)
        Next
        For k As Integer = 0 To SupName.Count - 1
            R = New List(Of String)
            For s As Integer = 0 To nSt - 1
                R.Add(F(s + 1) & " " & F(SupF(k, s)))
            Next
            Block(sb, "RESULT HISTORY FOR SUPPORT    " & SupName(k) & " (stand-in)", R)
        Next
        ' soil element groups: resultant of the pressure at rest on each side, per step
        For Each Side As String In New String() {"0_L", "0_R"}
            R = New List(Of String)
            For s As Integer = 0 To nSt - 1
                Dim Res As Double = 0
                For i As Integer = 0 To n - 1
                    Res += (If(Side = "0_L", PL(i, s) + PL(i + 1, s), PR(i, s) + PR(i + 1, s))) / 2 * (Z(i) - Z(i + 1))
                Next
                R.Add(F(s + 1) & " " & F(Res) & " " & F(Dx(0, s)) & " " & F(0) & " " & F(Res) & " " & F(Res))
            Next
            Block(sb, "RESULT HISTORY FOR SOIL ELEMENT GROUP " & Side, R)
        Next
        Return sb.ToString()
    End Function

    ' K0 x vertical stress at elevation z below a ground at zG (zero above the ground)
    Private Function AtRest(ByVal z As Double, ByVal zG As Double, ByVal LayerTop As List(Of Double), ByVal LayerW As List(Of Double), ByVal LayerK0 As List(Of Double)) As Double
        If z >= zG Or LayerTop.Count = 0 Then Return 0
        Dim Sv As Double = 0, K0 As Double = LayerK0(0)
        For k As Integer = 0 To LayerTop.Count - 1
            Dim zT As Double = If(k = 0, Double.MaxValue, LayerTop(k))
            Dim zB As Double = If(k = LayerTop.Count - 1, Double.MinValue, LayerTop(k + 1))
            Dim a As Double = Math.Min(zT, zG), b As Double = Math.Max(zB, z)
            If a > b Then Sv += LayerW(k) * (a - b)
            If z <= zT And z > zB Then K0 = LayerK0(k)
        Next
        Return K0 * Sv
    End Function
End Module
