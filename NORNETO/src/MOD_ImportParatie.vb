' Imports wall-project settings from text lines, each one a keyword followed by a value.
' WINPARA_Get_DS_ProjParam passes every line to WINPARA_RET_projPARAM, which splits it and maps
' the keyword to an internal name, then sets unit labels, conversion factors, wall geometry and
' default chart styles on a DesignSection. The unit line has to come before any coordinate line,
' because each coordinate is scaled by ConvL at the moment it is read. WINPARA_GetVAL and
' WINPARA_GetVALFullLine parse a value with force and length exponents and scale it by factors
' from WINPARA_CONV. WINPARA_GetSide turns a problem type and wall flag into a sign, and
' ArrayObject_ToString joins an array into newline-separated text.
Imports System.Math
Imports System.IO.StringReader
Imports NORNETO.ModMain
Partial Module MOD_ImportParatie
    Private oRand As New Random
    ''' <summary>
    ''' Joins every element of AO into one string, with a vbNewLine after each element. Any
    ''' exception, such as AO being Nothing or not an array, is swallowed and the text built so far
    ''' is returned. If nothing was appended, the result is Nothing.
    ''' </summary>
    Public Function ArrayObject_ToString(ByRef AO As Object) As String
        Dim tempS As String
        Try
            ' AO is late bound, so any array works; for an empty array GetUpperbound(0) is -1 and
            ' the loop body never runs.
            For i = 0 To AO.getUpperbound(0)
                tempS &= AO(i).ToString & vbNewLine
            Next

        Catch ex As Exception

        End Try
        Return tempS
    End Function
    ''' <summary>
    ''' Parses five space-separated tokens, "value idF vF idL vL", and returns value * SF^vF *
    ''' SL^vL, where SF and SL come from WINPARA_CONV for the codes idF and idL in unit system MyU.
    ''' For "10 1 1 2 -2" the result is 10 * SF * SL^-2. A doubled space yields an empty token whose
    ''' numeric conversion throws, and a missing separator gives IndexOf -1 and a negative Substring
    ''' length; neither exception is caught here.
    ''' </summary>
    Public Function WINPARA_GetVAL(tempS As String, MyU As Integer, ConvFtoLBF As Boolean) As Double

        ' DeepXcav Metric 
        '         -------  BARsa  kN/m3  kPa    Paulsa    m

        ' tempS imediat .WRC se inmulteste cu uc 
        ' In winpara valorile sunt in unitati eng. 


        ' in baza lor se face det uF L uL 
        ' date dupa cum urmeaza:
        ' MF=1  arata ca se w dat in unitati Engleze. 
        ' DeepXcav rezolva problema in unitati metrice. 
        ' UNITS FROM         To FROM File     UF     &       UL     from DCY 
        ' 1 - British unit + foot 
        ' 2 - SI,            meter 
        ' 3 - kN/m3, KPa 



        Dim tempA As Integer = 0
        Dim spaceP As Integer
        Dim ua As Double = 1
        Dim idF As Integer
        Dim idL As Integer
        Dim SF As Double
        Dim SL As Double
        Dim val As Double
        Dim vF As Double
        Dim vL As Double
        Dim vD As Double
        Dim ss As String
        ' The last token is ended by the newline rather than a space, so one is appended when the
        ' caller passes a bare line.
        If Not tempS.EndsWith(vbNewLine) Then tempS &= vbNewLine
        spaceP = tempS.IndexOf(" ", 0)
        ' Each token runs from the cursor tempA up to the next separator, and the assignment after
        ' it relies on implicit string-to-number conversion.
        ss = tempS.Substring(tempA, spaceP - tempA)
        val = ss
        ' Advancing by the token length plus one skips the single separating space, so the next
        ' search starts at the next token.
        tempA += ss.Length + 1


        spaceP = tempS.IndexOf(" ", tempA)
        ss = tempS.Substring(tempA, spaceP - tempA)
        ' idF and idL are Integer, so a fractional token here is rounded by the implicit
        ' conversion.
        idF = ss
        tempA += ss.Length + 1

        spaceP = tempS.IndexOf(" ", tempA)
        ss = tempS.Substring(tempA, spaceP - tempA)
        vF = ss
        tempA += ss.Length + 1


        spaceP = tempS.IndexOf(" ", tempA)
        ss = tempS.Substring(tempA, spaceP - tempA)
        idL = ss
        tempA += ss.Length + 1


        ' The fifth token is closed by the newline that the check above guarantees; the cursor
        ' update after it is not read again.
        spaceP = tempS.IndexOf(vbNewLine, tempA)
        ss = tempS.Substring(tempA, spaceP - tempA)
        vL = ss
        tempA += ss.Length + 1

        ' The factors are looked up only after all tokens are read and are then applied as powers;
        ' vF = 1 with vL = -2 gives SF / SL^2 in a single multiplication.
        SF = WINPARA_CONV("F", idF, MyU)
        SL = WINPARA_CONV("L", idL, MyU)
        val = val * SF ^ vF * SL ^ vL
        Return val
    End Function
    ''' <summary>
    ''' Returns -1 or 1. Type 0 gives -1 when IsLeftWallB is True and 1 otherwise, and type 1
    ''' reverses that. Types 2 and 3 ignore the flag and give 1 and -1, and any other type keeps the
    ''' initial -1. IsLeftWallB is ByRef but never changed.
    ''' </summary>
    Public Function WINPARA_GetSide(ProblemType As Integer, ByRef IsLeftWallB As Boolean) As Integer
        'SV SERIES:
        'Input code 1   PROBLEM TYPE 2,       LEFT & RIGHT WALL PANELS
        '	0 - classical problem   where left wall is left and right 
        '	1 - Left wall is right  and right wall is left 
        'DW SERIES:
        'Input code 2   PROBLEM TYPE 3	      BOTH WALLS RIGHT
        '	0 - left wall is right
        '	1 - Left wall is left
        '	2 - Right wall is Right
        '	3 - Right wall is left

        Dim tempI As Integer = -1
        Select Case ProblemType
            Case 0 ' classical 
                If IsLeftWallB = True Then
                    tempI = -1
                Else
                    tempI = 1
                End If
            Case 1 ' classical 
                If IsLeftWallB = True Then
                    tempI = 1
                Else
                    tempI = -1
                End If
            Case 2 ' classical 
                tempI = 1
            Case 3 ' classical 
                tempI = -1
        End Select
        Return tempI

    End Function
    ''' <summary>
    ''' Same parsing and scaling as WINPARA_GetVAL, but the line begins with one extra token that is
    ''' skipped, so six tokens are expected. For "X 10 1 1 2 -2" the result is again 10 * SF *
    ''' SL^-2, and the same single-space and exception rules apply.
    ''' </summary>
    Public Function WINPARA_GetVALFullLine(tempS As String, MyU As Integer, ConvFtoLBF As Boolean) As Double

        ' DeepXcav Metric 
        '         -------  BARsa  kN/m3  kPa    Paulsa    m

        ' tempS imediat .WRC se inmulteste cu uc 
        ' In winpara valorile sunt in unitati eng. 


        ' in baza lor se face det uF L uL 
        ' date dupa cum urmeaza:
        ' MF=1  arata ca se w dat in unitati Engleze. 
        ' DeepXcav rezolva problema in unitati metrice. 
        ' UNITS FROM         To FROM File     UF     &       UL     from DCY 
        ' 1 - British unit + foot 
        ' 2 - SI,            meter 
        ' 3 - kN/m3, KPa 

        Dim tempA As Integer
        Dim spaceP As Integer
        Dim ua As Double = 1
        Dim idF As Integer
        Dim idL As Integer
        Dim SF As Double
        Dim SL As Double
        Dim val As Double
        Dim vF As Double
        Dim vL As Double
        Dim vD As Double
        Dim ss As String
        If Not tempS.EndsWith(vbNewLine) Then tempS &= vbNewLine
        tempA = 0
        spaceP = tempS.IndexOf(" ", 0)
        ' The first token is only measured so the cursor can step past it; its text is never used.
        ss = tempS.Substring(tempA, spaceP - tempA)

        tempA += ss.Length + 1
        spaceP = tempS.IndexOf(" ", tempA)
        ss = tempS.Substring(tempA, spaceP - tempA)
        val = ss
        tempA += ss.Length + 1


        spaceP = tempS.IndexOf(" ", tempA)
        ss = tempS.Substring(tempA, spaceP - tempA)
        idF = ss
        tempA += ss.Length + 1

        spaceP = tempS.IndexOf(" ", tempA)
        ss = tempS.Substring(tempA, spaceP - tempA)
        vF = ss
        tempA += ss.Length + 1


        spaceP = tempS.IndexOf(" ", tempA)
        ss = tempS.Substring(tempA, spaceP - tempA)
        idL = ss
        tempA += ss.Length + 1


        spaceP = tempS.IndexOf(vbNewLine, tempA)
        ss = tempS.Substring(tempA, spaceP - tempA)
        vL = ss
        tempA += ss.Length + 1

        SF = WINPARA_CONV("F", idF, MyU)
        SL = WINPARA_CONV("L", idL, MyU)
        val = val * SF ^ vF * SL ^ vL
        Return val
    End Function
    ''' <summary>
    ''' Reads the project parameter lines of the import and fills DS with unit labels, walls and
    ''' default chart styles. Unit codes and conversion factors are returned ByRef. Any exception
    ''' ends processing silently and returns False with DS only partly filled.
    ''' </summary>
    Public Function WINPARA_Get_DS_ProjParam(ByRef AO As Object, ByRef DS As DesignSection, ByRef Winp() As String, ByRef ProbType As Integer,
                                             ByRef UnitF As Integer, ByRef UnitL As Integer, ByRef ConvF As Double, ByRef ConvL As Double,
                                             ByRef ConvDX As Double, ByRef LwallTop As Double, ByRef LwallBot As Double, ByRef RwallTop As Double,
                                             ByRef RwallBot As Double) As Boolean

        Dim tempS As String = " "
        Dim USEname As String = " "
        Dim ProjParam As String = " "
        Dim tempST As String
        Dim tempSL As String
        Dim uf, ul As Integer
        Dim i, N As Integer
        Dim LeftWallB As Boolean
        Dim LeftWallName As String

        Dim LwallX As Double
        Dim LW_Bottom As Double
        Dim LW_Top As Double

        Dim RightWallB As Boolean
        Dim RightWallName As String
        Dim Prob As Double

        Dim RwallX As Double
        Dim RW_Bottom As Double
        Dim RW_Top As Double
        ' OKB becomes False only inside the catch. The early exit for crossed walls returns the
        ' Boolean default False without reaching Return.
        Dim OKB As Boolean = True
        Try
            N = AO.GetUpperbound(0)

            For i = 0 To N
                ' A newline is appended because WINPARA_RET_projPARAM ends the value at the first
                ' vbNewLine. Without one it fails and leaves USEname as " ", so the line is
                ' ignored.
                tempS = AO(i).ToString & vbNewLine
                ' The reset matters: unknown keywords leave USEname untouched, so without it the
                ' previous line's name would be reused with the new value.
                USEname = " "
                ProjParam = WINPARA_RET_projPARAM(tempS, USEname)
                ' Lines are handled in file order. A coordinate read before the MeasUnit line is
                ' scaled by whatever ConvL the caller passed in.
                Select Case USEname
                    Case "Title"
                        DS.ProjectInfo.Name = ProjParam
                    Case "UnitSystem"

                        ' The first character of the value is the force code; codes other than 0
                        ' to 5 leave uf and ConvF unchanged. A value shorter than five characters
                        ' makes a later Substring throw, which the outer catch turns into False.
                        tempST = ProjParam.Substring(0, 1)
                        Select Case tempST
                            Case "0"
                                uf = 0
                                ConvF = 0.00980665 '1 / 101.972
                            Case "1"
                                uf = 1
                                ConvF = 9.80665
                            Case "2"
                                uf = 2
                                ConvF = 0.001
                            Case "3"
                                uf = 3
                                ConvF = 1
                            Case "4"
                                uf = 4
                                ConvF = 0.001
                            Case "5" ' ksf 
                                uf = 5
                                ConvF = 1
                        End Select
                        ' Index 13 of the full line is the fifth character of the value, because
                        ' "MeasUnit " is nine characters long; the same character is read again
                        ' below as ProjParam.Substring(4, 1). The ConvL and ConvDX set here are
                        ' replaced by the unit-system branch below whenever UnitSystem ends up as
                        ' 1 or 2.
                        tempSL = tempS.Substring(13, 1)
                        Select Case tempSL
                            Case "0"
                                ul = 0
                                ConvL = 1
                                ConvDX = 0.01         ' m 
                            Case "1"
                                ul = 1
                                ConvL = 0.001
                                ConvDX = 10.0     ' deci m 
                            Case "2"

                                ul = 2
                                ConvL = 0.01
                                ConvDX = 1      ' dm 
                            Case "3"
                                ul = 3
                                ConvL = 1 / 12
                                ConvDX = 1       ' in
                            Case "4"
                                ul = 4
                                ConvL = 1
                                ConvDX = 12       ' ft give me 
                        End Select
                        UnitF = uf
                        UnitL = ul
                        ' Force codes 0 to 3 select metric labels (UnitSystem 2), and 4 or 5
                        ' select English labels (UnitSystem 1). Any other code leaves the labels
                        ' and UnitSystem as they were before.
                        If tempST = "3" Or tempST = "2" Or tempST = "1" Or tempST = "0" Then
                            DS.ProjectInfo.UnitSystem = 2          ' metric 
                            DS.ProjectInfo.UnitL = "m"
                            DS.ProjectInfo.UnitDS = "kN/m3"
                            DS.ProjectInfo.UnitF = "kN"
                            DS.ProjectInfo.UnitD = "cm"
                            DS.ProjectInfo.UnitS = "kPa"

                        ElseIf (tempST = "4" Or tempST = "5") Then ' english
                            DS.ProjectInfo.UnitSystem = 1
                            DS.ProjectInfo.UnitL = "ft"
                            DS.ProjectInfo.UnitDS = "pcf"
                            DS.ProjectInfo.UnitF = "k"
                            DS.ProjectInfo.UnitD = "in"
                            DS.ProjectInfo.UnitS = "ksf"
                        End If

                        ' UnitF and UnitL are set again straight from the digits; CInt throws on a
                        ' non-digit character, ending the import with False.
                        UnitF = CInt(tempST)

                        tempST = ProjParam.Substring(4, 1)
                        UnitL = CInt(tempST)

                        ' Recomputes the factors from the file's length code into the project
                        ' length unit. For an English project, a file in metres gets ConvL 3.2808
                        ' (m to ft). For a metric project, feet give 12 * 0.0254 = 0.3048 and
                        ' inches 12 * 0.0254 / 12 = 0.0254.
                        Select Case DS.ProjectInfo.UnitSystem
                            Case 1 ' eng units 
                                Select Case ul ' the units in file 
                                    Case 0 ' 
                                        ConvL = 3.280839895013123 ' to ft . prob import file has m 
                                        ConvDX = 0.0254 ' in m to inches 
                                    Case 1
                                        ConvL = 0.0032808398950131233 'from mm to ft 
                                        ConvDX = 25.4
                                    Case 2
                                        ul = 2
                                        ConvL = 0.03280839895013123 'from cm to ft 
                                        ConvDX = 2.54
                                    Case 3
                                        ConvL = 1 / 12
                                        ConvDX = 1
                                    Case 4
                                        ConvL = 1
                                        ConvDX = 12
                                End Select

                            Case 2
                                Select Case ul
                                    Case 0
                                        ConvL = 1
                                        ConvDX = 0.01
                                    Case 1
                                        ConvL = 0.001
                                        ConvDX = 10
                                    Case 2
                                        ul = 2
                                        ConvL = 0.01
                                        ConvDX = 1
                                    Case 3
                                        ConvL = 1 * 12 * 0.0254 / 12
                                        ConvDX = 2.54
                                    Case 4
                                        ConvL = 1 * 12 * 0.0254
                                        ConvDX = 2.54
                                End Select

                        End Select
                    Case "LeftWall"
                        ' CBool reads the "True" or "False" text that WINPARA_RET_projPARAM made
                        ' from the file's flag.
                        LeftWallB = CBool(ProjParam)
                    Case "LeftWallName"
                        LeftWallName = ProjParam

                    Case "LW_X"
                        LwallX = CDbl(ProjParam)
                        ' Coordinates and elevations are scaled by ConvL into project length
                        ' units, and elevations are also handed back ByRef.
                        LwallX *= ConvL
                    Case "LW_Bottom"
                        LW_Bottom = CDbl(ProjParam)
                        LW_Bottom *= ConvL
                        LwallBot = LW_Bottom
                    Case "LW_Top"
                        LW_Top = CDbl(ProjParam)
                        LW_Top *= ConvL
                        LwallTop = LW_Top
                    Case "RightWall"
                        RightWallB = CBool(ProjParam)
                    Case "RightWallName"
                        RightWallName = ProjParam
                    Case "RW_X"
                        RwallX = CDbl(ProjParam)
                        RwallX *= ConvL
                    Case "RW_Bottom"
                        RW_Bottom = CDbl(ProjParam)
                        RW_Bottom *= ConvL
                        RwallBot = RW_Bottom
                    Case "RW_Top"
                        RW_Top = CDbl(ProjParam)
                        RW_Top *= ConvL
                        RwallTop = RW_Top
                    Case "ProblemType"
                        Prob = CDbl(ProjParam)

                End Select
            Next
            ' Without a ProblemType line Prob stays 0, and CInt rounds a fractional value to the
            ' nearest integer.
            ProbType = CInt(Prob)
            ' A single active wall, left or right, always goes into MyWall(0), and Winp(0) records
            ' "L" or "R" so later steps know which file wall the slot holds. UseRightWall is True
            ' only when both walls are active, and with neither active MyWall and Winp keep their
            ' size on entry.
            If LeftWallB = True And RightWallB = False Then

                ReDim Preserve DS.MyWall(0)
                ReDim Preserve Winp(0)
                Winp(0) = "L"
                DS.UseRightWall = False

                DS.MyWall(0).Top = LW_Top 'Float64
                ' L runs from top to bottom elevation; a top of 2 and a bottom of -10 give L = 12.
                DS.MyWall(0).L = DS.MyWall(0).Top - LW_Bottom    'Float64    // panel width
                DS.MyWall(0).X = LwallX    ' coordonata x

            End If
            If LeftWallB = True And RightWallB = True Then
                ' Two walls are accepted only with the right wall strictly to the right, so equal
                ' X values also reject the file. This happens before any wall or style is written.
                If RwallX <= LwallX Then
                    tempS = "File cannot be imported because Right wall X < Left wall X."
                    ProjParam = "DeepXcav: Import file cannot be imported"
                    MsgBox(tempS, , ProjParam)
                    OKB = False
                    Exit Function
                End If
                ' ReDim Preserve resizes to exactly the needed count while keeping the other
                ' fields of the surviving entries.
                ReDim Preserve DS.MyWall(1)
                ReDim Preserve Winp(1)
                Winp(0) = "L"
                Winp(1) = "R"
                DS.UseRightWall = True
                DS.MyWall(0).Top = LW_Top 'Float64
                DS.MyWall(0).L = DS.MyWall(0).Top - LW_Bottom    'Float64    // panel width
                DS.MyWall(0).X = LwallX    ' coordonata x
                DS.MyWall(1).Top = RW_Top 'Float64
                DS.MyWall(1).L = DS.MyWall(1).Top - RW_Bottom    'Float64    // panel width
                DS.MyWall(1).X = RwallX    ' coordonata x
            End If

            If LeftWallB = False And RightWallB = True Then

                ReDim Preserve DS.MyWall(0)
                ReDim Preserve Winp(0)
                Winp(0) = "R"
                DS.UseRightWall = False
                DS.MyWall(0).Top = RW_Top 'Float64
                DS.MyWall(0).L = DS.MyWall(0).Top - RW_Bottom    'Float64    // panel width
                DS.MyWall(0).X = RwallX    ' coordonata x
            End If
            ' Every slot, including any kept from before when no wall is active, gets the same
            ' defaults: S, Sact and Spass of 1, and SP_ClaysM of 1.5.
            For i = 0 To DS.MyWall.GetUpperBound(0)
                DS.MyWall(i).S = 1
                DS.MyWall(i).Sact = 1
                DS.MyWall(i).Spass = 1 ' to MARK results 
                DS.MyWall(i).SP_ClaysM = 1.5 ' to mark results 
            Next
            ' Assigned only after ProjectInfo is complete, so MyInfo receives the final title and
            ' unit labels.
            DS.MyInfo = DS.ProjectInfo

            ' Two surface styles are set: entry 0 draws square markers with no line settings, and
            ' entry 1 draws a thick line without markers.
            ReDim Preserve DS.SurfaceSettings(1)
            ' marker settings 
            DS.SurfaceSettings(0).MarkStyle = 4 ' mssquare=4
            DS.SurfaceSettings(0).MarkSize = 5
            DS.SurfaceSettings(0).ForeColor = Color.Black
            DS.SurfaceSettings(0).BackColor = Color.White
            DS.SurfaceSettings(0).UseBackColor = True
            ' line settings 
            DS.SurfaceSettings(1).BackColor = Color.White
            DS.SurfaceSettings(1).ForeColor = Color.Magenta
            DS.SurfaceSettings(1).MarkSize = 0
            DS.SurfaceSettings(1).UseBackColor = False
            DS.SurfaceSettings(1).MarkStyle = 0
            DS.SurfaceSettings(1).UseLine = True
            ' The pen takes ForeColor's value when it is created, so ForeColor has to be set
            ' before this line; changing it later does not recolor the pen.
            DS.SurfaceSettings(1).MyPen = New Pen(DS.SurfaceSettings(1).ForeColor, 4.0)

            ReDim Preserve DS.WaterSettings(0)
            DS.WaterSettings(0).MyPen = New Pen(Color.Blue, 2.0)
            DS.WaterSettings(0).BackColor = Color.White
            DS.WaterSettings(0).ForeColor = Color.Black
            DS.WaterSettings(0).MarkSize = 5
            DS.WaterSettings(0).UseBackColor = True
            DS.WaterSettings(0).MarkStyle = 5

            ReDim Preserve DS.LayerLineSettings(0)
            DS.LayerLineSettings(0).MyPen = New Pen(Color.LightGray, 1.0)
            ' The dash style is set on the pen after construction; the water style above keeps a
            ' solid pen.
            DS.LayerLineSettings(0).MyPen.DashStyle = Drawing2D.DashStyle.Dash
            DS.LayerLineSettings(0).BackColor = Color.White
            DS.LayerLineSettings(0).ForeColor = Color.Black
            DS.LayerLineSettings(0).MarkSize = 5
            DS.LayerLineSettings(0).UseBackColor = True
            DS.LayerLineSettings(0).MarkStyle = 5


        Catch ex As Exception
            ' Any failure, such as a bad number in CDbl, stops at that line and returns False.
            ' Fields already set on DS, ByRef outputs and resized arrays stay as written.
            OKB = False
        End Try
        Return OKB
    End Function
    ''' <summary>
    ''' Splits one line at its first space. The keyword picks the internal name written to INP, and
    ''' the text from after that space up to the first vbNewLine is returned. For "LW_Top_Elevation
    ''' 3.5" plus a newline, the space is at index 16, Substring(17, 3) gives "3.5" and INP becomes
    ''' "LW_Top". Unknown keywords leave INP unchanged.
    ''' </summary>
    Public Function WINPARA_RET_projPARAM(ByRef tempIN As String, ByRef INP As String) As String
        ' "~" is returned when the line has no space, because Substring then throws before tempS1
        ' is assigned and the catch hides it.
        Dim tempS1 As String = "~"

        Try
            Dim ie As Integer = tempIN.IndexOf(" ")
            Dim Cuv As String = tempIN.Substring(0, ie)
            Dim vallen As Integer
            vallen = tempIN.IndexOf(vbNewLine)
            ie += 1
            ' The value keeps any further spaces, so a title of several words comes back whole.
            tempS1 = tempIN.Substring(ie, vallen - ie)

            Select Case Cuv
                Case "sTitle"
                    INP = "Title"
                Case "MeasUnit"
                    INP = "UnitSystem"
                Case "bLW_Active"
                    INP = "LeftWall"
                    ' Only an exact "1" becomes the text of True; any other value, such as "1.0"
                    ' or " 1" after a doubled space, becomes False.
                    If (tempS1 = "1") Then tempS1 = CStr(True) Else tempS1 = CStr(False)
                Case "LW_Name"
                    INP = "LeftWallName"
                Case "LW_Horiz_Coordinate"
                    INP = "LW_X"
                Case "LW_Bottom_Elevation"
                    INP = "LW_Bottom"
                Case "LW_Top_Elevation"
                    INP = "LW_Top"
                Case "bRW_Active"
                    INP = "RightWall"
                    If (tempS1 = "1") Then tempS1 = CStr(True) Else tempS1 = CStr(False)
                Case "sRW_Name"
                    INP = "RightWallName"
                Case "RW_Horiz_Coordinate"
                    INP = "RW_X"
                Case "RW_Bottom_Elevation"
                    INP = "RW_Bottom"
                Case "RW_Top_Elevation"
                    INP = "RW_Top"
                Case "ProblemType"
                    INP = "ProblemType"
            End Select
        Catch ex As Exception

        End Try
        Return tempS1
    End Function

End Module
