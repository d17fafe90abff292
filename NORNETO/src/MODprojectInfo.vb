''' <summary>
''' Holds the single project header used across the program (GeneralInfo), sets its unit systems,
''' and saves and reloads it as text.
''' </summary>
Module MODprojectInfo

    Public GeneralInfo As ProjectInformation

    ''' <summary>
    ''' The Unit fields are display labels. The Conv factors turn input values into the base units
    ''' of the chosen system, and the Round fields set the digits shown.
    ''' </summary>
    Public Structure ProjectInformation
        ' Project Info
        Dim Name As String
        Dim Engineer As String
        Dim FileNumber As String
        Dim CalcDate As String
        Dim Description As String
        Dim Company As String
        Dim Left As Double
        Dim Right As Double
        Dim Top As Double
        Dim Bottom As Double
        ' Units
        Dim UnitL As String     ' length
        Dim UnitF As String     ' force
        Dim UnitS As String     ' stress
        Dim UnitD As String     ' displacement
        Dim UnitDS As String    ' density
        Dim UnitC As String     ' cohesion
        Dim UnitSystem As Integer ' 1=US, 2 to 6 = metric systems
        Dim UnitA As String     ' area 
        Dim UnitSxx As String   ' section modulus 
        Dim UnitI As String     ' moment of inertia 
        Dim UnitgMat As String  ' Material unit weight 
        Dim UnitE As String     ' Modulus of Elasticity (Modulus) 
        Dim UnitFy As String    ' yield stress 
        Dim UnitWL As String    ' UnitWL Line Load 
        Dim UnitWDL As String    ' unit distributed load 
        Dim UnitQ As String     '  UnitQ pressure 
        Dim UnitM As String     ' moment
        ' Conversion from input units to kip-ft
        Dim ConvE As Double     ' Modulus of Elasticity (Modulus) 
        Dim ConvAE As Double    ' area 
        Dim ConvEA As Double    ' (kips) 
        Dim ConvG As Double     ' Material unit weight 
        Dim ConvC As Double     '  UnitQ pressure 
        Dim ConvDX As Double    ' displacement
        Dim ConvLD As Double    ' distributed length
        Dim ConvEL As Double    ' deflection 
        Dim ConvWLtoF As Double    '  line Load to Force 

        ' Sig Digits to display
        Dim RoundA As Integer  ' area Digits
        Dim RoundIX As Integer ' moment of inertia 
        Dim RoundSX As Integer ' section modulus  
        Dim RoundDX As Integer ' displacement
        Dim RoundF As Integer  ' force
        Dim RoundM As Integer  ' moment

    End Structure


    ''' <summary>
    ''' Sets the text fields, drawing extents and US units. UnitC, UnitA, the Conv factors, RoundF
    ''' and RoundM are not touched. Call the overload with a unit system to fill those.
    ''' </summary>
    Public Sub ResetProjectInfo(ByRef MyI As ProjectInformation)
        ' Initializes project info and sets defaults
        MyI.Name = "My Project"
        MyI.FileNumber = "1"
        MyI.Engineer = "Engineer"
        ' Today is stored as text in the current date format.
        MyI.CalcDate = Today
        MyI.Description = "Deep Excavation Project"
        MyI.Company = "My Company"

        ' Drawing extents start at 200 wide by 200 high, centred on 0 horizontally.
        MyI.Left = -100.0
        MyI.Right = 100.0
        MyI.Top = 200.0
        MyI.Bottom = 0.0

        ' Initialize defaults in English
        MyI.UnitD = "in"
        MyI.UnitDS = "pcf"
        MyI.UnitF = "k"
        MyI.UnitL = "ft"
        MyI.UnitS = "ksf"
        MyI.UnitFy = "ksi"
        MyI.UnitSystem = 1

        MyI.RoundA = 2
        MyI.RoundDX = 3
        MyI.RoundSX = 2
        MyI.RoundIX = 2

    End Sub

    ''' <summary>
    ''' Any MyU outside 1 to 6 matches no Case and leaves MyI unchanged.
    ''' </summary>
    Public Sub ResetProjectInfo(ByRef MyI As ProjectInformation, ByRef MyU As Integer)
        ' Sets units, conversion factors and display digits for unit system MyU
        '
        ' Initialize defaults in English
        Select Case MyU
            Case 1
                MyI.UnitD = "in"
                MyI.UnitDS = "pcf"
                MyI.UnitF = "k"
                MyI.UnitL = "ft"
                MyI.UnitS = "ksf"
                MyI.UnitC = "psf"
                MyI.UnitA = "in^2"
                MyI.UnitE = "ksi"
                MyI.UnitgMat = "kcf"
                MyI.UnitI = "in4"
                MyI.UnitSxx = "in3"
                MyI.UnitFy = "ksi"
                MyI.UnitWL = "klf"
                MyI.UnitWDL = "plf"
                MyI.UnitQ = "psi"
                MyI.UnitM = "k-ft"
                ' Conversion values to Kip-ft
                MyI.UnitSystem = 1
                MyI.ConvE = 1.0                                 ' ksi to Kfit/ft2
                MyI.ConvAE = 1.0                                ' in2 to ft2 
                ' For example, 120 pcf * (1/1000) = 0.12 kcf.
                MyI.ConvG = 1.0 / 1000.0                       ' pcf to kfit/ft2
                MyI.ConvC = 1.0 / 1000.0                       ' psf to kfit/ft2
                ' For example, 6 in * (1/12) = 0.5 ft.
                MyI.ConvDX = 1.0 / 12.0                         ' in to ft
                ' In every case ConvLD is 1 / ConvDX, the number of displacement units in one
                ' length unit. Here 1 ft = 12 in.
                MyI.ConvLD = 12                                 ' distance
                MyI.ConvEA = 1.0                                ' ksi in2 to kip
                MyI.ConvEL = 12.0 * 12.0                        ' ksi in2 to kip-ft2
                MyI.ConvWLtoF = 1.0 / 1000.0                    ' klf to kips/ft

                ' Sig Digits to display
                MyI.RoundA = 2    ' area Digits
                MyI.RoundDX = 3   ' displacement 
                MyI.RoundSX = 2   ' section modulus 
                MyI.RoundIX = 2   ' moment of inertia 
                MyI.RoundF = 2
                MyI.RoundM = 2


            Case 2
                MyI.UnitD = "cm"
                MyI.UnitDS = "kN/m3"
                MyI.UnitF = "kN"
                MyI.UnitL = "m"
                MyI.UnitS = "kPa"
                MyI.UnitC = "kPa"
                MyI.UnitA = "cm2"
                MyI.UnitE = "MPa"
                MyI.UnitgMat = "kN/m3"
                MyI.UnitI = "cm4"
                MyI.UnitSxx = "cm3"
                MyI.UnitFy = "MPa"
                MyI.UnitWL = "kN/m"
                ' In the metric systems, distributed loads use the same unit as line loads.
                MyI.UnitWDL = MyI.UnitWL
                MyI.UnitQ = "kPa"
                MyI.UnitM = "kN-m"

                ' Conversion values to kN-m
                MyI.UnitSystem = 2
                ' MPa to kPa (kN/m2). For example, 200 MPa * 1000 = 200000 kPa.
                MyI.ConvE = 1000.0
                ' cm2 to m2. For example, 50 cm2 / 10000 = 0.005 m2.
                MyI.ConvAE = 1.0 / 10000.0
                MyI.ConvG = 1.0
                MyI.ConvC = 1.0
                MyI.ConvDX = 1.0 / 100.0
                MyI.ConvLD = 100
                MyI.ConvEA = 1.0 * 100.0 * 100.0                      ' ksi in2 to kip
                MyI.ConvEL = 1.0                                                  ' ksi in2 to kip-ft2
                MyI.ConvWLtoF = 1.0                                               ' klf to kips/ft

                ' Sig Digits to display
                MyI.RoundA = 2    ' area Digits
                MyI.RoundDX = 3   ' displacement 
                MyI.RoundSX = 2   ' section modulus 
                MyI.RoundIX = 2   ' moment of inertia 
                MyI.RoundF = 1
                MyI.RoundM = 1

            Case 3
                MyI.UnitD = "mm"
                MyI.UnitDS = "N/m3"
                MyI.UnitF = "N"
                MyI.UnitL = "m"
                MyI.UnitS = "Pa"
                MyI.UnitC = "Pa"
                MyI.UnitA = "mm2"
                MyI.UnitE = "N/mm2"
                MyI.UnitgMat = "N/m3"
                MyI.UnitI = "mm4"
                MyI.UnitSxx = "mm3"
                MyI.UnitFy = "N/mm2"
                MyI.UnitWL = "N/m"
                MyI.UnitWDL = MyI.UnitWL
                MyI.UnitQ = "N/m2"
                MyI.UnitM = "N-m"
                '
                ' Conversion values to N-m
                MyI.UnitSystem = 3
                MyI.ConvE = 1.0
                MyI.ConvAE = 1.0
                MyI.ConvG = 1.0
                MyI.ConvC = 1.0
                ' mm to m. For example, 25 mm / 1000 = 0.025 m.
                MyI.ConvDX = 1.0 / 1000.0
                MyI.ConvLD = 1000
                MyI.ConvEA = 1.0                                ' ksi in2 to kip
                MyI.ConvEL = 1000 * 1000.0                 ' ksi in2 to kip-ft2
                MyI.ConvWLtoF = 1.0

                ' Sig Digits to display
                MyI.RoundA = 2    ' area Digits
                MyI.RoundDX = 3   ' displacement 
                MyI.RoundSX = 2   ' section modulus 
                MyI.RoundIX = 2   ' moment of inertia 
                MyI.RoundF = 1
                MyI.RoundM = 1

            Case 4
                MyI.UnitD = "cm"
                MyI.UnitDS = "T/m3"
                MyI.UnitF = "T"
                MyI.UnitL = "m"
                MyI.UnitS = "T/m2"
                MyI.UnitC = "T/m2"
                MyI.UnitA = "cm2"
                MyI.UnitE = "T/m2"
                MyI.UnitgMat = "T/m3"
                MyI.UnitI = "cm4"
                MyI.UnitSxx = "cm3"
                MyI.UnitFy = "T/m2"
                MyI.UnitWL = "T/m"
                MyI.UnitWDL = MyI.UnitWL
                MyI.UnitQ = "T/m2"
                MyI.UnitM = "T-m"
                ' Conversion values to T-m
                MyI.UnitSystem = 4
                MyI.ConvE = 1.0
                MyI.ConvAE = 1.0 / 10000.0
                MyI.ConvG = 1.0
                MyI.ConvC = 1.0
                MyI.ConvDX = 1.0 / 100.0
                MyI.ConvLD = 100
                MyI.ConvEA = 1.0 * 100.0 * 100.0                      ' ksi in2 to kip
                MyI.ConvEL = 1.0                                                  ' ksi in2 to kip-ft2
                MyI.ConvWLtoF = 1.0                                               ' klf to kips/ft

                ' Sig Digits to display
                MyI.RoundA = 2    ' area Digits
                MyI.RoundDX = 3   ' displacement 
                MyI.RoundSX = 2   ' section modulus 
                MyI.RoundIX = 2   ' moment of inertia 
                MyI.RoundF = 2
                MyI.RoundM = 3

            Case 5
                MyI.UnitD = "cm"
                MyI.UnitDS = "kg/m3"
                MyI.UnitF = "kg"
                MyI.UnitL = "m"
                MyI.UnitS = "kg/m2"
                MyI.UnitC = "kg/m2"
                MyI.UnitA = "cm2"
                MyI.UnitE = "kg/cm2"
                MyI.UnitgMat = "kg/m3"
                MyI.UnitI = "cm4"
                MyI.UnitSxx = "cm3"
                MyI.UnitFy = "kg/cm2"
                MyI.UnitWL = "kg/m"
                MyI.UnitWDL = MyI.UnitWL
                MyI.UnitQ = "kg/cm2"
                MyI.UnitM = "kg-m"
                ' Conversion values to kg-m
                MyI.UnitSystem = 5
                MyI.ConvE = 1.0
                MyI.ConvAE = 1.0
                MyI.ConvG = 1.0
                MyI.ConvC = 1.0
                MyI.ConvDX = 1.0 / 100.0                         ' cm to m
                MyI.ConvLD = 100
                MyI.ConvEA = 1.0
                MyI.ConvEL = 10000
                MyI.ConvWLtoF = 1.0

                ' Sig Digits to display
                MyI.RoundA = 2    ' area Digits
                MyI.RoundDX = 3   ' displacement 
                MyI.RoundSX = 2   ' section modulus 
                MyI.RoundIX = 2   ' moment of inertia 
                MyI.RoundF = 1
                MyI.RoundM = 1

            Case 6
                MyI.UnitD = "m"
                MyI.UnitDS = "kN/m3"
                MyI.UnitF = "kN"
                MyI.UnitL = "m"
                MyI.UnitS = "kPa"
                MyI.UnitC = "kPa"
                MyI.UnitA = "m2"
                MyI.UnitE = "MPa"
                MyI.UnitgMat = "kN/m3"
                MyI.UnitI = "m4"
                MyI.UnitSxx = "m3"
                MyI.UnitFy = "MPa"
                MyI.UnitWL = "kN/m"
                MyI.UnitWDL = MyI.UnitWL
                MyI.UnitQ = "kPa"
                MyI.UnitM = "kN-m"

                ' Conversion values to kN-m
                MyI.UnitSystem = 6
                ' All other quantities are already in m and kN, so only the modulus needs scaling
                ' from MPa to kPa.
                MyI.ConvE = 1000.0
                MyI.ConvAE = 1.0
                MyI.ConvG = 1.0
                MyI.ConvC = 1.0
                MyI.ConvDX = 1.0
                MyI.ConvLD = 1.0
                MyI.ConvEA = 1.0
                MyI.ConvEL = 1.0
                MyI.ConvWLtoF = 1.0

                ' Sig Digits to display
                MyI.RoundA = 7    ' area Digits
                MyI.RoundDX = 6   ' displacement 
                MyI.RoundSX = 10   ' section modulus 
                MyI.RoundIX = 10   ' moment of inertia 
                MyI.RoundF = 1
                MyI.RoundM = 1

        End Select

    End Sub

    ''' <summary>
    ''' Draws the company, page, date and file lines, then two boxed rows. It returns the height
    ''' used, always 14 + 40 + 30 + 35 + 10 = 129, so the caller can start the body at MyYo + 129.
    ''' </summary>
    Public Function PrintHeader(ByVal MyI As ProjectInformation, ByVal MyXo As Integer, ByVal MyYo As Integer, ByRef ev As System.Drawing.Printing.PrintPageEventArgs, ByVal MyPGN As Integer) As Integer
        ' Returns height of the printed header
        Dim headfontsize As Integer = 14        ' header title
        Dim bh As Double = MyYo   ' Initialize base head of text
        Dim bl As Double = MyXo   ' Initialize base left of text
        Dim hf As New Font("Arial", headfontsize, FontStyle.Bold)
        Dim sb As Pen = New Pen(System.Drawing.Color.Black)

        Dim x, y, w, h As Single


        ' Set up
        Dim mybrush As New System.Drawing.SolidBrush(System.Drawing.Color.Black)

        sb.Width = 1

        ' This font replaces the Arial one before anything is drawn, so Arial is never used.
        hf.Dispose()
        hf = New Font("Times New Roman", 18, FontStyle.Bold)
        ev.Graphics.DrawString(MyI.Company, hf, mybrush, bl, bh)
        hf.Dispose()
        hf = New Font("Times New Roman", 10, FontStyle.Bold)
        ev.Graphics.DrawString("Page: " & MyPGN, hf, mybrush, 600, bh)
        bh = bh + 14
        ' This shows the day of printing. CalcDate is not used on the printed header.
        ev.Graphics.DrawString("Date: " & Today, hf, mybrush, 600, bh)
        ' Drawn 14 below the date without moving bh. The following +40 clears it.
        ev.Graphics.DrawString("File: " & MyI.FileNumber, hf, mybrush, 600, bh + 14)
        bh = bh + 40
        ' DesignSections(nDesignSection) must be a valid entry when a page is printed, or this
        ' line throws.
        ev.Graphics.DrawString("Project: " & MyI.Name & ", Design Section: " & DesignSections(nDesignSection).Name, hf, mybrush, bl + 5, bh)
        x = CSng(bl) : y = CSng(bh - 2) : w = 700 : h = 25.0
        ev.Graphics.DrawRectangle(sb, x, y, w, h)
        bh = bh + 30
        ev.Graphics.DrawString("Prepared by: " & MyI.Engineer, hf, mybrush, bl + 5, bh)
        x = CSng(bl) : y = CSng(bh - 2) : w = 700 : h = 25.0
        ev.Graphics.DrawRectangle(sb, x, y, w, h)
        bh = bh + 35

        ' Save 
        y = CSng(bh)
        bh = bh + 10

        hf.Dispose()
        sb.Dispose()
        mybrush.Dispose()

        PrintHeader = bh - MyYo

    End Function

    Public Sub ProjectInfoToString(ByRef e As String, ByRef P As ProjectInformation, ByRef DIVS As String)
        ' Take  P and add to e

        ' clean up input     P.Name 
        If P.Description Is Nothing Then
            P.Description = " "
        Else
            ' The reader splits text fields on vbNewLine, so a line break inside Description would
            ' shift every field after it.
            P.Description = P.Description.Replace(vbNewLine, " ")
        End If
        ' Nothing becomes a single space so every line gets some text. P is ByRef, so this cleanup
        ' also changes the caller's structure.
        If P.Engineer Is Nothing Then P.Engineer = " "
        If P.FileNumber Is Nothing Then P.FileNumber = " "
        If P.Company Is Nothing Then P.Company = " "
        If P.Name Is Nothing Then P.Name = " "

        e += P.Name + vbNewLine
        e += P.FileNumber + vbNewLine
        e += P.Engineer + vbNewLine
        e += P.Description + vbNewLine
        e += P.Company + vbNewLine
        ' Date
        Try
            ' Save Date
            e += P.CalcDate.ToString + vbNewLine
        Catch ex As Exception
            ' If no calc date then use today
            P.CalcDate = Today
            ' CalcDate is a String, so Nothing makes ToString throw. Today is then stored in P and
            ' written instead.
            e += P.CalcDate.ToString + vbNewLine
        End Try
        ' Bottom is followed by DIVS as well, so the unit fields continue on the same line.
        e += P.Left & DIVS & P.Right & DIVS & P.Top & DIVS & P.Bottom & DIVS
        ' These are the only units saved. The other unit strings, conversions and digits are not
        ' stored, so a reader has to rebuild them from UnitSystem with ResetProjectInfo(MyI, MyU).
        e += P.UnitSystem & DIVS & P.UnitD & DIVS & P.UnitDS & DIVS & P.UnitF & DIVS & P.UnitL & DIVS & P.UnitS & vbNewLine

    End Sub

    ''' <summary>
    ''' Reads back one block written by ProjectInfoToString, so the field order here must match that
    ''' writer exactly. After each field the counter moves past the text just read plus its
    ''' separator: 2 for vbNewLine (CR LF) and 1 for DIVS, so DIVS must be a single character.
    ''' </summary>
    Public Function StringToProjectInfo(ByRef e As String, ByVal nST As Integer, ByRef P As ProjectInformation, ByRef DIVS As String) As Integer
        ' Extracts next set of input from e stream
        '  A DIV follows each entry on output stream.   This function skips forward to
        ' next DIV position each time it is called and then gets the info.
        '       it returns the stream index to begin search next time
        Dim MaxIndexChar As Object = e.Length - 1
        Dim ST As String
        Dim nCntr As Integer = nST

        P.Name = GetTextToChar(e, nCntr, MaxIndexChar, vbNewLine, True)
        ST = P.Name.ToString
        ' The 2 skips the CR LF pair. If the Description text had kept a line break, every later
        ' field would be read one line out of place.
        nCntr += (ST.Length + 2)
        P.FileNumber = GetTextToChar(e, nCntr, MaxIndexChar, vbNewLine, True)
        ST = P.FileNumber.ToString
        nCntr += (ST.Length + 2)
        P.Engineer = GetTextToChar(e, nCntr, MaxIndexChar, vbNewLine, True)
        ST = P.Engineer.ToString
        nCntr += (ST.Length + 2)
        P.Description = GetTextToChar(e, nCntr, MaxIndexChar, vbNewLine, True)
        ST = P.Description.ToString
        nCntr += (ST.Length + 2)
        P.Company = GetTextToChar(e, nCntr, MaxIndexChar, vbNewLine, True)
        ST = P.Company.ToString
        nCntr += (ST.Length + 2)

        ' Get Date
        ST = GetTextToChar(e, nCntr, MaxIndexChar, vbNewLine, True)
        P.CalcDate = ST
        nCntr += (ST.Length + 2)
        ' Scale

        P.Left = GetTextToChar(e, nCntr, MaxIndexChar, DIVS, True)
        ' The skip length comes from the Double turned back into text. It lines up only when the
        ' saved text is exactly how this value formats, which is what the & in ProjectInfoToString
        ' writes.
        ST = P.Left.ToString
        nCntr += (ST.Length + 1)
        P.Right = GetTextToChar(e, nCntr, MaxIndexChar, DIVS, True)
        ST = P.Right.ToString
        nCntr += (ST.Length + 1)
        P.Top = GetTextToChar(e, nCntr, MaxIndexChar, DIVS, True)
        ST = P.Top.ToString
        nCntr += (ST.Length + 1)
        P.Bottom = GetTextToChar(e, nCntr, MaxIndexChar, DIVS, True)
        ST = P.Bottom.ToString
        nCntr += (ST.Length + 1)

        ' Units
        P.UnitSystem = GetTextToChar(e, nCntr, MaxIndexChar, DIVS, True)
        ' Converting the text to Integer throws when the field is not numeric, for example when
        ' the counter has drifted onto a unit name.
        ST = P.UnitSystem.ToString
        nCntr += (ST.Length + 1)
        P.UnitD = GetTextToChar(e, nCntr, MaxIndexChar, DIVS, True)
        ST = P.UnitD.ToString
        nCntr += (ST.Length + 1)
        P.UnitDS = GetTextToChar(e, nCntr, MaxIndexChar, DIVS, True)
        ST = P.UnitDS.ToString
        nCntr += (ST.Length + 1)
        P.UnitF = GetTextToChar(e, nCntr, MaxIndexChar, DIVS, True)
        ST = P.UnitF.ToString
        nCntr += (ST.Length + 1)
        P.UnitL = GetTextToChar(e, nCntr, MaxIndexChar, DIVS, True)
        ST = P.UnitL.ToString
        nCntr += (ST.Length + 1)
        ' UnitS is the last field in the block and ends with vbNewLine, not DIVS, so the skip is 2
        ' here.
        P.UnitS = GetTextToChar(e, nCntr, MaxIndexChar, vbNewLine, True)
        ST = P.UnitS.ToString
        nCntr += (ST.Length + 2)

        ' This is the index just past this block, where the caller starts reading whatever comes
        ' next.
        Return nCntr

    End Function


End Module
