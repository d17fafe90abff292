' Checks steel members for combined axial load and bending, derives the section modulus to the
' compression flange of a flange-and-web shape, stores Beam_Check and SteelBeam records as
' delimited text and reads them back, and prints a table of beam factors. Each ...ToString routine
' appends one record to a shared string, with fields joined by DIVS and the record closed by
' vbCrLf. The matching StringTo... routine reads the same fields in the same order from a start
' index and returns the index just past the record, so a caller can read records back to back.
' Writer and reader must agree on field order, and for steel sections also on MyVER, because the
' 8.165 gate decides whether IsChannel is present. ResetBeamCheck gives a Beam_Check its defaults,
' and PrintBeamCheckData draws one row per Beam_Check and returns the page position below the
' table.
Partial Module MOD_SteelBeams
#Region "STEEL CHECKS"
#Region "CHECK ROUTINES"
    ''' <summary>
    ''' The result is the axial ratio |P/Pa| plus bending ratios against the allowable moments MaX
    ''' and MaY, and MyEQ is labelled only in the first branch. Pa, MaX and MaY must be nonzero
    ''' before this is called, and ResetBeamCheck sets all three to 0.
    ''' </summary>
    Function Check_SteelBeam_AASHTO_2000_LRFD(ByRef MyS As SteelBeam, ByRef MyB As Beam_Check, ByRef MyC As Steel_Code, ByRef MyEQ As String, P As Double, Mx As Double, Myy As Double) As Double

        '***********************************************************
        'AASHTO LRFD 2000 Specifications
        'COMBINED AXIAL AND BENDING STRESS
        '***********************************************************
        'DETERMINE YIELD
        '***********************************************************
        Dim MyYield As Double
        MyYield = 0.85 * MyS.A * MyS.Fy

        Dim SIG As Double
        Dim FBX As Double, FBY As Double
        Dim FEX As Double, FEY As Double
        Dim MyYieldBX As Double, MyYieldBY As Double
        Dim act As Double
        Dim MoX As Double, MoY As Double

        SIG = System.Math.Abs(P / MyS.A)
        FBX = System.Math.Abs(Mx * 12 / MyS.Sxx)
        FBY = System.Math.Abs(Myy * 12 / MyS.Syy)

        ' Euler buckling stress π²E/(KL/r)² for each axis, with K·L scaled by 12 before dividing
        ' by r. A zero length gives a zero divisor and an infinite FE, which leaves the amplifier
        ' below at exactly 1.
        FEX = MyS.E * Math.PI * Math.PI / ((MyB.Kx * MyB.Lx * 12 / MyS.rX) ^ 2)
        FEY = MyS.E * Math.PI * Math.PI / ((MyB.Ky * MyB.Ly * 12 / MyS.rY) ^ 2)

        'DETERMINE YIELDING for BENDING
        MyYieldBX = MyS.Fy * MyS.Zxx / 12
        MyYieldBY = MyS.Fy * MyS.Zyy / 12

        '***********************************************************
        'CHECK THE ACCEPTABILITY OF THE MEMBERS
        '***********************************************************
        act = Math.Abs(P / MyB.Pa)

        Dim BeamStress As Double
        ' Only 0 ≤ P < Pa takes the amplified check. Example: P=50, Pa=100, Mx=20, MaX=100,
        ' CmX=0.85, A=10, FEX=50, Myy=0 gives act 0.5 and MoX = 20·0.85/(100·(1−0.1)) ≈ 0.189, so
        ' the first sum is ≈ 0.689. The unamplified sum 0.5+0.2=0.7 is larger, so 0.7 is returned
        ' with label 10-156.
        If (P >= 0 And P < MyB.Pa) Then
            Try
                ' Cm/(1 − P/(A·FE)) magnifies the moment for the axial load; it grows without
                ' limit as P approaches A·FE and turns negative once P exceeds it.
                MoX = Math.Abs(Mx) * MyB.CmX / (MyB.MaX * (1 - P / (MyS.A * FEX)))
                MoY = Math.Abs(Myy) * MyB.CmY / (MyB.MaY * (1 - P / (MyS.A * FEY)))
            Catch ex As Exception
                MoX = 1
                MoY = 1
                MyEQ = "SECTION HAS FAILED"
            End Try
            BeamStress = act + MoX + MoY
            MyEQ = "AASHTO 2000, Strength: 10-155"

            ' act is reused to hold the unamplified interaction sum, and the larger of the two
            ' sums is kept.
            act = act + Math.Abs(Mx) / MyB.MaX + Math.Abs(Myy) / MyB.MaY
            If (act > BeamStress) Then
                BeamStress = act
                MyEQ = "AASHTO 2000, Strength: 10-156"
            End If

        ElseIf (P > MyB.Pa And P >= 0) Then
            ' Reached when P > Pa. This branch and the Else (P equal to Pa, or negative P) both
            ' return the unamplified sum and leave MyEQ as the caller passed it.
            BeamStress = act + Math.Abs(Mx) / MyB.MaX + Math.Abs(Myy) / MyB.MaY
        Else
            BeamStress = act + Math.Abs(Mx) / MyB.MaX + Math.Abs(Myy) / MyB.MaY
        End If
        Return BeamStress
    End Function


    ''' <summary>
    ''' Treats the shape as a flange bf×tf on a web tw×Dc, total depth Dc+tf. It finds the neutral
    ''' axis depth xc1 from the outer flange face, takes the moment of inertia about that axis and
    ''' divides it by xc1. Example: bf=10, tw=1, tf=1, Dc=9 gives xc1 = 109/38 ≈ 2.868, I ≈ 59.1 +
    ''' 120.9 = 180.0 and a result ≈ 62.8.
    ''' </summary>
    Function AASHTO_Sxc(ByRef bf As Double, tw As Double, tf As Double, Dc As Double) As Double
        '***********************************************************
        ' SECTION MODULUS TO THE COMPRESSION FLANGE
        '***********************************************************

        Dim B1 As Double, B11 As Double, c1 As Double, C11 As Double, d1 As Double, D11 As Double
        Dim bf_tw, Sxc_result As Double

        B1 = bf - tw
        C11 = Dc + tf
        B11 = bf - B1 - tw
        c1 = bf - tw
        D11 = 2 * c1 * tf + 2 * tw * C11
        d1 = -c1 * tf ^ 2 - tw * C11 ^ 2
        Dim xc1 As Double
        ' xc1 = (c1·tf² + tw·C11²) / (2·(c1·tf + tw·C11)): the first moment over the area of the
        ' overhang strips c1×tf plus the full-depth web tw×C11.
        xc1 = -d1 / D11
        ' The full-width block above the axis, minus the overhangs below the flange, plus the web
        ' below the axis. This form holds while xc1 ≥ tf, that is, while the axis lies in the web.
        bf_tw = (bf * xc1 ^ 3 - c1 * (xc1 - tf) ^ 3) / 3 + tw * (C11 - xc1) ^ 3 / 3

        Sxc_result = bf_tw / xc1

        Return Sxc_result
    End Function


#End Region

    ''' <summary>
    ''' Cm and K factors default to 1 and StressCheck to -1, while lengths, Cb and the allowables
    ''' are zeroed. SteelCode is left as it was.
    ''' </summary>
    Sub ResetBeamCheck(ByRef B As Beam_Check)
        B.AnA = 0
        B.AnB = 0


        B.IncludeWeight = True
        B.UseAngleA = False

        B.Lx = 0
        B.Ly = 0
        B.Lb = 0

        B.Cb = 0
        B.CmX = 1
        B.CmY = 1

        B.Kx = 1
        B.Ky = 1

        B.StressCheck = -1

        B.Fa = 0
        B.Fbx = 0
        B.Fby = 0
        B.Pa = 0
        B.MaX = 0
        B.MaY = 0

    End Sub

    ''' <summary>
    ''' Appends twelve fields in a fixed order that differs from the reset order, and
    ''' StringToBeamCheck reads them back in exactly this order, so the two must change together.
    ''' SteelCode, StressCheck, Fa, Fbx, Fby, Pa, MaX and MaY are not written.
    ''' </summary>
    Sub BeamCheckToString(ByRef e As String, ByRef B As Beam_Check, ByRef DIVS As String)

        e = e & B.AnA & DIVS & B.AnB & DIVS & B.UseAngleA & DIVS & B.Cb & DIVS & B.CmX & DIVS & B.CmY & DIVS & B.IncludeWeight & DIVS
        e = e & B.Kx & DIVS & B.Ky & DIVS & B.Lb & DIVS & B.Lx & DIVS & B.Ly & vbCrLf

    End Sub


    ''' <summary>
    ''' Parses one record written by BeamCheckToString, starting at index nST, and returns the index
    ''' just past its closing vbCrLf, ready for the next record. Each string is converted implicitly
    ''' on assignment, so a field that is not a valid number or Boolean throws.
    ''' </summary>
    Function StringToBeamCheck(ByRef e As String, ByVal nST As Integer, ByRef B As Beam_Check, ByRef DIVS As String) As Integer
        Dim MySTR As String

        Dim n As Integer = (e.Length - 1)
        ' Each +1 advance below steps over one delimiter, so DIVS must be a single character for
        ' positions to stay aligned.
        Dim myTN As Integer = nST

        MySTR = GetTextToChar(e, myTN, n, DIVS, True)
        B.AnA = MySTR
        ' MySTR keeps the raw text, so the advance matches the characters actually read, even
        ' where the value would print differently.
        myTN = myTN + MySTR.Length + 1

        MySTR = GetTextToChar(e, myTN, n, DIVS, True)
        B.AnB = MySTR
        myTN = myTN + MySTR.Length + 1

        MySTR = GetTextToChar(e, myTN, n, DIVS, True)
        B.UseAngleA = MySTR
        myTN = myTN + MySTR.Length + 1

        MySTR = GetTextToChar(e, myTN, n, DIVS, True)
        B.Cb = MySTR
        myTN = myTN + MySTR.Length + 1

        MySTR = GetTextToChar(e, myTN, n, DIVS, True)
        B.CmX = MySTR
        myTN = myTN + MySTR.Length + 1

        MySTR = GetTextToChar(e, myTN, n, DIVS, True)
        B.CmY = MySTR
        myTN = myTN + MySTR.Length + 1

        MySTR = GetTextToChar(e, myTN, n, DIVS, True)
        B.IncludeWeight = MySTR
        myTN = myTN + MySTR.Length + 1

        MySTR = GetTextToChar(e, myTN, n, DIVS, True)
        B.Kx = MySTR
        myTN = myTN + MySTR.Length + 1

        MySTR = GetTextToChar(e, myTN, n, DIVS, True)
        B.Ky = MySTR
        myTN = myTN + MySTR.Length + 1

        MySTR = GetTextToChar(e, myTN, n, DIVS, True)
        B.Lb = MySTR
        myTN = myTN + MySTR.Length + 1

        MySTR = GetTextToChar(e, myTN, n, DIVS, True)
        B.Lx = MySTR
        myTN = myTN + MySTR.Length + 1

        ' The last field ends at vbCrLf rather than DIVS, so the advance below is +2 to cover both
        ' of its characters.
        MySTR = GetTextToChar(e, myTN, n, vbCrLf, True)
        B.Ly = MySTR
        myTN = myTN + MySTR.Length + 2

        'UPDATE THE POSITION
        Return myTN

    End Function


    ''' <summary>
    ''' Writes Name and Section on their own lines, then 28 fields joined by DIVS, or 29 with
    ''' IsChannel. An empty Name or Section is replaced by a single space in the caller's S itself,
    ''' not only in the output.
    ''' </summary>
    Sub SteelBeamToString(ByRef e As String, ByRef S As SteelBeam, ByRef DIVS As String, ByRef MyVER As Double)

        If (S.Name = "") Then S.Name = " "
        If (S.Section = "") Then S.Section = " "
        e = e + S.Name & vbCrLf
        e = e + S.Section & vbCrLf

        e = e & S.A & DIVS & S.bf & DIVS & S.Cw & DIVS & S.D & DIVS & S.E & DIVS & S.Fy & DIVS
        e = e & S.IsBeam & DIVS & S.IsComposite & DIVS & S.IsPipe & DIVS & S.IsCustom & DIVS
        e = e & S.IsFlat & DIVS & S.Ixx & DIVS & S.Iyy & DIVS & S.J & DIVS & S.k & DIVS & S.Rotation & DIVS
        e = e & S.rT & DIVS & S.rX & DIVS & S.rY & DIVS

        ' IsChannel sits between rY and Sxx only when MyVER ≥ 8.165. StringToSteelBeam must be
        ' given the same MyVER, or every field after rY is read one position off.
        If (MyVER >= 8.165) Then
            'ONLY FILES CURRENT OR HIGHER VERSION SAVE THIS ADDED PROPERTY
            e = e & S.IsChannel & DIVS

        End If

        e = e & S.Sxx & DIVS & S.Syy & DIVS & S.T & DIVS & S.tf & DIVS & S.tP & DIVS & S.tw & DIVS & S.W & DIVS
        e = e & S.Zxx & DIVS & S.Zyy & vbCrLf

    End Sub

    ''' <summary>
    ''' Reads a record written by SteelBeamToString: two vbCrLf-terminated text lines, then
    ''' DIVS-separated fields converted with CDbl or CBool, which throw on text they cannot convert.
    ''' Returns the index past the final vbCrLf.
    ''' </summary>
    Function StringToSteelBeam(ByRef e As String, ByVal nST As Integer, ByRef S As SteelBeam, ByRef DIVS As String, ByRef MyVER As Double) As Integer
        Dim MySTR As String


        Dim n As Integer = (e.Length - 1)
        Dim myTN As Integer = nST

        'NAME
        S.Name = GetTextToChar(e, myTN, n, vbCrLf, True)
        MySTR = S.Name.ToString
        ' +2 skips the vbCrLf line ending. A name saved as a single space comes back as that
        ' space.
        myTN = myTN + MySTR.Length + 2

        'SECTION
        S.Section = GetTextToChar(e, myTN, n, vbCrLf, True)
        MySTR = S.Section.ToString
        myTN = myTN + MySTR.Length + 2


        ' DES is not stored in the text; it is rebuilt here from Section.
        S.DES = S.Section


        MySTR = GetTextToChar(e, myTN, n, DIVS, True)
        S.A = CDbl(MySTR)
        myTN = myTN + MySTR.Length + 1

        MySTR = GetTextToChar(e, myTN, n, DIVS, True)
        S.bf = CDbl(MySTR)
        myTN = myTN + MySTR.Length + 1

        MySTR = GetTextToChar(e, myTN, n, DIVS, True)
        S.Cw = CDbl(MySTR)
        myTN = myTN + MySTR.Length + 1

        MySTR = GetTextToChar(e, myTN, n, DIVS, True)
        S.D = CDbl(MySTR)
        myTN = myTN + MySTR.Length + 1

        MySTR = GetTextToChar(e, myTN, n, DIVS, True)
        S.E = CDbl(MySTR)
        myTN = myTN + MySTR.Length + 1

        MySTR = GetTextToChar(e, myTN, n, DIVS, True)
        S.Fy = CDbl(MySTR)
        myTN = myTN + MySTR.Length + 1

        MySTR = GetTextToChar(e, myTN, n, DIVS, True)
        S.IsBeam = CBool(MySTR)
        myTN = myTN + MySTR.Length + 1

        MySTR = GetTextToChar(e, myTN, n, DIVS, True)
        S.IsComposite = CBool(MySTR)
        myTN = myTN + MySTR.Length + 1

        MySTR = GetTextToChar(e, myTN, n, DIVS, True)
        S.IsPipe = CBool(MySTR)
        myTN = myTN + MySTR.Length + 1

        MySTR = GetTextToChar(e, myTN, n, DIVS, True)
        S.IsCustom = CBool(MySTR)
        myTN = myTN + MySTR.Length + 1

        MySTR = GetTextToChar(e, myTN, n, DIVS, True)
        S.IsFlat = CBool(MySTR)
        myTN = myTN + MySTR.Length + 1

        MySTR = GetTextToChar(e, myTN, n, DIVS, True)
        S.Ixx = CDbl(MySTR)
        myTN = myTN + MySTR.Length + 1

        MySTR = GetTextToChar(e, myTN, n, DIVS, True)
        S.Iyy = CDbl(MySTR)
        myTN = myTN + MySTR.Length + 1

        MySTR = GetTextToChar(e, myTN, n, DIVS, True)
        S.J = CDbl(MySTR)
        myTN = myTN + MySTR.Length + 1

        MySTR = GetTextToChar(e, myTN, n, DIVS, True)
        S.k = CDbl(MySTR)
        myTN = myTN + MySTR.Length + 1

        MySTR = GetTextToChar(e, myTN, n, DIVS, True)
        S.Rotation = CDbl(MySTR)
        myTN = myTN + MySTR.Length + 1

        MySTR = GetTextToChar(e, myTN, n, DIVS, True)
        S.rT = CDbl(MySTR)
        myTN = myTN + MySTR.Length + 1

        MySTR = GetTextToChar(e, myTN, n, DIVS, True)
        S.rX = CDbl(MySTR)
        myTN = myTN + MySTR.Length + 1

        MySTR = GetTextToChar(e, myTN, n, DIVS, True)
        S.rY = CDbl(MySTR)
        myTN = myTN + MySTR.Length + 1

        If (MyVER >= 8.165) Then
            'ONLY FOR CURRENT OR HIGHER VERSIONS
            MySTR = GetTextToChar(e, myTN, n, DIVS, True)
            S.IsChannel = CBool(MySTR)
            myTN = myTN + MySTR.Length + 1
        Else
            ' Records below version 8.165 carry no IsChannel field, so the flag defaults to False
            ' and no characters are consumed.
            S.IsChannel = False
        End If

        MySTR = GetTextToChar(e, myTN, n, DIVS, True)
        S.Sxx = CDbl(MySTR)
        myTN = myTN + MySTR.Length + 1

        MySTR = GetTextToChar(e, myTN, n, DIVS, True)
        S.Syy = CDbl(MySTR)
        myTN = myTN + MySTR.Length + 1

        MySTR = GetTextToChar(e, myTN, n, DIVS, True)
        S.T = CDbl(MySTR)
        myTN = myTN + MySTR.Length + 1

        MySTR = GetTextToChar(e, myTN, n, DIVS, True)
        S.tf = CDbl(MySTR)
        myTN = myTN + MySTR.Length + 1

        MySTR = GetTextToChar(e, myTN, n, DIVS, True)
        S.tP = CDbl(MySTR)
        myTN = myTN + MySTR.Length + 1

        MySTR = GetTextToChar(e, myTN, n, DIVS, True)
        S.tw = CDbl(MySTR)
        myTN = myTN + MySTR.Length + 1

        MySTR = GetTextToChar(e, myTN, n, DIVS, True)
        S.W = CDbl(MySTR)
        myTN = myTN + MySTR.Length + 1

        MySTR = GetTextToChar(e, myTN, n, DIVS, True)
        S.Zxx = CDbl(MySTR)
        myTN = myTN + MySTR.Length + 1

        MySTR = GetTextToChar(e, myTN, n, vbCrLf, True)
        S.Zyy = CDbl(MySTR)
        myTN = myTN + MySTR.Length + 2

        'DONE UPDATED ALL
        Return myTN

    End Function

    ''' <summary>
    ''' Fills a string grid indexed (column, row): row 0 holds titles, row 1 unit labels, and rows 2
    ''' to Myt+2 one Beam_Check each. It then draws a title, a 40-tall header and 20-tall cells,
    ''' column by column. For three checks and MyHDY=100, the header starts at 125, cells start at
    ''' 165 and 225 is returned. An empty S gives Myt = -1, no cells, and a return of 165.
    ''' </summary>
    Function PrintBeamCheckData(ByRef S() As Beam_Check, ByVal MyHDX As Integer, MyHDY As Integer, ByRef ev As System.Drawing.Printing.PrintPageEventArgs, ByRef MyI As ProjectInformation) As Integer

        Dim aStrTDATA(,) As String
        Dim bx, by As Single
        Dim tbx As Integer

        Dim sf, w1, Y1 As Single
        Dim t As Integer

        Dim u, u1, Myt As Integer
        Dim MyString As String

        'A RECTANGLE;
        Dim P1, P2 As New System.Drawing.PointF
        Dim myFR As System.Drawing.Rectangle


        'SIZE
        Dim sFnt As Integer = 14

        'FONT
        Dim myF1 As New Font("Arial", sFnt, FontStyle.Bold)
        Dim myFu As Font

        'DRAW AS SPECIFIC
        Dim MyPen As New Pen(System.Drawing.Color.Black)


        Dim MyBrush As New SolidBrush(System.Drawing.Color.Black)

        'ASSIGNE OTHERS

        Myt = S.GetUpperBound(0)

        ReDim Preserve aStrTDATA(16, Myt + 2)
        Dim MyCLMW(16) As Integer
        aStrTDATA(1, 0) = "Design"
        aStrTDATA(2, 0) = "Angle A"
        aStrTDATA(3, 0) = "Angle B"

        aStrTDATA(4, 0) = "Lx"
        aStrTDATA(5, 0) = "Ly"
        aStrTDATA(6, 0) = "Lb"
        aStrTDATA(7, 0) = "Cb"
        aStrTDATA(8, 0) = "Cmx"
        aStrTDATA(9, 0) = "Cmy"


        ' Only UnitSystem 1 or 2 fills row 1. The header loop reads the .Length of each row 1
        ' entry, so any other value leaves those entries Nothing and the loop fails there.
        Select Case MyI.UnitSystem
            Case 1
                'US UNITS
                aStrTDATA(1, 1) = "Code"
                aStrTDATA(2, 1) = "(deg)"
                aStrTDATA(3, 1) = "(deg)"

                aStrTDATA(4, 1) = "(ft)"
                aStrTDATA(5, 1) = "(ft)"
                aStrTDATA(6, 1) = "(ft)"
                aStrTDATA(7, 1) = " "
                aStrTDATA(8, 1) = " "
                aStrTDATA(9, 1) = " "
            Case 2
                'SI UNITS
                aStrTDATA(1, 1) = "Code"
                aStrTDATA(2, 1) = "(deg)"
                aStrTDATA(3, 1) = "(deg)"
                aStrTDATA(4, 1) = "(m)"
                aStrTDATA(5, 1) = "(m)"
                aStrTDATA(6, 1) = "(m)"
                aStrTDATA(7, 1) = " "
                aStrTDATA(8, 1) = " "
                aStrTDATA(9, 1) = " "
        End Select

        For u = 2 To Myt + 2
            aStrTDATA(1, u) = S(u - 2).SteelCode
            aStrTDATA(2, u) = S(u - 2).AnA
            aStrTDATA(3, u) = S(u - 2).AnB

            aStrTDATA(4, u) = S(u - 2).Lx
            aStrTDATA(5, u) = S(u - 2).Ly
            aStrTDATA(6, u) = S(u - 2).Lb
            aStrTDATA(7, u) = S(u - 2).Cb
            aStrTDATA(8, u) = S(u - 2).CmX
            aStrTDATA(9, u) = S(u - 2).CmY
        Next u


        'COLUMN WIDTHS
        MyCLMW(1) = 80
        ' Column 1 (the code) is 80 wide and columns 2 to 9 are 50 wide, so the table spans 480.
        For tbx = 2 To 9
            MyCLMW(tbx) = 50
        Next tbx
        '''''''''''''''''''''''''''''''''''''''
        'PRINT TITTLE
        '''''''''''''''''''''''''''''''''''''''
        sFnt = 12

        'FONT
        myF1.Dispose()
        myF1 = New Font("Times New Roman", sFnt, FontStyle.Underline)

        MyString = "Table: Steel Design Code and Beam Factors"


        ev.Graphics.DrawString(MyString, myF1, MyBrush, MyHDX, MyHDY)
        MyHDY = MyHDY + 25

        '''''''''''''''''''''''''''''''''''''''
        'PRINT HEADER
        '''''''''''''''''''''''''''''''''''''''
        bx = MyHDX
        tbx = MyHDX

        ' MyCLMW(0) = 0 makes the first pass add nothing, so column 1 starts at MyHDX and each
        ' later column starts where the previous one ended.
        MyCLMW(0) = 0

        For u = 1 To 9
            sf = MyCLMW(u)
            w1 = 40
            tbx = tbx + MyCLMW(u - 1)
            bx = tbx
            by = MyHDY
            'RECTANGLE
            ev.Graphics.DrawRectangle(MyPen, bx, by, sf, w1)

            '1ST LINE
            sFnt = 8
            ' Each header font is disposed before it is replaced. The Regular font made for the
            ' second header line is the one the data cells below are drawn with.
            If myFu IsNot Nothing Then myFu.Dispose()
            myFu = New Font("Times New Roman", sFnt, FontStyle.Italic)

            ' Centres text using an estimated 2.5 units of half-width per character: for a 50-wide
            ' column at x=100, "Lx" starts at 100 + 25 − 5 = 120.
            t = CInt(bx + sf / 2 - aStrTDATA(u, 0).Length * 2.5)
            ev.Graphics.DrawString(aStrTDATA(u, 0), myFu, MyBrush, t, MyHDY + 10)

            '2SD LINE
            sFnt = 8
            myFu.Dispose()
            myFu = New Font("Times New Roman", sFnt, FontStyle.Regular)

            t = CInt(bx + sf / 2 - aStrTDATA(u, 1).Length * 2.5)
            ev.Graphics.DrawString(aStrTDATA(u, 1), myFu, MyBrush, t, MyHDY + 25)

            Y1 = by + w1

            For u1 = 2 To Myt + 2
                'DRAW EACH RECTANGLE
                ev.Graphics.DrawRectangle(MyPen, bx, Y1, sf, 20)
                ' Cells use 3 units per character, and Len returns 0 for a Nothing entry instead
                ' of throwing.
                t = CInt((bx + sf / 2 - Len(aStrTDATA(u, u1)) * 3))
                ev.Graphics.DrawString(aStrTDATA(u, u1), myFu, MyBrush, t, Y1 + 5)
                Y1 = Y1 + 20
            Next u1
        Next u

        'UPDATE
        myF1.Dispose()
        If myFu IsNot Nothing Then myFu.Dispose()
        MyPen.Dispose()
        MyBrush.Dispose()
        ' Y1 is the bottom of the last column drawn; every column has the same number of rows, so
        ' this is the bottom of the table.
        PrintBeamCheckData = CInt(Y1)
    End Function

#End Region


End Module
