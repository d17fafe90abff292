' Builds the plain-text input for an external steel member checking program from a design
' section's walls, then reads that program's results back into the walls. Small formatters each
' return one card as a string: section shapes, elements, internal actions per station, categories,
' includes and the CHECK command. SetDesignSectionSteelWorldFile and PassWallToSteelWorldALL join
' these cards in a fixed order: units, materials, shapes, per-stage elements, include, then check.
' GenerateFiles_DesignSectionWall drives the whole path by writing the .STW command file and the
' .ACT action file, then parsing the .SIN output into each wall. Walls are tied across these files
' only by the labels "WL" and "WLSEC" plus the wall index, so those names must stay consistent.
Imports System.IO
Imports NORNETO.ModMain
Imports NORNETO.MOD_Caver

Partial Module MOD_SteelWorld
	Public SteelWorldDir As String
	Public SteelWorldTempFiles As String
	#Region "Interface to SteelWorld"
	Partial Public Class SteelWorld
        ''' <summary>
        ''' Minimal H shape card with only plate dimensions on a single line. The web thickness goes
        ''' out under the A= key, and the flange values go out as Bs/Es and Bi/Ei.
        ''' </summary>
        Public Function SetSectionProperties(ByRef HTypeName As String, ByRef HT As Double, ByRef Tweb As Double, ByRef Bs As Double, ByRef Tfs As Double, ByRef Bi As Double, ByRef Tfi As Double, ByRef R As Double) As String
            SetSectionProperties = ""
            Dim Answer As String = ""
            Answer = Answer & "shape name='" & HTypeName & "' "
            Answer = Answer & "type=H HT=" & HT & " A=" & Tweb & " Bs=" & Bs & " Es=" & Tfs & " Bi=" & Bi & " Ei=" & Tfi & " R=" & R & vbNewLine
            Return Answer
        End Function
        ''' <summary>
        ''' Same geometry line as the short overload, but it ends in " ," so an indented properties
        ''' line continues the card. Sxx and Syy are accepted but not written; Zxx and Zyy fill WPLX
        ''' and WPLY.
        ''' </summary>
        Public Function SetSectionProperties(ByRef HTypeName As String, ByRef HT As Double, ByRef Tweb As Double, ByRef Bs As Double, ByRef Tfs As Double, ByRef Bi As Double, ByRef Tfi As Double, ByRef R As Double, ByRef Ast As Double, ByRef Ixx As Double, ByRef Iyy As Double, ByRef JT As Double, ByRef Sxx As Double, ByRef Syy As Double, ByRef Zxx As Double, ByRef Zyy As Double) As String
            SetSectionProperties = ""
            Dim Answer As String = ""
            Answer = Answer & "shape name='" & HTypeName & "' "
            Answer = Answer & "type=H HT=" & HT & " A=" & Tweb & " Bs=" & Bs & " Es=" & Tfs & " Bi=" & Bi & " Ei=" & Tfi & " R=" & R & " ," & vbNewLine
            Answer = Answer & "             AREA=" & Ast & " JX= " & Ixx & " JY= " & Iyy & " JT= " & JT & " WPLX=" & Zxx & " WPLY=" & Zyy & vbNewLine
            Return Answer
        End Function
        ''' <summary>
        ''' Single-line tube card: only HT and the wall thickness (written as A=) go out, and no
        ''' properties line follows.
        ''' </summary>
        Public Function SetSectionProperties(ByRef HTypeName As String, ByRef HT As Double, ByRef Tpipe As Double) As String
            SetSectionProperties = ""
            Dim Answer As String = ""
            Answer = Answer & "shape name='" & HTypeName & "' "
            Answer = Answer & "type=TUBO HT=" & HT & " A=" & Tpipe & vbNewLine

            Return Answer
        End Function
        ''' <summary>
        ''' Identical to the 16-argument overload, except that CW is appended as JW= at the end of
        ''' the properties line.
        ''' </summary>
        Public Function SetSectionProperties(ByRef HTypeName As String, ByRef HT As Double, ByRef Tweb As Double, ByRef Bs As Double, ByRef Tfs As Double, ByRef Bi As Double, ByRef Tfi As Double, ByRef R As Double, ByRef Ast As Double, ByRef Ixx As Double, ByRef Iyy As Double, ByRef JT As Double, ByRef Sxx As Double, ByRef Syy As Double, ByRef Zxx As Double, ByRef Zyy As Double, ByRef CW As Double) As String
            SetSectionProperties = ""
            Dim Answer As String = ""
            Answer = Answer & "shape name='" & HTypeName & "' "
            Answer = Answer & "type=H HT=" & HT & " A=" & Tweb & " Bs=" & Bs & " Es=" & Tfs & " Bi=" & Bi & " Ei=" & Tfi & " R=" & R & " ," & vbNewLine
            Answer = Answer & "             AREA=" & Ast & " JX= " & Ixx & " JY= " & Iyy & " JT= " & JT & " WPLX=" & Zxx & " WPLY=" & Zyy & " JW=" & CW & vbNewLine
            Return Answer
        End Function
        ''' <summary>
        ''' Sheet pile card whose type keyword comes from SheetType rather than a fixed word. Sxx is
        ''' written both as WPLX and as WEX, Ast is repeated as AVY, and CLASS is fixed at 3, so a
        ''' different class has to be set here.
        ''' </summary>
        Public Function SetSectionProperties(ByRef HTypeName As String, ByRef SheetType As String, ByRef HT As Double, ByRef B As Double, ByRef Tweb As Double, ByRef Tf As Double, ByRef Ast As Double, ByRef Ixx As Double, ByRef Sxx As Double, ByRef ALPHA As Double) As String
            'used to define all sheet pile sections
            SetSectionProperties = ""
            Dim Answer As String = ""
            Answer = Answer & "shape name='" & HTypeName & "' "
            Answer = Answer & "type=" & SheetType & " HT=" & HT & " A=" & Tweb & " B=" & B & " E=" & Tf & " ALFA=" & ALPHA & " ," & vbNewLine
            Answer = Answer & "             AREA=" & Ast & " JX=" & Ixx & " WPLX=" & Sxx & " WEX=" & Sxx & " AVY=" & Ast & " CLASS=3" & vbNewLine

            Return Answer
        End Function

		''' <summary>
		''' Tube card with properties. The value s1 returned by PipeA(HT, Tpipe, 6) is written as
		''' both AVY and AVX, while Ast goes only to AREA.
		''' </summary>
		Public Function SetSectionProperties(ByRef HTypeName As String, ByRef HT As Double, ByRef Tpipe As Double, ByRef Ast As Double, ByRef Ixx As Double, ByRef Iyy As Double, ByRef JT As Double, ByRef Sxx As Double, ByRef Syy As Double, ByRef Zxx As Double, ByRef Zyy As Double) As String
            SetSectionProperties = ""
            Dim Answer As String = ""
            'pipe SECTION
            Dim s1 As Double = PipeA(HT, Tpipe, 6)
            Answer = Answer & "shape name='" & HTypeName & "' "
            Answer = Answer & "type=TUBO HT=" & HT & " A=" & Tpipe & " ," & vbNewLine
            Answer = Answer & "                AREA=" & Ast & " JX= " & Ixx & " JY= " & Iyy & " JT= " & JT & " WPLX=" & Zxx & " WPLY=" & Zyy & " AVY=" & s1 & " AVX=" & s1 & vbNewLine
            Return Answer
        End Function
		''' <summary>
		''' For a single channel, the properties line is written the same way as for H shapes. For a
		''' double channel, the type becomes 2C_EST with ChannelOffset written as S=, and only AREA
		''' follows, as twice the single Ast (Ast = 12.5 gives AREA=25).
		''' </summary>
		Public Function SetSectionPropertiesChannel(ByRef HTypeName As String, ByRef HT As Double, ByRef Tweb As Double, ByRef Bf As Double, ByRef Tf As Double, ByRef R As Double, _
		 ByRef Ast As Double, ByRef Ixx As Double, ByRef Iyy As Double, ByRef JT As Double, ByRef Sxx As Double, ByRef Syy As Double, ByRef Zxx As Double, ByRef Zyy As Double, _
		 ByRef IsDoubleChannel As Boolean, ByRef ChannelOffset As Double) As String
			Dim Answer As String = ""
			'TAKEN FROM STEELWORLD REFERENCE MANUAL
			'AsTot =[Bf * tf * 2 + HT * tweb]
			'JxxTot = 2 * 2.(1 / 2)8.(3 / 8) * tf 3 + 1.5.(1 / 2)8.(3 / 8)3 + (3 / 8) * HT 3 / 12 + .(1 / 2)8.(3 / 8) * As + 2.(bf * tf 3 / 12 + bf.tf. As / 2)8.(3 / 8) 2,
			'JyyTot = tf * bf 3 / 6 + 2 * tf 3.bf / 12 + As * bf 2 / 4 8.(9 / 4) + tweb.HT 3 / 12 + As * 9 / 64
			'WxTot = 2 * JxxTot / (HT + tf),
			'WyTot = JyyTot / bf
			'also sit page 7.188 for the channel mod. prop.
			Dim Aweb As Double = HT * Tweb
			Dim As2 As Double = 2 * Tf * Bf
			If (Not IsDoubleChannel) Then
				Answer = Answer & "shape name='" & HTypeName & "' "
				Answer = Answer & "type=C HT=" & HT & " A=" & Tweb & " B=" & Bf & " E=" & Tf & " R=" & R & " ," & vbNewLine
				Answer = Answer & "             AREA=" & Ast & " JX= " & Ixx & " JY= " & Iyy & " JT= " & JT & " WPLX=" & Zxx & " WPLY=" & Zyy & vbNewLine
			Else
				Answer = Answer & "shape name='" & HTypeName & "' "
				Answer = Answer & "type=2C_EST HT=" & HT & " A=" & Tweb & " B=" & Bf & " E=" & Tf & " R=" & R & " S= " & ChannelOffset & "," & vbNewLine
				Answer = Answer & "             AREA=" & 2 * Ast & vbNewLine
			End If

			Return Answer
		End Function
		''' <summary>
		''' Every line of the card ends with "," except the closing STATIONS= DELAY line. SHAPE and
		''' MAT are written as quoted names, so they must match names used in the shape and material
		''' cards. IsWeldedB only chooses between WELDED= YES and WELDED= NO.
		''' </summary>
		Public Function SetElement(ByRef NAME As String, ByRef SHAPE As String, ByRef MAT As String, ByVal IsWeldedB As Boolean, ByRef LENGTH As Double, ByRef TRACTION As Double, ByRef BETAX As Double, ByRef BETAY As Double, ByRef BETAT As Double)
			Dim Answer As String = "ELEMEN  NAME='" & NAME & "' ," & vbNewLine
			Answer = Answer & "         SHAPE='" & SHAPE & "' ," & vbNewLine
			Answer = Answer & "      MATERIAL='" & MAT & "' ," & vbNewLine
			If (Not IsWeldedB) Then
				Answer = Answer & "        WELDED= NO," & vbNewLine
			Else
				Answer = Answer & "        WELDED= YES," & vbNewLine
			End If
			Answer = Answer & "        LENGTH=  " & LENGTH & "," & vbNewLine
			Answer = Answer & "      TRACTION=" & TRACTION & "," & vbNewLine
			Answer = Answer & "         BETAX= " & BETAX & "," & vbNewLine
			Answer = Answer & "         BETAY= " & BETAY & "," & vbNewLine
			Answer = Answer & "         BETAT= " & BETAT & "," & vbNewLine
			Answer = Answer & "      STATIONS= DELAY" & vbNewLine
			Return Answer
		End Function

		''' <summary>
		''' Same card as the nine-argument overload, with NXSUPPOR, NYSUPPOR and NTSUPPOR inserted
		''' before the closing STATIONS line. The counts are written as given, with no range check.
		''' </summary>
		Public Function SetElement(ByRef NAME As String, ByRef SHAPE As String, ByRef MAT As String, ByVal IsWeldedB As Boolean, ByRef LENGTH As Double, ByRef TRACTION As Double, ByRef BETAX As Double, ByRef BETAY As Double, ByRef BETAT As Double, ByRef NxSupport As Integer, ByRef NySupport As Integer, ByRef NtSupport As Integer)
			Dim Answer As String = "ELEMEN  NAME='" & NAME & "' ," & vbNewLine
			Answer = Answer & "         SHAPE='" & SHAPE & "' ," & vbNewLine
			Answer = Answer & "      MATERIAL='" & MAT & "' ," & vbNewLine
			If (Not IsWeldedB) Then
				Answer = Answer & "        WELDED= NO," & vbNewLine
			Else
				Answer = Answer & "        WELDED= YES," & vbNewLine
			End If
            Answer = Answer & "        LENGTH=  " & LENGTH & "," & vbNewLine
            Answer = Answer & "      TRACTION=" & TRACTION & "," & vbNewLine
            Answer = Answer & "         BETAX= " & BETAX & "," & vbNewLine
            Answer = Answer & "         BETAY= " & BETAY & "," & vbNewLine
            Answer = Answer & "         BETAT= " & BETAT & "," & vbNewLine
            Answer = Answer & "      NXSUPPOR= " & NxSupport & "," & vbNewLine
			Answer = Answer & "      NYSUPPOR= " & NySupport & "," & vbNewLine
			Answer = Answer & "      NTSUPPOR= " & NtSupport & "," & vbNewLine

            Answer = Answer & "      STATIONS= DELAY" & vbNewLine
            Return Answer
        End Function

        ''' <summary>
        ''' Writes one element's action block for one load case in fixed columns. Each field is
        ''' built by appending spaces and cutting to width, which pads short text and truncates long
        ''' text. For example, -12345.6789 rounds to "-12345.679" and gains two spaces to fill its
        ''' 12 characters. Vx, Vy, MT, MX, MYY and POS are indexed by N's bounds, so each must be at
        ''' least as long as N.
        ''' </summary>
        Public Function SetElementAction(ByRef ename As String, ByVal icase As Integer, ByVal iflag As Integer, ByRef N() As Double, ByRef Vy() As Double, ByRef Vx() As Double, ByRef MT() As Double, ByRef MX() As Double, ByRef MYY() As Double, ByRef POS() As Double) As String
			Dim spc As String = "            "
			Dim spaces As String = ""
			Dim Answer As String = ""
			' ename plus 24 spaces is always longer than 19 characters, so this Substring cannot
			' throw. The same holds for the 10- and 5-character cuts below, which each start from
			' at least 13 characters. "WL0" becomes "WL0" followed by 16 spaces.
			spaces = ename & spc & spc
			spaces = spaces.Substring(0, 19)

			Dim icaseS As String = icase & spc
			icaseS = icaseS.Substring(0, 10)
			Dim iflagS As String = iflag & spc
			iflagS = iflagS.Substring(0, 10)

			' The two ruler rows are comments for people reading the file. In the ELEM line,
			' "ELEM" padded to ten characters puts the name at column 11, the case at column 31
			' and the flag at column 41.
			Answer = Answer & "*        1         2         3         4         5" & vbNewLine
			Answer = Answer & "*2345678901234567890123456789012345678901234567890" & vbNewLine
			Answer = Answer & "ELEM      " & spaces & " " & icaseS & iflagS & vbNewLine
			Answer = Answer & "*        1         2         3         4         5         6         7         8" & vbNewLine
			Answer = Answer & "*2345678901234567890123456789012345678901234567890123456789012345678901234567890123456789" & vbNewLine
			Answer = Answer & "*ipt       N        T2=Vy       T3= Vx       MT        M2=MX         M3=MY      POS      " & vbNewLine
			Answer = Answer & "*---|-----------|-----------|-----------|-----------|-----------|-----------|-----------|" & vbNewLine
			Dim I As Integer
			' Arrays are reference types, so NaN values are replaced with 0 in the caller's own
			' arrays, and the caller sees those zeros after the call.
			For I = 0 To N.GetUpperBound(0)
				If ((Double.IsNaN(N(I))) = True) Then
					N(I) = 0
				End If
				If ((Double.IsNaN(Vx(I))) = True) Then
					Vx(I) = 0
				End If
				If ((Double.IsNaN(Vy(I))) = True) Then
					Vy(I) = 0
				End If
				If ((Double.IsNaN(MX(I))) = True) Then
					MX(I) = 0
				End If
				If ((Double.IsNaN(MYY(I))) = True) Then
					MYY(I) = 0
				End If
				If ((Double.IsNaN(MT(I))) = True) Then
					MT(I) = 0
				End If
				' Station numbers are written 1-based in a 5-character column, so array index 0
				' prints as 1.
				spaces = (I + 1) & spc
				spaces = spaces.Substring(0, 5)
				Dim iptS As String = spaces

				' Axial force is written with its sign reversed (N = 3.2 prints as -3.2), while
				' the other components keep their sign. Columns go out in the order N, Vx, Vy, MT,
				' MX, MYY, POS.
				Dim NS As String = Math.Round(-N(I), 3) & spc
				NS = NS.Substring(0, 12)
				Dim VxS As String = Math.Round(Vx(I), 3) & spc
				VxS = VxS.Substring(0, 12)
				Dim VyS As String = Math.Round(Vy(I), 3) & spc
				VyS = VyS.Substring(0, 12)
				Dim TS As String = Math.Round(MT(I), 3) & spc
				TS = TS.Substring(0, 12)
				Dim MXS As String = Math.Round(MX(I), 3) & spc
				MXS = MXS.Substring(0, 12)
				Dim MYS As String = Math.Round(MYY(I), 3) & spc
				MYS = MYS.Substring(0, 12)
				Dim POSS As String = Math.Round(POS(I), 3) & spc
				POSS = POSS.Substring(0, 12)

				Answer = Answer & iptS & NS & VxS & VyS & TS & MXS & MYS & POSS & vbNewLine
			Next I

			Return Answer
		End Function


		''' <summary>
		''' Each optional keyword is written only when it differs from its default. For example,
		''' SetCategory("A", 1.0, 1.5) gives "CATEGORY NAME = A multiplier=1.5". Passing exactly 1.0
		''' or 0.0 therefore gives the same text as leaving the argument out.
		''' </summary>
		Function SetCategory(ByVal NAME As String, Optional ByVal ALLOWABLE As Double = 1.0, Optional ByVal MULTIPLIER As Double = 1.0, Optional ByVal KAPPA As Double = 0.0, Optional ByVal CHI As Double = 0.0) As String
			Dim Answer As String = "CATEGORY NAME = " & NAME
			If (ALLOWABLE <> 1.0) Then
				Answer = Answer & " allowable=" & ALLOWABLE
			End If
			If (MULTIPLIER <> 1.0) Then
				Answer = Answer & " multiplier=" & MULTIPLIER
			End If
			If (KAPPA <> 0.0) Then
				Answer = Answer & " kappa=" & KAPPA
			End If
			If (CHI <> 0.0) Then
				Answer = Answer & " chi=" & CHI
			End If
			Answer = Answer & vbNewLine
			Return Answer
		End Function
		''' <summary>
		''' Unlike SetCategory, every optional value here is left out when it is zero (or zero and
		''' below for the two case numbers). The text also starts with its own CATEGORY NAME card
		''' ahead of the INCLUDE.
		''' </summary>
		Function SetINCLUDE(ByVal CATEGORY As String, Optional ByVal LCASE1 As Integer = 0, Optional ByVal LCASE2 As Integer = 0, Optional ByVal ALLOWABLE As Double = 0.0, Optional ByVal MULTIPLIER As Double = 0.0, Optional ByVal KAPPA As Double = 0.0, Optional ByVal CHI As Double = 0.0) As String
			Dim Answer As String = "CATEGORY NAME = " & CATEGORY & vbNewLine
			Answer = Answer & "INCLUDE "
			Answer = Answer & "CATEGORY = " & CATEGORY & "," & vbNewLine
			If (LCASE1 > 0) Then
				Answer = Answer & "        LCASE1 = " & LCASE1 & "," & vbNewLine
			End If
			If (LCASE2 > 0) Then
				Answer = Answer & "        LCASE2 = " & LCASE2 & "," & vbNewLine
			End If
			If (ALLOWABLE <> 0.0) Then
				Answer = Answer & "    ALLOWABLE = " & ALLOWABLE & "," & vbNewLine
			End If
			If (MULTIPLIER <> 0.0) Then
				Answer = Answer & " multiplier=" & MULTIPLIER & "," & vbNewLine
			End If
			If (KAPPA <> 0.0) Then
				Answer = Answer & " kappa=" & KAPPA & "," & vbNewLine
			End If
			If (CHI <> 0.0) Then
				Answer = Answer & " chi=" & CHI & "," & vbNewLine
			End If
			' Each continuation line ends in ",", so the last comma in the text is the one that
			' ends the card, and removing it closes the INCLUDE. With only a category, "CATEGORY =
			' ALL_STAGES," becomes "CATEGORY = ALL_STAGES". That comma always sits far past index
			' 5, so the test passes.
			Dim I As Integer = Answer.LastIndexOf(",")
			If (I > 5) Then
				Answer = Answer.Remove(I, 1)
			End If
			Return Answer
		End Function
		''' <summary>
		''' CHECK card covering all elements. The four result file names are Jobname with fixed
		''' extensions. The .SIN name here is the file GenerateFiles_DesignSectionWall later opens,
		''' prefixed with tempFile. FLEXIBIL = NO ends the card without a comma.
		''' </summary>
		Function SetCHECK(ByRef Jobname As String, ByVal sCODE As String, ByVal CATEGORY As String) As String
			Dim Answer As String
			Dim s As String = Jobname
			Answer = "CHECK ELEM=* ," & vbNewLine
			Answer = Answer & "         OUT= " & s & ".EXT," & vbNewLine
			Answer = Answer & "         SIN= " & s & ".SIN," & vbNewLine
			Answer = Answer & "       RATIO= " & s & ".RAT," & vbNewLine
			Answer = Answer & "    EXTRATIO= " & s & ".ERT," & vbNewLine
			Answer = Answer & "        CODE= " & sCODE & "," & vbNewLine
			Answer = Answer & "    CATEGORY= " & CATEGORY & "," & vbNewLine
			Answer = Answer & "    EXTENDED= MAXIMUM," & vbNewLine
			Answer = Answer & "    DETAILED= MAXIMUM," & vbNewLine
			Answer = Answer & "   FLEXIBIL = NO" & vbNewLine
			Return Answer
		End Function
		''' <summary>
		''' VB Case arms do not fall through, so indexes 1 to 4 hit empty arms and return Nothing
		''' with UseSteelWorldB False. Index 6 sets the flag but returns Nothing, and any index
		''' above 12 also returns Nothing. Indexes 5 and 12 give "EC3", or "EC3P" when
		''' UseSheetPileDES is True; index 0 gives "AISC_ASD" with the flag False.
		''' </summary>
		Function SetSteelCodeString(ByRef SteelCodeIndex As Integer, ByRef UseSteelWorldB As Boolean, ByRef UseSheetPileDES As Boolean) As String
			UseSteelWorldB = False
			SetSteelCodeString = Nothing
			Select Case SteelCodeIndex
				Case 0
					SetSteelCodeString = "AISC_ASD"
					UseSteelWorldB = False
				Case 1
				Case 2
				Case 3
				Case 4
				Case 5
					UseSteelWorldB = True
					SetSteelCodeString = "EC3"
					If (UseSheetPileDES) Then
						SetSteelCodeString = "EC3P"
					End If
				Case 6
					UseSteelWorldB = True
				Case 7
					SetSteelCodeString = "CNR_SLU"
					UseSteelWorldB = True
				Case 8
					SetSteelCodeString = "BSI"
					UseSteelWorldB = True
				Case 9
					SetSteelCodeString = "EC3-92"
					UseSteelWorldB = True
				Case 10
					SetSteelCodeString = "CM66"
					UseSteelWorldB = True
				Case 11
					SetSteelCodeString = "CNR_TA"
					UseSteelWorldB = True
				Case 12
					UseSteelWorldB = True
					SetSteelCodeString = "EC3"
					If (UseSheetPileDES) Then
						SetSteelCodeString = "EC3P"
					End If
			End Select
		End Function
		''' <summary>
		''' Order matters here: the command file (.STW) and the action file (.ACT) are both written
		''' first, then results are read from tempFile &amp; JobName &amp; ".SIN". File number 17 is
		''' opened and closed around each write, so it is free again between steps. If the debug
		''' block throws, the method returns before any result is read.
		''' </summary>
		Public Sub GenerateFiles_DesignSectionWall(ByRef DS As DesignSection, ByRef MSTL() As StructuralMaterial, ByVal tempFile As String, ByVal JobName As String)
			' creates the filename.stw file (steel wall info) and filename.act (action file)
			Dim DESS As String
			Dim iStage, iWall As Integer

			Dim MatS() As String
			Dim OutPutLine() As String
			Dim IsPileStagesCalc As Boolean = False
			' Only wall 0's type sets the sheet pile switch for the whole section. With WallType 1
			' and a steel code index of 5 or 12, every wall is checked under "EC3P".
			If (DS.MyWall(0).WallType = 1) Then
				IsPileStagesCalc = True
			End If
			Dim RootDirectory As String
			RootDirectory = ParentDirectory
			Dim dllName As String = RootDirectory & "stlw\" & "steelw.exe"
			' The text returned here is replaced by the next line, and MatS is then passed to
			' SetDesignSectionSteelWorldFile.
			DESS = SetSteelMaterials(MSTL, MatS, DS.ProjectInfo, True)
			DESS = SetDesignSectionSteelWorldFile(DS, tempFile, "WL", MatS, DS.MySteelCode, JobName, IsPileStagesCalc)
			FileOpen(17, tempFile & ".STW", OpenMode.Output)
			PrintLine(17, DESS)
			FileClose(17)
			Dim dess1 As String
			DESS = "* LOAD ACTION FILE FOR WALLS OF DESIGN SECTION " & DS.Name & vbNewLine
			Dim jx As Double
			Dim CaverExists As Boolean
			' Walls without a steel member get only a comment line, so no actions are written for
			' their label. The "WL" prefix here is the same one passed as WallBasicDes when the
			' .STW text is built.
			For iWall = 0 To DS.MyWall.GetUpperBound(0)
				CaverExists = WallUsesSteel(DS.MyWall(iWall), jx, dess1)
				If (CaverExists) Then
					DESS = DESS & PassWallResultsToActFile(DS.MyWall(iWall), "WL" & CStr(iWall))
				Else
					DESS = DESS & "* WALL " & CStr(iWall) & " DOES NOT HAVE A STEEL MEMBER THUS LOADS ARE NOT PRESCRIBED" & vbNewLine
				End If
			Next iWall
			FileOpen(17, tempFile & ".ACT", OpenMode.Output)
			PrintLine(17, DESS)
			FileClose(17)
			If (Not UseCaverEXE) Then
				Try
					Dim FileName As String = tempFile & JobName
					Dim NodeID As String = CStr(128)
					If (ShowDebugMsg = True) Then
						DESS = "SteelWorld file for GenerateFiles_DesignSectionWall, dll: " & vbNewLine
						DESS = DESS & FileName
						MsgBox(DESS, MsgBoxStyle.OkOnly, "Note: Debug Message")
					End If
				Catch ex As Exception
					MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "ERROR: Error with Caver.Dll")
					Return
				End Try
			End If

			' Results are parsed only when the output file was read. Each wall, including one with
			' no steel member, is looked up in the lines by its "WL" plus index label.
			CaverExists = ReadSteelWorldOutPutFile(tempFile & JobName & ".SIN", OutPutLine)
			If (CaverExists) Then
				For iWall = 0 To DS.MyWall.GetUpperBound(0)
					ReadResult_OneWall("WL" & CStr(iWall), DS.MyWall(iWall), OutPutLine)
				Next iWall
			End If

			iWall = iWall
		End Sub
		''' <summary>
		''' Assembles the complete command file: a TRACTION=1 default, a FILE ACTIONS pointer to
		''' Jobname.ACT, the model text, one ALL_STAGES include, and the CHECK card naming that
		''' category.
		''' </summary>
		Function SetDesignSectionSteelWorldFile(ByRef DS As DesignSection, ByRef tempFile As String, ByVal WallBasicDes As String, ByVal MatS() As String, ByVal SteelCodeIndex As String, ByVal Jobname As String, ByVal UseSheetPileDES As Boolean) As String
			Dim DESS As String = "*** STEEL MEMBER ANALYSIS FOR WALLS OF DESIGN SECTION " & DS.Name & vbNewLine
			DESS = DESS & "DEFAULT TRACTION=1" & vbNewLine
			DESS = DESS & "FILE ACTIONS=" & Jobname & ".ACT" & vbNewLine
			Dim s As String = PassWallToSteelWorldALL(DS, WallBasicDes, MatS, ModMain.Steel)
			DESS = DESS & s
			s = SetINCLUDE("ALL_STAGES")
			DESS = DESS & s
			' UseSteelWorldB:=False passes a literal, so the flag the function sets is discarded
			' and only the code keyword is used. When the index maps to Nothing, the & join leaves
			' the CODE= line empty.
			Dim sSTW As String = SetSteelCodeString(DS.MySteelCode, UseSteelWorldB:=False, UseSheetPileDES:=UseSheetPileDES)
			s = SetCHECK(Jobname, sSTW, "ALL_STAGES")
			DESS = DESS & s
			SetDesignSectionSteelWorldFile = DESS
		End Function
        ''' <summary>
        ''' Builds the model text in two passes over the walls. The first pass writes units,
        ''' materials and one shape card per steel wall, named "WLSEC" plus its index. The second
        ''' pass writes elements and loads for every stage, so each element comes after the shape it
        ''' refers to. NumOfWalls is an upper bound, so the arrays hold one slot per wall.
        ''' </summary>
        Function PassWallToSteelWorldALL(ByRef DS As DesignSection, ByRef DES As String, ByRef matS() As String, ByRef MSTL() As StructuralMaterial) As String
            ' copys the wall sections section, loads,elements and calls the sheet pile design subroutine
            PassWallToSteelWorldALL = ""
            Dim NumOfWalls As Integer = DS.MyWall.GetUpperBound(0)
            Dim iLoop, iStage As Integer
            Dim uStage As Integer
            Dim t3 As Double
            Dim s As String = ""
            Dim UsesSteel(NumOfWalls) As Boolean
            Dim SectionName(NumOfWalls) As String
            ' UnitSystem 1 forces the force unit to kip whatever UnitF holds; any other system
            ' uses UnitF as given.
            If (DS.ProjectInfo.UnitSystem = 1) Then
                ' english units
                s = s & "UNITS l=" & DS.ProjectInfo.UnitL & " F= kip" & vbNewLine
            Else
                s = s & "UNITS l=" & DS.ProjectInfo.UnitL & " F=" & DS.ProjectInfo.UnitF & vbNewLine
            End If
            Dim sOUT As String = SetSteelMaterials(MSTL, matS, DS.ProjectInfo, True)
            s = s & sOUT
            ' deal with section porperies
            For iLoop = 0 To NumOfWalls
                UsesSteel(iLoop) = WallUsesSteel(DS.MyWall(iLoop), t3, sOUT)
                If (UsesSteel(iLoop) = True) Then
                    If (DS.MyWall(iLoop).WallType <> 1) Then
                        ' WallType 1 is labelled by its sheet designation and every other type by
                        ' its beam designation. These header lines are comments only.
                        s = s & "*** WALL & " & iLoop & ", DESIGNATION, STEEL BEAM " & DS.MyWall(iLoop).Beam.DES & vbNewLine
                    Else
                        s = s & "*** WALL & " & iLoop & ", DESIGNATION, SHEET PILE " & DS.MyWall(iLoop).Sheet.Designation & vbNewLine
                    End If
                    SectionName(iLoop) = "WLSEC" & iLoop
                    sOUT = SetWallSection(SectionName(iLoop), DS.MyWall(iLoop), DS.ProjectInfo)
                    s = s & sOUT
                End If
            Next iLoop
            ' deal with Element, loads, stations
            For iLoop = 0 To NumOfWalls
                If (UsesSteel(iLoop) = True) Then
                    s = s & "* DESIGN SECTION " & DS.Name & ", Wall " & iLoop & " Data" & vbNewLine

                    For uStage = 0 To DS.Stages.GetUpperBound(0)
                        s = s & "** STAGE: " & uStage & vbNewLine
                        ' Each stage's material string is picked from matS by the wall's
                        ' SteelMatIndex, so that index must lie within matS.
                        sOUT = PassWallToSteelWorld(DS, iLoop, uStage, DES, SectionName(iLoop), matS(DS.MyWall(iLoop).SteelMatIndex))
                        s = s & sOUT

                    Next uStage
                Else
                    s = s & "* DESIGN SECTION " & DS.Name & ", Wall " & iLoop & " does not use a steel member." & vbNewLine

                End If
            Next iLoop
            Return s
        End Function


    End Class

	#End Region
End Module
