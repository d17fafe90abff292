' Models a concrete slab section as a Slab record and provides the operations that act on it.
' Paired stiffness formulas convert between an end displacement and a section force: Slab_R and
' Slab_Dx. The module also prints a data table, draws the slab in plan, moves slabs between
' records and text, fills grid rows, sums bar areas and reads interaction envelopes. Each
' reinforcement layer is stored across parallel arrays that SlabResetReinforcementLayers keeps the
' same length. Most routines index layer 0 directly, so that routine must have sized the arrays
' first. The text writer and reader must list fields in the same order under the same version
' thresholds.
Imports System.Math
Module MOD_Slabs


    ''' <summary>
    ''' One slab section: geometry, materials, strength limits, reinforcement per layer and the
    ''' interaction envelope. Most routines read layer 0 of the layer arrays, so those arrays must
    ''' be allocated before use.
    ''' </summary>
    Structure Slab
        Dim Name As String
        Dim Section As String
        Dim IsRect As Boolean
        Dim IsTbeam As Boolean
        Dim IsCustom As Boolean
        Dim MyColor As System.Drawing.Color
        Dim E As Double
        Dim Ixx As Double
        Dim Iyy As Double
        Dim A As Double
        Dim Tf As Double
        Dim Tw As Double
        Dim Bf As Double
        Dim Bw As Double
        Dim D As Double
        ''' <summary>
        ''' Ctop, Cbot, NRtop, NRbot, RTop, RBot, AsTop and AsBot are parallel per-layer arrays:
        ''' index i on the top side describes the same layer in each one.
        ''' SlabResetReinforcementLayers resizes them together.
        ''' </summary>
        Dim Ctop() As Double
        Dim Cbot() As Double

        Dim NRtop() As Double
        Dim NRbot() As Double

        Dim RTop() As Rebar
        Dim RBot() As Rebar

        Dim AsTop() As Double
        Dim AsBot() As Double

        Dim UseMultipleLayers As Boolean
        ''' <summary>
        ''' Upper bounds of the layer arrays rather than counts: 0 means a single layer.
        ''' SlabToString, StringToSlab and CopySlab set them from RTop and RBot.
        ''' </summary>
        Dim nLtop As Integer
        Dim nLbot As Integer

        Dim W As Double
        Dim Fc As Double
        Dim Fy As Double
        Dim Fall As Double
        Dim Fmax As Double
        Dim Mmax As Double
        Dim Rv As Rebar
        Dim Sv As Double
        Dim Sh As Double
        Dim IsSpiral As Boolean
        '-------------------
        Dim ConcMatIndex As Integer
        Dim RebarMatIndex As Integer
        '------------------
        Dim Menv() As Double
        Dim Nenv() As Double
        Dim TreatAsSlab As Boolean

    End Structure
    ''' <summary>
    ''' Turns a displacement dx into a force-like result: (dx - dShrink) × transformed area × E / (L
    ''' × 12), floored at zero and capped at Fmax. Slab_Dx inverts it, so a force from here fed back
    ''' there returns dx whenever the cap does not bind.
    ''' </summary>
    Function Slab_R(ByVal MyN As Integer, ByVal dx As Double, ByRef MySL As Slab, L As Double, Lu As Double, dShrink As Double) As Double 'Ok
        '----------------
        'Slap Inertia calculated from cracked section
        '----------------
        Dim Ieff As Double
        Dim temp As Double, myC As Double

        ' Only the part of dx beyond dShrink counts, and a smaller dx gives zero. For example, dx
        ' 0.5 and dShrink 0.1 leave 0.4.
        temp = Math.Max(dx - dShrink, 0.0)
        ' Transformed area: the net concrete area plus the bar area of layer 0 scaled by 29000/E.
        ' Example: A 100, AsBot 1, AsTop 1, E 3000 gives 98 + 2 × 29000/3000 ≈ 117.33.
        myC = (MySL.A - MySL.AsBot(0) - MySL.AsTop(0)) + (MySL.AsBot(0) + MySL.AsTop(0)) * 29000 / MySL.E

        Try
            ' Continuing the example with L 10 (120 after × 12): 0.4 × 117.33 × 3000 / 120 ≈
            ' 1173.3, then capped at Fmax.
            Ieff = temp * myC * MySL.E / (L * 12.0)
        Catch ex As Exception
            Ieff = 0.0
        End Try

        Ieff = Math.Max(Ieff, 0.0)
        ' The result is floored at zero and then capped at Fmax, so it never exceeds Fmax.
        Ieff = Math.Min(Ieff, MySL.Fmax)
        Return Ieff

    End Function

    ''' <summary>
    ''' Inverse of Slab_R: turns a force MyR back into a displacement, adding dShrink back. A
    ''' non-negative MyR uses the full transformed area. A negative MyR uses only the scaled bar
    ''' area, which is far stiffer per unit of force, so it gives a larger negative displacement.
    ''' </summary>
    Function Slab_Dx(ByVal MyN As Integer, ByVal MyR As Double, ByRef MySL As Slab, L As Double, Lu As Double, dShrink As Double) As Double 'Ok
        '-------------------------
        ' Evaluate the Cracked Inertia at the end of each section
        '-------------------------
        Dim MyD As Double
        Dim MyC As Double
        If MyR >= 0 Then
            ' MyR is ByVal, so capping at Fmax changes only the local value. It keeps the round
            ' trip consistent with the cap Slab_R applies.
            MyR = Math.Min(MyR, MySL.Fmax)
            '--- Cracked section
            MyC = (MySL.A - MySL.AsBot(0) - MySL.AsTop(0)) + (MySL.AsBot(0) + MySL.AsTop(0)) * 29000 / MySL.E
        Else
            MyC = (MySL.AsBot(0) + MySL.AsTop(0)) * 29000 / MySL.E

        End If

        Try
            ' With the Slab_R example, 1173.3 × 120 / (117.33 × 3000) = 0.4, plus dShrink 0.1
            ' gives back dx 0.5.
            MyD = MyR * (L * 12.0) / (MyC * MySL.E) + dShrink
        Catch
            MyD = 0
        End Try
        Return MyD
    End Function
    ''' <summary>
    ''' Draws a slab data table on the print page and returns a height for the caller's layout. The
    ''' layout has a title, one boxed column per field with a two-line header of name and unit, and
    ''' one 20-unit row per slab. st(field, row) holds the text: row 0 is field names, row 1 units,
    ''' and rows 2 to nR the slabs.
    ''' </summary>
    Public Function PrintSlabs(ByVal MySL() As Slab, ByVal MyXo As Integer, ByVal MyYo As Integer, ByRef ev As System.Drawing.Printing.PrintPageEventArgs, ByRef MyI As ProjectInformation) As Integer 'ok

        ' nR is the last table row: slab count plus 1. For three slabs the upper bound is 2, so nR
        ' is 4 and data fills rows 2 to 4.
        Dim nR As Integer = MySL.GetUpperBound(0) + 2
        Dim i, k As Integer
        Dim TopLeft As New PointF
        Dim BottomRight As New PointF
        '---------------------------------
        Dim Yoffset As Integer = 14
        Dim Ypos As Double = MyYo
        Dim Xpos As Double = MyXo
        Dim MyFont As New Font("Arial", Yoffset, FontStyle.Bold)
        Dim MyPen As New Pen(System.Drawing.Color.Black)
        Dim MyRectangle As Rectangle
        Dim TextCenter As Double
        Dim X, Y As Single
        Dim W, H As Single
        Dim RectX As Single
        Dim TextX As Integer
        Dim i_iR As Integer
        Dim s As String
        Dim MyBrush As New SolidBrush(System.Drawing.Color.Black)
        Dim st(15, nR) As String
        Dim PosX As Integer
        Dim V(15) As Integer
        '--------------------------------------

        st(1, 0) = "Name"
        st(2, 0) = "Shape"
        st(3, 0) = "Fy "
        st(4, 0) = "Fc'"

        st(5, 0) = "D"
        st(6, 0) = "B"
        st(7, 0) = "Bw"
        st(8, 0) = "tf"
        st(9, 0) = "Ctop"
        st(10, 0) = "Cbot"

        st(11, 0) = "AsTop"
        st(12, 0) = "AsBot"
        st(13, 0) = "A"

        st(14, 0) = "Pmax"
        st(15, 0) = "Mmax"
        '-----------------------------------------
        Select Case MyI.UnitSystem

            ' Unit system 1 labels inch-kip units and 2 labels cm-kN units; the values themselves
            ' are printed as stored, without conversion.
            Case 1
                st(1, 1) = "  "
                st(2, 1) = " "
                st(3, 1) = "(ksi)"
                st(4, 1) = "(ksi)"

                st(5, 1) = "(in)"
                st(6, 1) = "(in)"
                st(7, 1) = "(in)"
                st(8, 1) = "(in)"
                st(9, 1) = "(in)"
                st(10, 1) = "(in)"

                st(11, 1) = "(in2)"
                st(12, 1) = "(in2)"
                st(13, 1) = "(in2) "
                st(14, 1) = "(k) "
                st(15, 1) = "(k-ft)"

            Case 2
                st(1, 1) = "  "
                st(2, 1) = " "
                st(3, 1) = "(MPa)"
                st(4, 1) = "(MPa)"

                st(5, 1) = "(cm)"
                st(6, 1) = "(cm)"
                st(7, 1) = "(cm)"
                st(8, 1) = "(cm)"
                st(9, 1) = "(cm)"
                st(10, 1) = "(cm)"

                st(11, 1) = "(cm2)"
                st(12, 1) = "(cm2)"
                st(13, 1) = "(cm2) "
                st(14, 1) = "(kN) "
                st(15, 1) = "(kN-m)"
        End Select
        '--------------------------------------
        For i = 2 To nR
            k = i - 2
            st(1, i) = MySL(k).Name
            '-------
            If MySL(k).IsRect Then s = "Rect"
            If MySL(k).IsTbeam Then s = "T-beam"
            If MySL(k).IsCustom Then s = "Custom"
            st(2, i) = s
            '------
            st(3, i) = Math.Round(MySL(k).Fy, 1)
            st(4, i) = Math.Round(MySL(k).Fc, 1)
            st(5, i) = Math.Round(MySL(k).D, 1)
            st(6, i) = Math.Round(MySL(k).Bf, 1)
            ' Web width and flange thickness only apply to T-beams and are written unrounded;
            ' other shapes show N/A.
            If MySL(k).IsTbeam Then
                st(7, i) = MySL(k).Bw
                st(8, i) = MySL(k).Tf
            Else
                st(7, i) = "N/A"
                st(8, i) = "N/A"
            End If
            ' Only the first layer's Ctop, Cbot and bar areas are printed, even when a slab has
            ' several layers.
            st(9, i) = Math.Round(MySL(k).Ctop(0), 1)
            st(10, i) = Math.Round(MySL(k).Cbot(0), 1)
            st(11, i) = Math.Round(MySL(k).AsTop(0), 1)
            st(12, i) = Math.Round(MySL(k).AsBot(0), 1)
            st(13, i) = Math.Round(MySL(k).A, 1)
            st(14, i) = Math.Round(MySL(k).Fmax, 1)
            st(15, i) = Math.Round(MySL(k).Mmax, 1)

        Next
        '-------------------------------------
        V(1) = 80
        For i_iR = 2 To 15
            V(i_iR) = 40
        Next
        '-------------------------
        MyFont.Dispose()
        MyFont = New Font("Times New Roman", 12, FontStyle.Underline)
        s = "Table: Concrete Slab Data"
        ev.Graphics.DrawString(s, MyFont, MyBrush, Xpos, Ypos)
        Ypos += 25
        X = Xpos
        TextX = Xpos
        ' TextX adds the previous column's width before each column, so column n starts at Xpos
        ' plus the widths of columns 1 to n-1. V(0) is 0 so the first column starts at Xpos.
        V(0) = 0
        For i_iR = 1 To 15
            W = V(i_iR)
            H = 40
            TextX = TextX + V(i_iR - 1)
            X = TextX
            Y = Ypos
            ev.Graphics.DrawRectangle(MyPen, X, Y, W, H)
            MyFont.Dispose()
            MyFont = New Font("Times New Roman", 8, FontStyle.Italic)
            ' Centres text roughly by subtracting 2.5 per character, about half a character width
            ' at 8 points; data cells below use 3 per character.
            PosX = X + W / 2 - st(i_iR, 0).Length * 2.5
            ev.Graphics.DrawString(st(i_iR, 0), MyFont, MyBrush, PosX, Ypos + 10)
            MyFont.Dispose()
            MyFont = New Font("Times New Roman", 8, FontStyle.Regular)
            PosX = X + W / 2 - st(i_iR, 1).Length * 2.5
            ev.Graphics.DrawString(st(i_iR, 1), MyFont, MyBrush, PosX, Ypos + 25)

            '----------------------------------------
            For i = 2 To nR
                ' Data row i sits below the 40-high header box, 20 units per row.
                RectX = Y + H + 20 * (i - 2)
                ev.Graphics.DrawRectangle(MyPen, X, RectX, W, 20)
                PosX = X + W / 2 - st(i_iR, i).Length * 3
                ev.Graphics.DrawString(st(i_iR, i), MyFont, MyBrush, PosX, RectX + 5)

            Next
        Next
        MyFont.Dispose()
        MyPen.Dispose()
        MyBrush.Dispose()
        ' Returned height is the 40-unit header plus 20 per row counted as nR. With three slabs
        ' that is 40 + 80 = 120; the 25-unit title offset is not included.
        Return H + 20 * nR
    End Function

    '-----------------------------------------------
    Sub CopySlab(ByVal S1 As Slab, ByRef S2 As Slab) '
        Dim i, i1, i2 As Integer
        Dim e As Exception
        S2.TreatAsSlab = S1.TreatAsSlab

        ' If RTop or RBot is not allocated, GetUpperBound throws. Both bounds then fall back to 0
        ' and S1's local copy gets one-layer arrays, so the copy loops read default values instead
        ' of failing.
        Try
            i1 = S1.RTop.GetUpperBound(0)
            i2 = S1.RBot.GetUpperBound(0)
        Catch ex As Exception
            i1 = 0
            i2 = 0
            Dim n1 As Integer = 0
            Dim n2 As Integer = 0
            SlabResetReinforcementLayers(S1, n1, n2)

        End Try

        ' Recomputed from the actual array bounds so the nLtop and nLbot copied to S2 agree with
        ' the layers actually copied.
        S1.nLtop = i1
        S1.nLbot = i2

        ' ReDim Preserve allocates new arrays, so after this S2's layer arrays are separate from
        ' S1's and writing layers into S2 never changes S1.
        SlabResetReinforcementLayers(S2, i1, i2)
        S2.Name = S1.Name
        S2.Section = S1.Section
        S2.IsRect = S1.IsRect
        S2.IsTbeam = S1.IsTbeam
        S2.IsCustom = S1.IsCustom
        S2.MyColor = S1.MyColor
        S2.E = S1.E
        S2.Ixx = S1.Ixx
        S2.Iyy = S1.Iyy
        S2.A = S1.A
        S2.Tf = S1.Tf
        S2.Tw = S1.Tw
        S2.Bf = S1.Bf
        S2.Bw = S1.Bw
        S2.D = S1.D
        S2.UseMultipleLayers = S1.UseMultipleLayers
        S2.nLtop = S1.nLtop
        S2.nLbot = S1.nLbot
        S2.W = S1.W
        S2.Fc = S1.Fc
        S2.Fy = S1.Fy
        S2.Fall = S1.Fall
        S2.Fmax = S1.Fmax
        S2.Mmax = S1.Mmax
        S2.Rv = S1.Rv
        S2.Sv = S1.Sv
        S2.Sh = S1.Sh
        S2.IsSpiral = S1.IsSpiral
        S2.ConcMatIndex = S1.ConcMatIndex
        S2.RebarMatIndex = S1.RebarMatIndex
        ' Assumes AsTop, Ctop and NRtop on S1 are at least as long as RTop; the same holds for the
        ' bottom arrays against RBot.
        For i = 0 To i1
            S2.AsTop(i) = S1.AsTop(i)
            S2.Ctop(i) = S1.Ctop(i)
            S2.RTop(i) = S1.RTop(i)
            S2.NRtop(i) = S1.NRtop(i)
        Next

        For i = 0 To i2
            S2.AsBot(i) = S1.AsBot(i)
            S2.Cbot(i) = S1.Cbot(i)
            S2.RBot(i) = S1.RBot(i)
            S2.NRbot(i) = S1.NRbot(i)
        Next
    End Sub

    ''' <summary>
    ''' Sizes all eight per-layer arrays to upper bounds nT and nB, keeping existing layers and
    ''' dropping any above the new bound. Negative bounds are raised to 0, and because nT and nB are
    ''' ByRef the caller's variables see that clamp. New slots start at default values.
    ''' </summary>
    Sub SlabResetReinforcementLayers(ByRef S As Slab, ByRef nT As Integer, ByRef nB As Integer)
        nT = Math.Max(nT, 0)
        nB = Math.Max(nB, 0)
        ReDim Preserve S.AsTop(nT)
        ReDim Preserve S.Ctop(nT)
        ReDim Preserve S.NRtop(nT)
        ReDim Preserve S.RTop(nT)
        ReDim Preserve S.AsBot(nB)
        ReDim Preserve S.Cbot(nB)
        ReDim Preserve S.NRbot(nB)
        ReDim Preserve S.RBot(nB)
    End Sub

    '----------------------------------------
    Sub SlabToString(ByRef e As String, ByRef S As Slab, ByRef DIVS As String, Optional ByVal MyVER As Double = Double.MaxValue)
        '--- Changes must be applied also in the loading MODULE
        Dim i As Integer
        Dim nTop, nBot As Double
        ' Record layout: name line, section line, one line of fixed fields ending with W, material
        ' indices, TreatAsSlab, layer bounds with the flag, one line per top layer, one per bottom
        ' layer, the Rv line, then the Sh and Sv line; MyVER (a file version) leaves out the blocks that
        ' StringToSlab reads only from later versions. Layer 0 is written twice. Blank names
        ' become a single space so no field is empty, and because S is ByRef this changes the
        ' caller's slab.
        If S.Name = "" Then S.Name = " "
        If S.Section = "" Then S.Section = " "
        e += S.Name + vbCrLf
        e += S.Section + vbCrLf
        e += S.A & DIVS
        e += S.AsBot(0) & DIVS
        e += S.AsTop(0) & DIVS
        e += S.Bf & DIVS
        e += S.Bw & DIVS
        e += S.Cbot(0) & DIVS
        e += S.Ctop(0) & DIVS
        e += S.D & DIVS
        e += S.E & DIVS
        e += S.Fc & DIVS
        e += S.Fy & DIVS
        e += S.Fall & DIVS
        e += S.Fmax & DIVS
        e += S.IsCustom & DIVS
        e += S.IsRect & DIVS
        e += S.IsTbeam & DIVS
        e += S.Ixx & DIVS
        e += S.Iyy & DIVS
        e += S.Mmax & DIVS
        e += S.MyColor.ToArgb & DIVS
        e += S.NRbot(0) & DIVS
        e += S.NRtop(0) & DIVS
        If S.RBot(0).Name = "" Then S.RBot(0).Name = " "
        If S.RTop(0).Name = "" Then S.RTop(0).Name = " "
        If S.Rv.Name = "" Then S.Rv.Name = " "
        e += S.RBot(0).Ast & DIVS
        e += S.RBot(0).D & DIVS
        e += S.RBot(0).Name & DIVS
        e += S.RTop(0).Ast & DIVS
        e += S.RTop(0).D & DIVS
        e += S.RTop(0).Name & DIVS
        e += S.Tf & DIVS
        e += S.Tw & DIVS
        e += S.W & vbCrLf
        '---
        If MyVER >= 8.08 Then
            ' Material indices exist only from version 8.08 on. For example, MyVER 8.1 writes them
            ' but not TreatAsSlab (8.122) or any later block.
            e += S.ConcMatIndex & DIVS
            e += S.RebarMatIndex & vbCrLf
        End If
        If MyVER >= 8.122 Then e += S.TreatAsSlab & vbCrLf
        '----
        nTop = S.RTop.GetUpperBound(0)
        nBot = S.RBot.GetUpperBound(0)
        S.nLtop = nTop
        S.nLbot = nBot

        If nTop > 0 Or nBot > 0 Then
            S.UseMultipleLayers = True
        Else
            S.UseMultipleLayers = False
        End If
        ' Versions below 8.151 skip the layer block, and RvLines then returns early because they
        ' are also below 8.152.
        If MyVER < 8.151 Then GoTo RvLines
        ' Layer header: top bound, bottom bound, flag. The reader uses the bounds to size its
        ' arrays before reading the layer lines.
        e += nTop & DIVS & nBot & DIVS & S.UseMultipleLayers & vbCrLf

        For i = 0 To nTop
            e += S.Ctop(i) & DIVS
            e += S.RTop(i).Name & DIVS
            e += S.RTop(i).Ast & DIVS
            e += S.RTop(i).D & DIVS
            e += S.NRtop(i) & DIVS
            e += S.AsTop(i) & vbCrLf
        Next
        For i = 0 To nBot
            e += S.Cbot(i) & DIVS
            e += S.RBot(i).Name & DIVS
            e += S.RBot(i).Ast & DIVS
            e += S.RBot(i).D & DIVS
            e += S.NRbot(i) & DIVS
            e += S.AsBot(i) & vbCrLf
        Next
        '--------------------------------------------
RvLines:
        If MyVER < 8.152 Then Exit Sub
        e += S.Rv.Ast & DIVS
        e += S.Rv.D & DIVS
        e += S.Rv.Name & vbCrLf
        e += S.Sh & DIVS
        e += S.Sv & vbCrLf
    End Sub

    ''' <summary>
    ''' Reads one slab written by SlabToString from e, starting at character nST, and returns the
    ''' position just past it. A caller can read consecutive slabs by feeding each returned position
    ''' into the next call. Fields missing from older versions get defaults.
    ''' </summary>
    Function StringToSlab(ByRef e As String, ByVal nST As Integer, ByRef S As Slab, ByRef DIVS As String, ByRef MyVER As Double) As Integer
        Dim i, nR As Integer
        Dim nEnd As Integer
        Dim temp As String
        ' nEnd is the last valid index of e and bounds every field search.
        nEnd = e.Length - 1
        S.nLbot = 0
        S.nLtop = 0
        S.UseMultipleLayers = False

        ' Starts from one layer per side so the layer-0 fields in the fixed line have slots, even
        ' for versions with no layer block.
        SlabResetReinforcementLayers(S, 0, 0)
        nR = nST

        '--- Changes must be applied also in the saving MODULE
        '
        temp = GetTextToChar(e, nR, nEnd, vbCrLf, True)
        S.Name = temp
        ' After each field the position moves by the text's length plus the delimiter's: 2 for
        ' CRLF, 1 for DIVS. This assumes DIVS is a single character.
        nR += temp.Length + 2
        temp = GetTextToChar(e, nR, nEnd, vbCrLf, True)
        S.Section = temp
        nR += temp.Length + 2
        '
        temp = GetTextToChar(e, nR, nEnd, DIVS, True)
        ' Text is assigned to numeric and Boolean fields by implicit conversion, so a field that
        ' does not parse throws and ends the whole read.
        S.A = temp
        nR += temp.Length + 1
        '
        temp = GetTextToChar(e, nR, nEnd, DIVS, True)
        S.AsBot(0) = temp
        nR += temp.Length + 1
        '
        temp = GetTextToChar(e, nR, nEnd, DIVS, True)
        S.AsTop(0) = temp
        nR += temp.Length + 1
        '
        temp = GetTextToChar(e, nR, nEnd, DIVS, True)
        S.Bf = temp
        nR += temp.Length + 1
        '
        temp = GetTextToChar(e, nR, nEnd, DIVS, True)
        S.Bw = temp
        nR += temp.Length + 1
        '
        temp = GetTextToChar(e, nR, nEnd, DIVS, True)
        S.Cbot(0) = temp
        nR += temp.Length + 1
        '
        temp = GetTextToChar(e, nR, nEnd, DIVS, True)
        S.Ctop(0) = temp
        nR += temp.Length + 1
        '
        temp = GetTextToChar(e, nR, nEnd, DIVS, True)
        S.D = temp
        nR += temp.Length + 1
        '
        temp = GetTextToChar(e, nR, nEnd, DIVS, True)
        S.E = temp
        nR += temp.Length + 1
        '
        temp = GetTextToChar(e, nR, nEnd, DIVS, True)
        S.Fc = temp
        nR += temp.Length + 1
        '
        temp = GetTextToChar(e, nR, nEnd, DIVS, True)
        S.Fy = temp
        nR += temp.Length + 1
        '
        temp = GetTextToChar(e, nR, nEnd, DIVS, True)
        S.Fall = temp
        nR += temp.Length + 1
        '
        temp = GetTextToChar(e, nR, nEnd, DIVS, True)
        S.Fmax = temp
        nR += temp.Length + 1
        '
        temp = GetTextToChar(e, nR, nEnd, DIVS, True)
        S.IsCustom = temp
        ' Advancing by the converted value's text length equals temp's length when the file holds
        ' the usual True or False text.
        nR += S.IsCustom.ToString.Length + 1
        '
        temp = GetTextToChar(e, nR, nEnd, DIVS, True)
        S.IsRect = temp
        nR += temp.Length + 1
        '
        temp = GetTextToChar(e, nR, nEnd, DIVS, True)
        S.IsTbeam = temp
        nR += temp.Length + 1
        '
        temp = GetTextToChar(e, nR, nEnd, DIVS, True)
        S.Ixx = temp
        nR += temp.Length + 1
        '
        temp = GetTextToChar(e, nR, nEnd, DIVS, True)
        S.Iyy = temp
        nR += temp.Length + 1
        '
        temp = GetTextToChar(e, nR, nEnd, DIVS, True)
        S.Mmax = temp
        nR += temp.Length + 1
        '
        temp = GetTextToChar(e, nR, nEnd, DIVS, True)

        S.MyColor = System.Drawing.Color.FromArgb(CInt(temp))
        i = S.MyColor.ToArgb
        ' The step uses the length of the ARGB integer rebuilt from the colour. That matches the
        ' stored text when it was written as that integer.
        nR += i.ToString.Length + 1
        '
        temp = GetTextToChar(e, nR, nEnd, DIVS, True)
        S.NRbot(0) = temp
        nR += temp.Length + 1
        '
        temp = GetTextToChar(e, nR, nEnd, DIVS, True)
        S.NRtop(0) = temp
        nR += temp.Length + 1
        '
        '
        temp = GetTextToChar(e, nR, nEnd, DIVS, True)
        S.RBot(0).Ast = temp
        nR += temp.Length + 1
        '
        temp = GetTextToChar(e, nR, nEnd, DIVS, True)
        S.RBot(0).D = temp
        nR += temp.Length + 1
        '
        temp = GetTextToChar(e, nR, nEnd, DIVS, True)
        S.RBot(0).Name = temp
        nR += S.RBot(0).Name.ToString.Length + 1
        '
        temp = GetTextToChar(e, nR, nEnd, DIVS, True)
        S.RTop(0).Ast = temp
        nR += temp.Length + 1
        '
        temp = GetTextToChar(e, nR, nEnd, DIVS, True)
        S.RTop(0).D = temp
        nR += temp.Length + 1
        '
        temp = GetTextToChar(e, nR, nEnd, DIVS, True)
        S.RTop(0).Name = temp
        nR += S.RTop(0).Name.ToString.Length + 1
        '
        '
        temp = GetTextToChar(e, nR, nEnd, DIVS, True)
        S.Tf = temp
        nR += temp.Length + 1
        '
        temp = GetTextToChar(e, nR, nEnd, DIVS, True)
        S.Tw = temp
        nR += temp.Length + 1
        '
        temp = GetTextToChar(e, nR, nEnd, vbCrLf, True)
        S.W = temp
        nR += temp.Length + 2
        '-------
        If MyVER >= 8.08 Then

            temp = GetTextToChar(e, nR, nEnd, DIVS, True)
            S.ConcMatIndex = temp
            nR += temp.Length + 1
            temp = GetTextToChar(e, nR, nEnd, vbCrLf, True)
            S.RebarMatIndex = temp
            nR += temp.Length + 2
        End If
        '-------
        If MyVER >= 8.122 Then
            temp = GetTextToChar(e, nR, nEnd, vbCrLf, True)
            S.TreatAsSlab = temp
            nR += temp.Length + 2
        Else
            ' Files older than 8.122 carry no TreatAsSlab line; such slabs are read as slabs.
            S.TreatAsSlab = True
        End If

        '------------------------------------
        If MyVER >= 8.151 Then
            temp = GetTextToChar(e, nR, nEnd, DIVS, True)
            S.nLtop = temp
            nR += temp.Length + 1
            '
            temp = GetTextToChar(e, nR, nEnd, DIVS, True)
            S.nLbot = temp
            nR += temp.Length + 1
            '
            temp = GetTextToChar(e, nR, nEnd, vbCrLf, True)
            S.UseMultipleLayers = temp
            nR += temp.Length + 2

            '----
            SlabResetReinforcementLayers(S, S.nLtop, S.nLbot)
            '----
            For i = 0 To S.nLtop
                temp = GetTextToChar(e, nR, nEnd, DIVS, True)
                S.Ctop(i) = temp
                nR += temp.Length + 1
                '
                temp = GetTextToChar(e, nR, nEnd, DIVS, True)
                S.RTop(i).Name = temp
                nR += temp.Length + 1
                '
                temp = GetTextToChar(e, nR, nEnd, DIVS, True)
                S.RTop(i).Ast = temp
                nR += temp.Length + 1
                '
                temp = GetTextToChar(e, nR, nEnd, DIVS, True)
                S.RTop(i).D = temp
                nR += temp.Length + 1
                '
                temp = GetTextToChar(e, nR, nEnd, DIVS, True)
                S.NRtop(i) = temp
                nR += temp.Length + 1
                '
                temp = GetTextToChar(e, nR, nEnd, vbCrLf, True)
                S.AsTop(i) = temp
                nR += temp.Length + 2
            Next

            For i = 0 To S.nLbot
                temp = GetTextToChar(e, nR, nEnd, DIVS, True)
                S.Cbot(i) = temp
                nR += temp.Length + 1
                '
                temp = GetTextToChar(e, nR, nEnd, DIVS, True)
                S.RBot(i).Name = temp
                nR += temp.Length + 1
                '
                temp = GetTextToChar(e, nR, nEnd, DIVS, True)
                S.RBot(i).Ast = temp
                nR += temp.Length + 1
                '
                temp = GetTextToChar(e, nR, nEnd, DIVS, True)
                S.RBot(i).D = temp
                nR += temp.Length + 1
                '
                temp = GetTextToChar(e, nR, nEnd, DIVS, True)
                S.NRbot(i) = temp
                nR += temp.Length + 1
                '
                temp = GetTextToChar(e, nR, nEnd, vbCrLf, True)
                S.AsBot(i) = temp
                nR += temp.Length + 2

            Next
        End If
        If MyVER >= 8.152 Then
            temp = GetTextToChar(e, nR, nEnd, DIVS, True)
            S.Rv.Ast = temp
            nR += temp.Length + 1
            '
            temp = GetTextToChar(e, nR, nEnd, DIVS, True)
            S.Rv.D = temp
            nR += temp.Length + 1
            '
            temp = GetTextToChar(e, nR, nEnd, vbCrLf, True)
            S.Rv.Name = temp
            nR += temp.Length + 2

            temp = GetTextToChar(e, nR, nEnd, DIVS, True)
            S.Sh = temp
            nR += temp.Length + 1
            '
            temp = GetTextToChar(e, nR, nEnd, vbCrLf, True)
            S.Sv = temp
            nR += temp.Length + 2
        Else
            ' Files older than 8.152 have no Rv or spacing lines, so Rv gets a blank name with
            ' zero area and size, and Sh and Sv are zero.
            S.Rv.Name = " "
            S.Rv.Ast = 0
            S.Rv.D = 0
            S.Sh = 0
            S.Sv = 0
        End If


        Return nR
    End Function

    ''' <summary>
    ''' Draws one support's slab in plan. A horizontal member (THETArad 0 or PI) is filled as a
    ''' rectangle Lfree long and S wide around Ycoord. Unbraced-length ticks and a prestress label
    ''' are added when set. Any other angle is handed to DrawPlan_ConcreteBeam as a line between two
    ''' end points.
    ''' </summary>
    Sub DrawPlan_FloorSlab(ByRef g As System.Drawing.Graphics, ByRef MySP As Support, ByRef MySlab As Slab, ByRef MyStage As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef Ycoord As Double, ByRef MyG As GraphSetting, ByRef MyI As ProjectInformation, ByVal SCLLOAD As Double, ByRef Xcoord As Double, ByRef THETArad As Double)
        '******************************************************************************
        ' Draw a floor slab at a certain stage. At this stage is easy because
        ' we neglect shear deformation and we assume that pinned connections 
        ' do not rotate.  It is only simple graphics.............
        '******************************************************************************

        Dim i, X3s, X3f, Y3f, Y3s, mX, y1 As Integer
        Dim MyPen As New Pen(System.Drawing.Color.DimGray)
        Dim MyBrush As New SolidBrush(System.Drawing.Color.DimGray)
        Dim ScaleX As Double = MyG.ScaleX
        Dim ScaleY As Double = MyG.ScaleY
        Dim Xstart, Ystart As Double
        Dim W As Double
        Dim MyPath As New Drawing2D.GraphicsPath
        Dim Ylabel As Single
        Dim Xlabel As Single
        Dim y2 As Single
        Dim fCOS_new As Integer
        Dim fSIN_new As Integer
        Dim MyText As String
        Dim PtA As MOD_Draw2DPlan.NODE
        Dim PtB As MOD_Draw2DPlan.NODE
        Dim De As Double
        Dim myAngleY As Double


        '--------------- Select coordinates
        If MyG.ReverseX = False Then
            fCOS_new = 1
            Xstart = MyG.Xmin
        Else
            fCOS_new = -1
            Xstart = MyG.Xmax

        End If

        If MyG.ReverseY = False Then
            fSIN_new = 1
            Ystart = MyG.Ymin
        Else
            fSIN_new = -1
            Ystart = MyG.Ymax
        End If

        '----------------------------------
        X3s = (MySP.X - Xstart) * fCOS_new * ScaleX + Xo
        Y3f = (Ycoord + MySP.S / 2 - Ystart) * fSIN_new * ScaleY + Yo
        Y3s = (Ycoord - MySP.S / 2 - Ystart) * fSIN_new * ScaleY + Yo
        X3f = (MySP.X + MySP.Lfree - Xstart) * fCOS_new * ScaleX + Xo

        '---------------------------------------------

        MyPen.Color = System.Drawing.Color.DimGray
        MyPen.DashStyle = Drawing2D.DashStyle.Dash
        If THETArad = PI Or THETArad = 0 Then
            '-------- Horizontal line
            If MySP.IsActive(MyStage) Then
                MyPen.DashStyle = Drawing2D.DashStyle.Solid
                MyPen.Color = System.Drawing.Color.Black
                MyPen.Width = 1
                MyBrush.Color = MySlab.MyColor
                MyPath.AddLine(X3s, Y3f, X3f, Y3f)
                MyPath.AddLine(X3f, Y3f, X3f, Y3s)
                MyPath.AddLine(X3f, Y3s, X3s, Y3s)
                MyPath.AddLine(X3s, Y3s, X3s, Y3f)
                g.FillPath(MyBrush, MyPath)
                MyPath.Reset()

            End If
            '--- Draw unbraced lengths
            If MySP.UseCustomUnbraced Then
                MyPen.Color = System.Drawing.Color.Green
                MyPen.Width = 2
                If X3f > X3s Then
                    ' Ticks mark every LuV along the span, and Max with 1 keeps the step at least
                    ' one length unit when drawing left to right, and at least one pixel either way.
                    ' For example, LuV 5 with ScaleX 4 places a tick every 20 pixels.
                    W = System.Math.Max(System.Math.Max(MySP.LuV, 1) * ScaleX, 1)
                Else
                    ' When the span runs right to left the step is negative, so the For loop below
                    ' counts down from X3s to X3f.
                    W = -System.Math.Max(MySP.LuV * ScaleX, 1)
                End If
                y1 = Y3f - 6
                y2 = Y3f - 2
                Dim y3 As Single = Y3f + 2
                Dim y4 As Single = Y3f + 6
                For mX = X3s To X3f Step W
                    g.DrawLine(MyPen, mX, y1, mX, y2)
                    g.DrawLine(MyPen, mX, y3, mX, y4)
                Next
            End If

            If MySP.IsPrestressed(MyStage) Then

                Dim MyFontPS As New Font("Arial", 12, FontStyle.Bold)
                If MyI.UnitSystem = UnitsMKS.english Then
                    ' The label shows the stage prestress divided by the width S, rounded to a
                    ' whole number, with units chosen by the unit system.
                    MyText = "p " & Math.Round(MySP.Prestress(MyStage) / MySP.S) & " k/ft"
                Else
                    MyText = "p " & Math.Round(MySP.Prestress(MyStage) / MySP.S) & " kN/m"
                End If

                ' Centres the label on the rectangle, allowing about 5 pixels per character and 12
                ' pixels above the midline.
                Xlabel = (X3s + X3f) / 2 - MyText.Length * 5
                Ylabel = (Y3f + Y3s) / 2 - 12
                MyBrush.Color = System.Drawing.Color.Black
                g.DrawString(MyText, MyFontPS, MyBrush, Xlabel, Ylabel)
                MyFontPS.Dispose()


            End If
            MyPen.Width = 2
            MyPen.Color = System.Drawing.Color.DimGray

        Else
            Select Case MyI.UnitSystem
                Case UnitsMKS.english
                    ' De sets the inclined drawing's Y scale relative to ScaleX: 1/12 for english
                    ' units and 1/100 for SI.
                    De = 1 / 12
                Case UnitsMKS.SI
                    De = 1 / 100
            End Select

            '-------- Inclined line
            If MySP.IsActive(MyStage) Then
                PtA.X = Xcoord
                PtA.Y = Ycoord
                Dim RscaleX As Double = MyG.ScaleX
                Dim RscaleY As Double = RscaleX * De '-------- Slab direction offset
                ' A slab section has no rotation of its own: like every concrete member in plan it
                ' is drawn at 0.
                myAngleY = 0
                ' The far end lies Lfree along the plan angle THETArad, shortened by the cosine of
                ' MySP.Angle, which is given in degrees.
                PtB.X = Xcoord + MySP.Lfree * Cos(THETArad) * Cos(MySP.Angle * PI / 180)
                PtB.Y = Ycoord + MySP.Lfree * Sin(THETArad) * Cos(MySP.Angle * PI / 180)
                DrawPlan_ConcreteBeam(g, MySlab, Xo, Yo, MyG, RscaleX, RscaleY, PtA, PtB, myAngleY, 0.0, False, 0.0, 0.0)
            End If

        End If
        MyPen.Dispose()
        MyBrush.Dispose()
        MyPath.Dispose()
    End Sub

    ''' <summary>
    ''' Cuts the closed envelope (Menv, Nenv) at axial load Paxial to get the top and bottom moment
    ''' limits. When no intersection is found or the search throws, both are 0. Absolute values are
    ''' taken only when TurnToABS is set and an intersection was found.
    ''' </summary>
    Sub DetermineAllowableMomentsFromEnvelope(ByRef SL As Slab, ByRef MallowBot As Double, ByRef MallowTop As Double, ByRef Paxial As Double, ByRef TurnToABS As Boolean)
        Dim Mtop, Mbot As Double
        Dim bL As Boolean
        Try
            bL = Inter_ClosedPath_Y(SL.Menv, SL.Nenv, Mtop, Mbot, Paxial)
            If bL Then
                MallowBot = Mbot
                MallowTop = Mtop
            Else
                MallowBot = 0
                MallowTop = 0
            End If

        Catch ex As Exception
            MallowBot = 0
            MallowTop = 0
        End Try

        If TurnToABS And bL Then
            MallowBot = Math.Abs(MallowBot)
            MallowTop = Math.Abs(MallowTop)
        End If
    End Sub
    ''' <summary>
    ''' Cuts the same envelope at moment M to get the compression and tension axial limits, with the
    ''' same zero fallback and the same absolute-value rule as the moment version.
    ''' </summary>
    Sub DetermineAllowableAxialLoadFromEnvelope(ByRef SL As Slab, ByRef PallowComp As Double, ByRef PallowTen As Double, ByRef M As Double, ByRef TurnToABS As Boolean)
        Dim Pcomp, Pten As Double
        Dim bL As Boolean
        Try
            bL = Inter_ClosedPath_X(SL.Menv, SL.Nenv, Pcomp, Pten, M)

            If bL Then
                PallowTen = Pten
                PallowComp = Pcomp

            Else
                PallowComp = 0
                PallowTen = 0
            End If

        Catch ex As Exception
            PallowComp = 0
            PallowTen = 0
        End Try

        If TurnToABS And bL Then
            PallowComp = Math.Abs(PallowComp)
            PallowTen = Math.Abs(PallowTen)
        End If
    End Sub

    ''' <summary>
    ''' Finds where a ray from the origin, pointing in the direction of the load (M, P), meets the
    ''' closed envelope. That point gives the allowable pair along the positive direction. When
    ''' GetNegativeValuesAlso is set and the first ray hit, the opposite ray gives the negative
    ''' pair.
    ''' </summary>
    Sub DetermineAllowableAxialAndMomentsFromEnvelopeAndLoadVector(ByRef SL As Slab, ByRef PallowP As Double, ByRef MallowP As Double, ByRef PallowN As Double, ByRef MallowN As Double, ByRef M As Double, _
                                                                   ByRef P As Double, ByRef GetNegativeValuesAlso As Boolean)
        Dim i As Integer, Theta As Double
        Dim bl As Boolean
        Dim Mi As Double, Pint As Double, X0 As Double, Y0 As Double
        Dim xA() As Double
        Dim nPoints As Integer
        Dim PP(), MM() As Double
        ' The envelope is copied into local arrays so the intersection routine cannot change SL's
        ' envelope. A Nenv shorter than Menv makes the copy throw and gives zeros.
        Try
            nPoints = SL.Menv.GetUpperBound(0)
            ReDim PP(nPoints), MM(nPoints)
            For i = 0 To nPoints
                PP(i) = SL.Menv(i)
                MM(i) = SL.Nenv(i)
            Next
            ' Theta is the direction of the load point seen from the origin, as computed by
            ' FindAnglefromX.
            Theta = FindAnglefromX(M, P, 0.0, 0.0)
            bl = Path_Vector_Intesect(PP, MM, Mi, Pint, Theta, 0, 0)
            If bl Then
                MallowP = Mi
                PallowP = Pint
            Else
                PallowP = 0
                MallowP = 0
            End If
        Catch ex As Exception
            PallowP = 0
            MallowP = 0
        End Try

        '--------------- Line with negative slope
        If GetNegativeValuesAlso And bl Then
            ' Adding PI reverses the ray, so it meets the envelope on the side opposite the load.
            Theta = Theta + PI
            Try
                bl = Path_Vector_Intesect(PP, MM, Mi, Pint, Theta, 0, 0)
                If bl Then
                    MallowN = Mi
                    PallowN = Pint


                Else
                    PallowN = 0
                    MallowN = 0
                End If
            Catch ex As Exception
                PallowN = 0
                MallowN = 0
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Writes one grid row per slab: column 0 gets the section length Lsect(i) and the following
    ''' columns get the slab fields. With ResetRowsB the grid is cleared first; otherwise new rows
    ''' are appended after the existing ones. Any error stops filling silently, and rows already
    ''' written stay.
    ''' </summary>
    Sub UpdateMultipleSlabsGrid(ByRef D As DataGridView, ByRef SL() As Slab, ByRef Lsect() As Double, ByRef ResetRowsB As Boolean)
        Dim i, nf As Integer
        Dim NTotRows As Integer
        Dim i_iR As Integer
        If ResetRowsB Then
            Try
                D.Rows.Clear()
                NTotRows = -1
            Catch
                NTotRows = -1
            End Try
        Else
            Try
                ' NTotRows is the index of the last existing row, -1 when empty. Example: 3
                ' existing rows give 2, so slab 0 lands in row 3.
                NTotRows = D.Rows.Count - 1
            Catch
                NTotRows = -1
            End Try
        End If

        Try
            nf = SL.GetUpperBound(0)
            For i = 0 To nf
                D.Rows.Add()
            Next

            For i = 0 To nf
                i_iR = NTotRows + i + 1
                D.Item(0, i_iR).Value = Lsect(i)
                UpdateDataGridRowFromSlab(D, i_iR, SL(i), 1)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fills 14 consecutive cells of row iR from column iC, showing only layer 0 of each side. The
    ''' order is: top bar name, count, area, Ctop; the same four for the bottom; a 0/1 flag that is
    ''' 1 when Rv has area; Rv name, Rv area, Sh, Sv; and a 0/1 multiple-layer flag.
    ''' </summary>
    Sub UpdateDataGridRowFromSlab(ByRef D As DataGridView, ByRef iR As Integer, ByRef SL As Slab, Optional ByRef iC As Integer = 1)
        Dim i_iC As Integer
        i_iC = iC
        D.Item(i_iC, iR).Value = SL.RTop(0).Name
        i_iC += 1
        D.Item(i_iC, iR).Value = SL.NRtop(0).ToString
        i_iC += 1
        D.Item(i_iC, iR).Value = SL.AsTop(0).ToString
        i_iC += 1
        D.Item(i_iC, iR).Value = SL.Ctop(0).ToString
        i_iC += 1

        D.Item(i_iC, iR).Value = SL.RBot(0).Name

        i_iC += 1
        D.Item(i_iC, iR).Value = SL.NRbot(0).ToString
        i_iC += 1
        D.Item(i_iC, iR).Value = SL.AsBot(0).ToString
        i_iC += 1
        D.Item(i_iC, iR).Value = SL.Cbot(0).ToString
        i_iC += 1
        If SL.Rv.Ast = 0 Then
            D.Item(i_iC, iR).Value = 0
        Else
            D.Item(i_iC, iR).Value = 1
        End If
        i_iC += 1
        D.Item(i_iC, iR).Value = SL.Rv.Name
        i_iC += 1
        D.Item(i_iC, iR).Value = SL.Rv.Ast.ToString
        i_iC += 1
        D.Item(i_iC, iR).Value = SL.Sh.ToString
        i_iC += 1
        D.Item(i_iC, iR).Value = SL.Sv.ToString
        i_iC += 1
        If SL.UseMultipleLayers Then
            D.Item(i_iC, iR).Value = 1
        Else
            D.Item(i_iC, iR).Value = 0
        End If
    End Sub

    ''' <summary>
    ''' Total longitudinal bar area: bar area × bar count summed over every top layer and, unless
    ''' IsCircular, every bottom layer. Example: top layers of 4 and 2 bars at 0.31 each give 1.86.
    ''' If a side's arrays are missing or short, that side keeps whatever sum it reached.
    ''' </summary>
    Function Slab_LongArea(ByRef S As Slab, ByRef IsCircular As Boolean) As Double
        Dim i As Integer
        Dim Ast1, Ast2 As Double
        Try
            For i = 0 To S.RTop.GetUpperBound(0)
                Ast1 += S.RTop(i).Ast * S.NRtop(i)
            Next
        Catch
        End Try

        '-----------------
        If Not IsCircular Then
            Try
                For i = 0 To S.RBot.GetUpperBound(0)
                    Ast2 += S.RBot(i).Ast * S.NRbot(i)
                Next
            Catch
                Ast2 = 0
            End Try
        End If

        Slab_LongArea = Ast2 + Ast1
    End Function


    ''' <summary>
    ''' Builds one text line per layer, each prefixed by tempSpace and numbered from 1, for example
    ''' "Top layer 1: 4 bars, " and the bar name. Bottom layers are left out for circular sections.
    ''' </summary>
    Function Slab_ReturnReinforcementString(ByRef S As Slab, ByRef tempSpace As String, ByRef IsCircularB As Boolean) As String
        Dim i As Integer
        Dim s1 As String
        Try
            For i = 0 To S.RTop.GetUpperBound(0)
                s1 += tempSpace & "Top layer " & i + 1 & ": " & S.NRtop(i) & " bars, " & S.RTop(i).Name & vbCrLf
            Next
        Catch
        End Try

        '-----------------
        If Not IsCircularB Then
            Try
                For i = 0 To S.RBot.GetUpperBound(0)
                    s1 += tempSpace & "Bot layer " & i + 1 & ": " & S.NRbot(i) & " bars, " & S.RBot(i).Name & vbCrLf
                Next
            Catch
            End Try
        End If
        Return s1
    End Function


    ''' <summary>
    ''' Reads an uppercase-normalised size text of the form two letters, a depth, X, then a width,
    ''' and sets D, Bf and Bw, a rectangular area A = Bf × D and Ixx = Bf × D³ / 12. Example with a
    ''' unit factor of 1: depth 12 and width 10 give A 120 and Ixx 1440. e is ByRef, so the caller's
    ''' string is left in uppercase.
    ''' </summary>
    Function Slab_GetFromREString(ByRef S As Slab, ByRef e As String, ByRef MyI As ProjectInformation)
        Dim PosX As Integer

        Try
            e = e.ToUpper
            If e.StartsWith("RE") Then
                ' The search for X starts at index 1. Without an X, PosX is -1 and Substring
                ' throws, so the Catch leaves the slab unchanged.
                PosX = e.IndexOf("X", 1)
                Dim txt As String
                txt = e.Substring(2, PosX - 2)
                ' A leading RE selects UnitConvert(0) as the source unit factor and any other
                ' prefix selects UnitConvert(1). Both divide by the factor for the current unit
                ' system and round to two decimals.
                S.D = Math.Round(CDbl(txt) * UnitConvert(0).Dx / UnitConvert(GeneralInfo.UnitSystem - 1).Dx, 2)
                txt = e.Substring(PosX + 1, e.Length - PosX - 1)
                S.Bf = Math.Round(CDbl(txt) * UnitConvert(0).Dx / UnitConvert(GeneralInfo.UnitSystem - 1).Dx, 2)
                S.Bw = Math.Round(CDbl(txt) * UnitConvert(0).Dx / UnitConvert(GeneralInfo.UnitSystem - 1).Dx, 2)
                S.A = S.Bf * S.D
                S.Ixx = S.Bf * (S.D ^ 3) / 12
            Else
                PosX = e.IndexOf("X", 1)
                Dim txt As String
                txt = e.Substring(2, PosX - 2)
                S.D = Math.Round(CDbl(txt) * UnitConvert(1).Dx / UnitConvert(GeneralInfo.UnitSystem - 1).Dx, 2)
                txt = e.Substring(PosX + 1, e.Length - PosX - 1)
                S.Bf = Math.Round(CDbl(txt) * UnitConvert(1).Dx / UnitConvert(GeneralInfo.UnitSystem - 1).Dx, 2)
                S.Bw = Math.Round(CDbl(txt) * UnitConvert(1).Dx / UnitConvert(GeneralInfo.UnitSystem - 1).Dx, 2)
                S.A = S.Bf * S.D
                S.Ixx = S.Bf * (S.D ^ 3) / 12
            End If

        Catch
        End Try

    End Function
    ''' <summary>
    ''' Collects the Index of every type-3 support across all design sections into Iused and returns
    ''' True if any was found. Iused is appended to rather than cleared, so existing entries stay.
    ''' </summary>
    Function UsedSlabsInAllDesignSections(ByRef DS() As DesignSection, ByRef Iused() As Integer) As Boolean
        Dim i As Integer
        Dim nDSt As Integer
        Dim nRtot As Integer = DS.GetUpperBound(0)

        nDSt = DS.GetUpperBound(0)
        Dim b, bL As Boolean
        For i = 0 To nDSt
            b = UsedSlabs(DS(i), Iused)
            If b Then bL = True
        Next

        If bL Then
            ' Only when something was added: duplicates are removed, then -1 entries are deleted.
            ' The loop runs from the end so removing an item does not shift positions still to be
            ' checked.
            Dim n As Integer = Array_removeDuplicates(Iused)
            For i = Iused.GetUpperBound(0) To 0 Step -1
                If Iused(i) = -1 Then
                    Array_RemoveItem(Iused, i)
                End If
            Next
        End If
        Return bL
    End Function
    '-----------------------
    Function UsedSlabs(ByRef DS As DesignSection, ByRef Iused() As Integer) As Boolean
        Dim i, nSUP, nR As Integer

        If Iused Is Nothing Then
            nR = -1
        Else
            nR = Iused.GetUpperBound(0)
        End If

        Dim bL As Boolean
        ' With no supports the function returns Nothing, which a Boolean function returns as
        ' False, and Iused is left untouched.
        If DS.Supports Is Nothing Then Return Nothing
        nSUP = DS.Supports.GetUpperBound(0)
        '----
        For i = 0 To nSUP
            If DS.Supports(i).Type = 3 Then
                nR += 1
                ReDim Preserve Iused(nR)
                Iused(nR) = DS.Supports(i).Index
                bL = True
            End If

        Next

        Return bL
    End Function
End Module
