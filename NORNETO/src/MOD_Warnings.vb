' Builds, checks and resolves the warning lists of design sections. A table of template warnings
' is read from a tab-separated, language-specific text file, and each row's recommended value is
' converted to the project's units. Pre-analysis checks read soils, walls, stages, supports and
' water data; post-analysis checks read computed forces, displacements and factors of safety. Each
' check compares a measured value with a template through CompareToValue and, on a match, appends
' a copy stamped with section, wall, stage and item indices to a warning array. Templates are
' addressed by their row position in the file, so the table's order must match the numbers used
' throughout. FollowAction later reads a stored warning's BaseID and indices to write the
' recommended value back into the model, optionally open an editing form, and mark the warning
' resolved.
Imports NORNETO.MODprojectInfo
Imports NORNETO.ModMain
Imports NORNETO.MODsoils
Module MOD_Warnings
	Public Class Warning
		''' <summary>
		''' BaseID is the number FollowAction switches on to decide what to change in the model.
		''' GetWarningFromLine fills it from the first column of the table.
		''' </summary>
		Public BaseID As Integer = -1 'identifies warning, helps locate offending data 'BaseID=0 to 99 is PreAnalysis
		Public Type As Integer = -1 'Independent(0) or Dependent(1) 'Maybe not necessary so far it is not used
		Public Name As String = "N/A"    'warning  name      (from Warnings_Tabs.txt)
		Public Subject As String = "N/A" 'Warning subject    (from Warnings_Tabs.txt)
		''' <summary>
		''' Held as a Double although it is filled from a text column, so the implicit conversion in
		''' GetWarningFromLine accepts any numeric text here.
		''' </summary>
		Public SubjectType As Double = 0 'In case of  0= independent warning, SubjectType=0 (from Warnings_Tabs.txt) 
        '1= Strut/Brace/Raker/Slab warning, SubjectType=1-4 respectively ...
        ' In case of 5= Wall warning, SubjectType=5-8 for resp As LtoR.Right ..
		Public AnalysisType As Integer = 0 ' Classical(1) Springs(2) or both analyses(0) (from Warnings_Tabs.txt)
		Public Description As String = "N/A" 'Data level description of the situation (from Warnings_Tabs.txt)
		Public Recommend As String = "N/A"   'Suggested solution (from Warnings_Tabs.txt)
		Public ActionDirection As Double = 0 'may not be used at this point
		''' <summary>
		''' ModifyUnit reads this as the unit system the table's ValueRec is written in. Values
		''' below 1 are left unconverted, and a value k of 1 or more uses the conversion entry U(k -
		''' 1).
		''' </summary>
		Public MyU As Integer = 0            'units (Metric= 0/ English=1/ Pure=2) (from Warnings_Tabs.txt)
		''' <summary>
		''' Because it is a String, ModifyUnit and CompareToValue convert it when they multiply or
		''' compare it, and it is stored back as text. Several checkers overwrite it right after
		''' AddFromStandardWarning with a figure computed for the specific case, so that
		''' FollowAction applies that figure.
		''' </summary>
		Public ValueRec As String = "N/A"    'This is the ACTUAL suggested value to remedy situation (this is a string to avoid rounding)
		Public UnitType As String = "N/A"    'not necessary may not be used (from Warnings_Tabs.txt)
		''' <summary>
		''' CompareToValue recognises only the exact texts "-1", "0" and "1". Any other text,
		''' including the "N/A" default, makes every comparison return False, so the template never
		''' fires through it.
		''' </summary>
		Public Comparison As String = "N/A"  '(-1 less) (0=equal)(1=more than VALUE) VALUE is normally value recommended (from Warnings_Tabs.txt)
		Public ActionLauches As String = "N/A" ' IF you click on Warning(0= in messagebox)(1=data level form AUTOM modified)(2=Data level form no mods) For each warning no is CONSTANT
		'This has to be matched in the class form associated with warning/error no.
        'For each warning no there must be identification no. for each analysis.
		Public DSindex As Integer = 0    'Design Section in question if any
		''' <summary>
		''' FollowAction reads -1 as both walls, 0 as the first wall and 1 as the right wall; any
		''' other value makes its stage-based cases skip both walls. Callers that pass False or True
		''' store 0 or -1 through implicit conversion.
		''' </summary>
		Public WLindex As Integer = 0    'Wall in question if Apparent
		''' <summary>
		''' Its meaning depends on BaseID: FollowAction uses it as a soil index, a tieback index, a
		''' support position or a wall element index. A checker must therefore set it to the item
		''' that the matching FollowAction case edits.
		''' </summary>
		Public Index As Integer          'Index of soil or whatever else .versatile parameture so pay attention! if you assign it
		''' <summary>
		''' A value of -1 marks a warning not tied to one stage, and WarningsToTreeView then leaves
		''' the stage out of the node label.
		''' </summary>
		Public StageNo As Integer = 0    'Stage index if Apparent (starts counting from 0 to nst -1)
		''' <summary>
		''' Set from the CurrentVal argument of AddFromStandardWarning, so numeric measurements
		''' arrive here already turned into text.
		''' </summary>
		Public Value As String = "N/A"   'This is the value GIVEN
		Public Critical As Boolean = False 'SO FAR NOT USED YET
		''' <summary>
		''' When a warning is unresolved, WarningsToTreeView chooses between the error icon and the
		''' help icon based on this flag. GetWarningFromLine fills it from the last column.
		''' </summary>
		Public Vital As Boolean            'not so important
		''' <summary>
		''' FollowAction sets this after it has written the recommended value into the model, and
		''' WarningsToTreeView then shows the resolved icon. AddFromStandardWarning does not copy
		''' it, so new warnings start unresolved.
		''' </summary>
		Public IsResolved As Boolean = False 'if warning is fixed automat or manual at some point is True
		'For BASIC WARNING MUST HAVE: BaseID, Name, Subjectype, Analysis, MyU

#Region "Warning_Load"

		''' <summary>
		''' Reads the whole table file line by line, treats the first line as a header, and builds
		''' one Warning per remaining line, so the template at array index k comes from data line k
		''' + 1. The caller's array is replaced through ByRef, which is why SetStandardWarnings can
		''' call this on a placeholder W(0). Errors while opening or reading are swallowed. Example:
		''' a header plus 92 rows gives counter = 92 and W(0) to W(91).
		''' </summary>
		Public Sub LoadWarnings(ByRef LanguageN As Integer, ByRef W() As MOD_Warnings.Warning, ByRef MyUnits As Integer, ByRef U() As UnitConversion)
			Dim i As Integer, n As Integer
			Dim stringArray() As String
			' ParentDirectory must end with a path separator, because the subfolder is appended by
			' plain concatenation.
			Dim location As String = ParentDirectory & "TXTdata\Warnings\"

			' Only language number 1 selects the Italian table; every other value, including 0,
			' falls back to the English one.
			If LanguageN = 1 Then 'Italiano
				location += "Warnings_Tab_ITA.txt"
			Else
				location += "Warnings_Tab_English.txt"
			End If

			Try
				' File number 115 may still be open from an earlier load that failed before
				' closing it. Closing it first keeps FileOpen from failing because the number is
				' in use, and the inner Try ignores the error raised when it is not open.
				Try
					FileClose(115)
				Catch ex As Exception
				End Try
				FileOpen(115, location, OpenMode.Input)
				Dim counter As Integer = -1
				While EOF(115) = False
					counter += 1
					' The array grows by one element per line with ReDim Preserve, so after the
					' loop counter is the index of the last line read and counter + 1 lines are
					' stored.
					ReDim Preserve stringArray(counter)
					stringArray(counter) = LineInput(115)
					' A trailing tab is appended so the last column also ends at a separator,
					' letting GetWarningFromLine find every field with the same IndexOf search.
					stringArray(counter) &= vbTab
				End While
				ReDim W(counter - 1)
				For i = 1 To counter
					n = i - 1
					W(n) = New MOD_Warnings.Warning
					' GetWarningFromLine is an instance method, so it is called through the new
					' object and is also given that object to fill.
					W(n).GetWarningFromLine(stringArray(i), W(n))
				Next
				'Apply UNITS
				W(0).MofifyUnitsForAll(W, MyUnits, U)
			Catch ex As Exception

			End Try

			' Closed again outside the main Try so the file number is released even when reading
			' or parsing failed.
			Try
				FileClose(115)
			Catch ex As Exception
			End Try


		End Sub

		''' <summary>
		''' Splits one tab-terminated line into columns in a fixed order: BaseID, Subject,
		''' SubjectType, AnalysisType, Description, Recommend, ActionDirection, MyU, ValueRec,
		''' UnitType, Comparison, ActionLauches, Vital. Each text is assigned through implicit
		''' conversion. Name and Type are not read from the file and keep their defaults. If a
		''' column is missing, IndexOf returns -1 and Substring throws; the error is swallowed, so
		''' all later fields keep their defaults.
		''' </summary>
		Private Sub GetWarningFromLine(ByRef e As String, ByRef W As MOD_Warnings.Warning)
			Dim s1 As String, i0 As Integer, i1 As Integer, sep As String
			sep = vbTab
			i0 = 0
			Try
				' Each block finds the next tab from i0, takes the text before it, then moves i0
				' past that text and its tab. Example: for "5<tab>Wall<tab>..." the first pass
				' gives i1 = 1 and s1 = "5", and i0 becomes 2, the start of "Wall".
				i1 = e.IndexOf(sep, i0)
				s1 = e.Substring(i0, i1 - i0)
				' The text is converted to Integer implicitly. Non-numeric text throws and ends
				' parsing of this line, leaving every later field at its default.
				W.BaseID = s1

				i0 += s1.Length + 1
				i1 = e.IndexOf(sep, i0)
				s1 = e.Substring(i0, i1 - i0)
				W.Subject = s1

				i0 += s1.Length + 1
				i1 = e.IndexOf(sep, i0)
				s1 = e.Substring(i0, i1 - i0)
				W.SubjectType = s1

				i0 += s1.Length + 1
				i1 = e.IndexOf(sep, i0)
				s1 = e.Substring(i0, i1 - i0)
				W.AnalysisType = s1

				i0 += s1.Length + 1
				i1 = e.IndexOf(sep, i0)
				s1 = e.Substring(i0, i1 - i0)
				W.Description = s1

				i0 += s1.Length + 1
				i1 = e.IndexOf(sep, i0)
				s1 = e.Substring(i0, i1 - i0)
				W.Recommend = s1

				i0 += s1.Length + 1
				i1 = e.IndexOf(sep, i0)
				s1 = e.Substring(i0, i1 - i0)
				W.ActionDirection = s1

				i0 += s1.Length + 1
				i1 = e.IndexOf(sep, i0)
				s1 = e.Substring(i0, i1 - i0)
				W.MyU = s1

				i0 += s1.Length + 1
				i1 = e.IndexOf(sep, i0)
				s1 = e.Substring(i0, i1 - i0)
				' Smart_DecimalStringReplace is given "." so the recommended value is stored with
				' a point as its decimal separator.
				Smart_DecimalStringReplace(s1, ".")
				W.ValueRec = s1

				i0 += s1.Length + 1
				i1 = e.IndexOf(sep, i0)
				s1 = e.Substring(i0, i1 - i0)
				W.UnitType = s1

				i0 += s1.Length + 1
				i1 = e.IndexOf(sep, i0)
				s1 = e.Substring(i0, i1 - i0)
				W.Comparison = s1

				i0 += s1.Length + 1
				i1 = e.IndexOf(sep, i0)
				s1 = e.Substring(i0, i1 - i0)
				W.ActionLauches = s1

				i0 += s1.Length + 1
				i1 = e.IndexOf(sep, i0)
				s1 = e.Substring(i0, i1 - i0)
				' The text is converted to Boolean implicitly, so the column must hold something
				' that converts, such as True or False. Anything else throws and leaves Vital at
				' its default.
				W.Vital = s1

				i0 += s1.Length + 1

			Catch ex As Exception

			End Try
		End Sub

#End Region

		''' <summary>
		''' Rescales ValueRec from the warning's own unit system to the target system MyU. It
		''' returns at once when the warning has no unit system (MyU below 1) or is already in the
		''' target. The factor is the ratio of the two systems' entries in U for the quantity named
		''' by UnitType, and the result is rounded to the target's decimals. Example: with U(1).Dx =
		''' 10 and U(0).Dx = 1, a displacement ValueRec of "0.5" in system 2 becomes 5 in system 1,
		''' then is rounded to U(0).rDx decimals.
		''' </summary>
		Public Sub ModifyUnit(ByRef W As Warning, ByRef MyU As Integer, ByRef U() As UnitConversion)
			Dim myVal As Double
			Dim M As Double
			Dim nD As Integer

			If W.MyU < 1 Then Exit Sub
			If W.MyU = MyU Then Exit Sub
			' UnitType is upper-cased before matching, so the table may use any letter case.
			' Lengths always round to 1 decimal instead of using a per-system setting.
			Select Case W.UnitType.ToUpper
				Case "DISPLACEMENT"
					M = U(W.MyU - 1).Dx / U(MyU - 1).Dx
					nD = U(MyU - 1).rDx
				Case "STRESS"
					M = U(W.MyU - 1).S / U(MyU - 1).S
					nD = U(MyU - 1).rS
				Case "DENSITY"
					M = U(W.MyU - 1).g / U(MyU - 1).g
					nD = U(MyU - 1).rD
				Case "LENGTH"
					M = U(W.MyU - 1).L / U(MyU - 1).L
					nD = 1
			End Select
			' ValueRec is a String: the multiplication converts it to Double, and the product is
			' stored back as text before the rounded value replaces it.
			W.ValueRec *= M
			myVal = W.ValueRec
			W.ValueRec = Math.Round(myVal, nD)

		End Sub

		''' <summary>
		''' Applies ModifyUnit to every template in order. An exception on one entry ends the loop,
		''' so later entries keep their unconverted values.
		''' </summary>
		Public Sub MofifyUnitsForAll(ByRef W() As Warning, ByRef MyUnit As Integer, ByRef U() As UnitConversion)
			Dim i As Integer
			Try
				For i = 0 To W.GetUpperBound(0)
					W(i).ModifyUnit(W(i), MyUnit, U)
				Next
			Catch ex As Exception

			End Try
		End Sub

		''' <summary>
		''' Returns True when MyVal stands in the relation named by W.Comparison to W.ValueRec; that
		''' is the condition under which callers add the warning. Example: Comparison "-1" with
		''' ValueRec "1.5" gives True for MyVal 1.2 and False for 1.5. Unknown Comparison text, or a
		''' ValueRec that CDbl cannot convert, yields False.
		''' </summary>
		Public Function CompareToValue(ByRef W As Warning, ByRef MyVal As Double) As Boolean
			Dim b As Boolean = False
			Try
				Select Case W.Comparison
					Case "-1" '(-1 less) 
						If MyVal < CDbl(W.ValueRec) Then
							b = True
						End If
					Case "0"  '(0=equal)
						' Uses exact floating-point equality, so a measured value that differs
						' from ValueRec only by rounding does not match.
						If MyVal = CDbl(W.ValueRec) Then
							b = True
						End If
					Case "1" '(1=more than VALUE) 
						If MyVal > CDbl(W.ValueRec) Then
							b = True
						End If
				End Select
			Catch ex As Exception

			End Try
			Return b
		End Function

		''' <summary>
		''' Appends a new Warning to W, copying the template STW and stamping it with where it
		''' applies: design section, wall, stage and item index. AdditionalDescription is appended
		''' to the description and AdditionalTitle to the subject, and CurrentVal becomes the
		''' measured Value. When W is Nothing, GetUpperBound throws and n starts at -1, so the first
		''' call creates W(0). Each later call enlarges W by one, so callers reach the new entry as
		''' W(W.GetUpperBound(0)).
		''' </summary>
		Public Function AddFromStandardWarning( _
		ByRef W() As Warning, ByRef STW As Warning, ByRef DS_Index As Integer, _
		ByRef nWall As Integer, ByRef nST As Integer, ByRef Index As Integer, _
		ByRef AdditionalDescription As String, ByRef CurrentVal As String, ByRef AdditionalTitle As String)
			Dim n As Integer
			Try
				n = W.GetUpperBound(0)
			Catch ex As Exception
				n = -1
			End Try
			n += 1
			ReDim Preserve W(n)
			W(n) = New Warning
			W(n).Description = STW.Description.ToString()
			W(n).AnalysisType = STW.AnalysisType
			W(n).ActionLauches = STW.ActionLauches
			W(n).ActionDirection = STW.ActionDirection
			W(n).BaseID = STW.BaseID
			W(n).Comparison = STW.Comparison
			W(n).Critical = STW.Critical
			W(n).Description = STW.Description & AdditionalDescription
			W(n).MyU = STW.MyU
			W(n).Name = STW.Name
			W(n).Recommend = STW.Recommend
			W(n).UnitType = STW.UnitType
			W(n).Subject = STW.Subject & AdditionalTitle
			W(n).SubjectType = STW.SubjectType
			W(n).Type = STW.Type
			W(n).DSindex = DS_Index
			W(n).WLindex = nWall
			W(n).StageNo = nST
			W(n).Index = Index
			' The template's recommended value is copied as it is. Callers that need a
			' case-specific recommendation overwrite ValueRec on the new entry right after this
			' call.
			W(n).ValueRec = STW.ValueRec
			W(n).Value = CurrentVal
			W(n).Vital = STW.Vital
		End Function

		''' <summary>
		''' Applies the remedy for one stored warning. WLindex first decides which walls a
		''' stage-based change touches, then BaseID selects the case. Most cases write W.ValueRec
		''' into the soil, tieback, support, wall or stage setting named in their comment, set
		''' IsResolved, and, when LaunchFormB is True, also create the matching editing form. Cases
		''' without a body change nothing and leave the warning unresolved. DS is passed ByVal, but
		''' as an array it still refers to the caller's elements, so the writes reach the model.
		''' </summary>
		Public Function FollowAction(ByRef W As Warning, ByVal DS() As DesignSection, _
		ByRef SL() As Soil, ByRef STR() As Strut, ByRef SLB() As Slab, ByRef TB() As Tieback, _
		ByRef LaunchFormB As Boolean, ByRef tempBwallEdited As Boolean) As Boolean

			'THINGS to be adressing by warnings:
			'0)Boring
			'1)Mesh density
			'2)Number of nodes Nd
			'3)Wall FRP
			'4)Wall constraint support (Not implemented and may never be.

			'For SOIL
			'5) Soil KpP
			'6) Soil Fr <-all types
			'7) Soil Fr peak <-Clay only
			'12) Soil Su <-all types
			'8)Soil c           NOTE Soil c' is not used in paratie analyses for clays at this time
			'9)Sh of countering soil above bot if sand

			'FOR STRUTS/Supports.
			'4) Hor spacing: Links for strut,brace,raker
			'5) Tiebacks link Lfree=x1
			'8 ) Support Fx capacity (no easy way of automate)
			'9) Pertubation stiffness

			'ON WALL PROPERTIES we automatically by checking boxes could fix:
			'1) Design pile
			'2) Concrete pile
			'3) Steel pile

			'ON EXCAVATION we automatically by checking boxes fix:
			'1)FSrot
			'2)FSpas
			'3)FSembed as ELEV_minus_swatil_ratio_fix

			'ON BORING LAYER ADD
			'a) Mohr Coulomb and clay soil properties

			'On project Settings
			'UniformDepth Increment

			'For Waterlevel G.S.
			'being smaller than soil points as well

			'HOW IT works: In order to automate somehow the process we have to be able
			'to access soils strutsupports to modify their Values and item to see sometimes
			'the time to shift back and see in matrix

			Dim n As Integer
			Dim ComputeOnWall0 As Boolean = False
			Dim ComputeOnWall1 As Boolean = False
			Dim ComputeForBothWalls As Boolean = False

			' A value of -1 sets both flags plus ComputeForBothWalls, which is passed on to
			' FRM_QuickCalcOptions. Any index other than -1, 0 or 1 leaves both flags False, so
			' the per-wall stage writes below are skipped.
			Select Case W.WLindex
				Case -1
					ComputeOnWall0 = True
					ComputeOnWall1 = True
					ComputeForBothWalls = True
				Case 0
					ComputeOnWall0 = True
					ComputeOnWall1 = False
				Case 1
					ComputeOnWall0 = False
					ComputeOnWall1 = True
				Case Else
					'do nothing
			End Select

			' The two Select blocks are independent. BaseID 0 to 16 only open a form when
			' LaunchFormB is set, or do nothing; they change no data and never set IsResolved.
			Select Case W.BaseID
				Case 0 'WarningBoringPRE
					If LaunchFormB Then
						' The form receives the wall index that the design section stores for
						' W.WLindex, so WLindex must be 0 or 1 for these cases.
						Dim FRWL0 As New FRM_Wall(False, DS(W.DSindex).MyWallIndex(W.WLindex), tempBwallEdited)
					End If
				Case 1 'WarningMeshDensitySmall
					If LaunchFormB Then
						Dim FRWL0 As New FRM_Wall(False, DS(W.DSindex).MyWallIndex(W.WLindex), tempBwallEdited)
					End If
				Case 2 'WarningNdTOsmall
					If LaunchFormB Then
						Dim FRWL0 As New FRM_Wall(False, DS(W.DSindex).MyWallIndex(W.WLindex), tempBwallEdited)
					End If
				Case 3 'WarningNdTOsmall
					If LaunchFormB Then
						Dim FRWL0 As New FRM_Wall(False, DS(W.DSindex).MyWallIndex(W.WLindex), tempBwallEdited)
					End If
				Case Else
					'Do nothing
			End Select
			Select Case W.BaseID
				Case 4
					If LaunchFormB Then
						Dim FRWL0 As New FRM_Wall(False, DS(W.DSindex).MyWallIndex(W.WLindex), tempBwallEdited)
					End If
				Case 5
					If LaunchFormB Then
						Dim FRWL0 As New FRM_Wall(False, DS(W.DSindex).MyWallIndex(W.WLindex), tempBwallEdited)
					End If
				Case 6
					If LaunchFormB Then
						Dim FRM_MS As New FRM_ModSupport(W.Index, W.StageNo, W.DSindex, tempBwallEdited)
					End If
				Case 7
					If LaunchFormB Then
						Dim FRM_MS As New FRM_ModSupport(W.Index, W.StageNo, W.DSindex, tempBwallEdited)
					End If
				Case 8
					If LaunchFormB Then
						Dim FRM_MS As New FRM_ModSupport(W.Index, W.StageNo, W.DSindex, tempBwallEdited)
					End If
				Case 9
					If LaunchFormB Then
						Dim FRM_MS As New FRM_ModSupport(W.Index, W.StageNo, W.DSindex, tempBwallEdited)
					End If
				Case 10
					If LaunchFormB Then
						Dim FRM_MS As New FRM_ModSupport(W.Index, W.StageNo, W.DSindex, tempBwallEdited)
					End If
				Case 11
					If LaunchFormB Then
						Dim FRWL0 As New FRM_QuickWall(W.DSindex, W.WLindex, tempBwallEdited, False)
					End If
				Case 12
					If LaunchFormB Then
						Dim FRWL0 As New FRM_QuickWall(W.DSindex, W.WLindex, tempBwallEdited, False)
					End If
				Case 13
					If LaunchFormB Then
						Dim FRWL0 As New FRM_QuickWall(W.DSindex, W.WLindex, tempBwallEdited, False)
					End If
				Case 14
					If LaunchFormB Then
						Dim FRWL0 As New FRM_QuickWall(W.DSindex, W.WLindex, tempBwallEdited, False)
					End If
				Case 15 'WarningNoNd
					'Do Nothing
				Case 16 'WarningGWTmode
					'DoNothing
				Case 17 'WarningWallFRPzeroFR, Wall, Limit: DFRP, load: wall index
					' The model is changed before any form is created, so the recommended value is
					' written whether or not LaunchFormB is set.
					DS(W.DSindex).MyWall(W.WLindex).DFRP = CDbl(W.ValueRec)
					If LaunchFormB Then
						Dim QWL As New FRM_QuickWall(W.DSindex, W.WLindex, tempBwallEdited, False)
						QWL.ShowDialog()
					End If
					W.IsResolved = True
				Case 18 'WarningWallFRintZero, Wall, Limit: DFR, load: wall index
					DS(W.DSindex).MyWall(W.WLindex).DFR = CDbl(W.ValueRec)
					If LaunchFormB Then
						Dim QWL As New FRM_QuickWall(W.DSindex, W.WLindex, tempBwallEdited, False)
						QWL.ShowDialog()
					End If
					W.IsResolved = True
				Case 19 'WarningSoilKpPZero, Soil, limit: KpP, load: soilindex, (SoilData)
					' W.Index is a soil index here, as set by Warnings_Soil from its SoilIndex
					' argument.
					SL(W.Index).KpP = CDbl(W.ValueRec)
					If LaunchFormB Then
						Dim FRS As New SoilData(W.DSindex, W.Index, True)
						FRS.ShowDialog()
					End If
					W.IsResolved = True
				Case 20
				Case 21
				Case 22
				Case 23
				Case 24
				Case 25
				Case 26 'WarningSoilFRZeroFR or FRsand?, limit: FR, load: soilindex, (SoilData)
					SL(W.Index).FR = CDbl(W.ValueRec)
					If LaunchFormB Then
						Dim FRS As New SoilData(W.DSindex, W.Index, True)
						FRS.ShowDialog()
					End If
					W.IsResolved = True
				Case 27 'WarningSoilFRZeroFR or FRInt
					SL(W.Index).FR = CDbl(W.ValueRec)
					If LaunchFormB Then
						Dim FRS As New SoilData(W.DSindex, W.Index, True)
						FRS.ShowDialog()
					End If
					W.IsResolved = True
				Case 28 'WarningSoilFRZeroFR peak
					' This case marks the warning resolved without writing any soil value; only
					' the form gives the user a way to change it.
					If LaunchFormB Then
						Dim FRS As New SoilData(W.DSindex, W.Index, True)
						FRS.ShowDialog()
					End If
					W.IsResolved = True
				Case 29 'WarningSoilFRZeroFRcv
					SL(W.Index).FR = CDbl(W.ValueRec)
					If LaunchFormB Then
						Dim FRS As New SoilData(W.DSindex, W.Index, True)
						FRS.ShowDialog()
					End If
					W.IsResolved = True
				Case 30 'WarningSoilFRpeakGreaterthanFRcv
					' Instead of the table value, the peak friction angle is lowered to the
					' constant-volume one. This removes the FRcv < FRpeak condition that
					' Warnings_Soil tests before adding template 30.
					SL(W.Index).FRpeak = SL(W.Index).FRcv
					If LaunchFormB Then
						Dim FRS As New SoilData(W.DSindex, W.Index, True)
						FRS.ShowDialog()
					End If
					W.IsResolved = True
				Case 31 'WarningSoilCZero = SOIL/c

					SL(W.Index).c = CDbl(W.ValueRec)
					If LaunchFormB Then
						Dim FRS As New SoilData(W.DSindex, W.Index, True)
						FRS.ShowDialog()
					End If
					W.IsResolved = True
				Case 32 'WarningSoilCZero = SOIL/c
					SL(W.Index).c = CDbl(W.ValueRec)
					If LaunchFormB Then
						Dim FRS As New SoilData(W.DSindex, W.Index, True)
						FRS.ShowDialog()
					End If
					W.IsResolved = True
				Case 33 'WarningSoilSuZero 
					SL(W.Index).Su = CDbl(W.ValueRec)
					If LaunchFormB Then
						Dim FRS As New SoilData(W.DSindex, W.Index, True)
						FRS.ShowDialog()
					End If
					W.IsResolved = True
				Case 34 'WarningSoilSuZero 
					SL(W.Index).Su = CDbl(W.ValueRec)
					If LaunchFormB Then
						Dim FRS As New SoilData(W.DSindex, W.Index, True)
						FRS.ShowDialog()
					End If
					W.IsResolved = True
				Case 35 'WarningSoilGtZeroIntSand
					' The recommended unit weight is written into the soil addressed by W.Index;
					' the gt and gd cases differ only in the field they set.
					SL(W.Index).gt = CDbl(W.ValueRec)
					If LaunchFormB Then
						Dim FRS As New SoilData(W.DSindex, W.Index, True)
					End If
					W.IsResolved = True
				Case 36 'WarningSoilGdZeroIntSand
					SL(W.Index).gd = CDbl(W.ValueRec)
					If LaunchFormB Then
						Dim FRS As New SoilData(W.DSindex, W.Index, True)
					End If
					W.IsResolved = True
				Case 37 'WarningSoilGtZeroCalSand
					SL(W.Index).gt = CDbl(W.ValueRec)
					If LaunchFormB Then
						Dim FRS As New SoilData(W.DSindex, W.Index, True)
					End If
					W.IsResolved = True
				Case 38 'WarningSoilGdZeroCalSand
					SL(W.Index).gd = CDbl(W.ValueRec)
					If LaunchFormB Then
						Dim FRS As New SoilData(W.DSindex, W.Index, True)
						FRS.ShowDialog()
					End If
					W.IsResolved = True
				Case 39 'WarningSoilGtZerointClay
					SL(W.Index).gt = CDbl(W.ValueRec)
					If LaunchFormB Then
						Dim FRS As New SoilData(W.DSindex, W.Index, True)
					End If
					W.IsResolved = True
				Case 40 'WarningSoilGdZeroIncClay
					SL(W.Index).gd = CDbl(W.ValueRec)
					If LaunchFormB Then
						Dim FRS As New SoilData(W.DSindex, W.Index, True)
						FRS.ShowDialog()
					End If
					W.IsResolved = True
				Case 41 'WarningSoilGtZeroCalClay
					SL(W.Index).gt = CDbl(W.ValueRec)
					If LaunchFormB Then
						Dim FRS As New SoilData(W.DSindex, W.Index, True)
						FRS.ShowDialog()
					End If
					W.IsResolved = True
				Case 42 'WarningSoilgdZeroCalClay
					SL(W.Index).gd = CDbl(W.ValueRec)
					If LaunchFormB Then
						Dim FRS As New SoilData(W.DSindex, W.Index, True)
						FRS.ShowDialog()
					End If
					W.IsResolved = True
				Case 43 'WarningSoilGtZeroSiltclayey
					SL(W.Index).gt = CDbl(W.ValueRec)
					If LaunchFormB Then
						Dim FRS As New SoilData(W.DSindex, W.Index, True)
						FRS.ShowDialog()
					End If
					W.IsResolved = True
				Case 44 'WarningSoilgdZeroSiltclayey
					SL(W.Index).gd = CDbl(W.ValueRec)
					If LaunchFormB Then
						Dim FRS As New SoilData(W.DSindex, W.Index, True)
					End If
					W.IsResolved = True
				Case 45 'WarningSoilGtZeroSiltSandy
					SL(W.Index).gt = CDbl(W.ValueRec)
					If LaunchFormB Then
						Dim FRS As New SoilData(W.DSindex, W.Index, True)
						FRS.ShowDialog()
					End If
					W.IsResolved = True
				Case 46 'WarningSoilgdZeroSiltSandy
					SL(W.Index).gd = CDbl(W.ValueRec)
					If LaunchFormB Then
						Dim FRS As New SoilData(W.DSindex, W.Index, True)
						FRS.ShowDialog()
					End If
					W.IsResolved = True
				Case 47 'WarningSoilGtZerorock
					SL(W.Index).gt = CDbl(W.ValueRec)
					If LaunchFormB Then
						Dim FRS As New SoilData(W.DSindex, W.Index, True)
					End If
					W.IsResolved = True
				Case 48 'WarningSoilGdZeroRock
					SL(W.Index).gd = CDbl(W.ValueRec)
					If LaunchFormB Then
						Dim FRS As New SoilData(W.DSindex, W.Index, True)
						FRS.ShowDialog()
					End If
					W.IsResolved = True
				Case 49 'WarningsoilGtZerocementedsand
					SL(W.Index).gt = CDbl(W.ValueRec)
					If LaunchFormB Then
						Dim FRS As New SoilData(W.DSindex, W.Index, True)
						FRS.ShowDialog()
					End If
					W.IsResolved = True
				Case 50 'WarningsoilGdZerocementedsand
					SL(W.Index).gd = CDbl(W.ValueRec)
					If LaunchFormB Then
						Dim FRS As New SoilData(W.DSindex, W.Index, True)
						FRS.ShowDialog()
					End If
					W.IsResolved = True
				Case 51 'WarningSoilShZerocohesionless
					SL(W.Index).MinSh = CDbl(W.ValueRec)
					If LaunchFormB Then
						Dim FRS As New SoilData(W.DSindex, W.Index, True)
						FRS.ShowDialog()
					End If
					W.IsResolved = True
				Case 52 'reserved for SlabsStdFaceDistance
				Case 53
					' Only this stage's multiplier changes. The right-wall copy in StagesR is
					' written only when the section uses a right wall, whatever WLindex says, and
					' the ValueRec text is converted implicitly on assignment.
					If ComputeOnWall0 Then DS(W.DSindex).Stages(W.StageNo).Drive_Ka_Mult = W.ValueRec
					If ComputeOnWall1 Then
						If DS(W.DSindex).UseRightWall Then
							DS(W.DSindex).StagesR(W.StageNo).Drive_Ka_Mult = W.ValueRec
						End If
					End If
					If LaunchFormB Then
						n = 0
						Dim QCO As New FRM_QuickCalcOptions(W.StageNo, ComputeOnWall1, ComputeForBothWalls, W.DSindex, n)
					Else
						'Do nothing, make modification automatically, and notify
						'in some way the user atomations already happened
					End If
					W.IsResolved = True
				Case 54
					If ComputeOnWall0 Then DS(W.DSindex).Stages(W.StageNo).Drive_Ka_Mult = W.ValueRec
					If ComputeOnWall1 Then
						If DS(W.DSindex).UseRightWall Then
							DS(W.DSindex).StagesR(W.StageNo).Drive_Ka_Mult = W.ValueRec
						End If
					End If
					If LaunchFormB Then
						n = 0
						Dim QCO As New FRM_QuickCalcOptions(W.StageNo, ComputeOnWall1, ComputeForBothWalls, W.DSindex, n)
					Else
						'Do nothing, make modification automatically, and notify
						'in some way the user atomations already happened
					End If
					W.IsResolved = True
				Case 55
					If ComputeOnWall0 Then DS(W.DSindex).Stages(W.StageNo).Drive_Ka_Htri = W.ValueRec
					If ComputeOnWall1 Then
						If DS(W.DSindex).UseRightWall Then
							DS(W.DSindex).StagesR(W.StageNo).Drive_Ka_Htri = W.ValueRec
						End If
					End If
					If LaunchFormB Then
						n = 0
						Dim QCO As New FRM_QuickCalcOptions(W.StageNo, ComputeOnWall1, ComputeForBothWalls, W.DSindex, n)
					Else
						'Do nothing, make modification automatically, and notify
						'in some way the user atomations already happened
					End If
					W.IsResolved = True
				Case 56
					If ComputeOnWall0 Then DS(W.DSindex).Stages(W.StageNo).Drive_Ka_HtriBot = W.ValueRec
					If ComputeOnWall1 Then
						If DS(W.DSindex).UseRightWall Then
							DS(W.DSindex).StagesR(W.StageNo).Drive_Ka_HtriBot = W.ValueRec
						End If
					End If
					If LaunchFormB Then
						n = 0
						Dim QCO As New FRM_QuickCalcOptions(W.StageNo, ComputeOnWall1, ComputeForBothWalls, W.DSindex, n)
					Else
						'Do nothing, make modification automatically, and notify
						'in some way the user atomations already happened
					End If
					W.IsResolved = True
				Case 57
					If ComputeOnWall0 Then DS(W.DSindex).Stages(W.StageNo).Drive_Ka_Mult = W.ValueRec
					If ComputeOnWall1 Then
						If DS(W.DSindex).UseRightWall Then
							DS(W.DSindex).StagesR(W.StageNo).Drive_Ka_Mult = W.ValueRec
						End If
					End If
					If LaunchFormB Then
						n = 2
						Dim QCO As New FRM_QuickCalcOptions(W.StageNo, ComputeOnWall1, ComputeForBothWalls, W.DSindex, n)
					Else
						'Do nothing, make modification automatically, and notify
						'in some way the user atomations already happened
					End If
					W.IsResolved = True
				Case 58
					If ComputeOnWall0 Then DS(W.DSindex).Stages(W.StageNo).Drive_Ka_Mult = W.ValueRec
					If ComputeOnWall1 Then
						If DS(W.DSindex).UseRightWall Then
							DS(W.DSindex).StagesR(W.StageNo).Drive_Ka_Mult = W.ValueRec
						End If
					End If
					If LaunchFormB Then
						n = 2
						Dim QCO As New FRM_QuickCalcOptions(W.StageNo, ComputeOnWall1, ComputeForBothWalls, W.DSindex, n)
					Else
						'Do nothing, make modification automatically, and notify
						'in some way the user atomations already happened
					End If
					W.IsResolved = True
				Case 59 'reserved for PassiveTriang
				Case 60
					If ComputeOnWall0 Then
						' Turning Drive_Ka off and Drive_KaTrapezoid on puts the stage in the
						' trapezoid branch of Warnings_ClassicalAssumptions, where template 60 is
						' no longer tested.
						DS(W.DSindex).Stages(W.StageNo).Drive_Ka = False
						DS(W.DSindex).Stages(W.StageNo).Drive_KaTrapezoid = True
					End If
					If ComputeOnWall1 Then
						If DS(W.DSindex).UseRightWall Then
							DS(W.DSindex).StagesR(W.StageNo).Drive_Ka = False
							DS(W.DSindex).StagesR(W.StageNo).Drive_KaTrapezoid = True
						End If
					End If
					If LaunchFormB Then
						n = 0
						Dim QCO As New FRM_QuickCalcOptions(W.StageNo, ComputeOnWall1, ComputeForBothWalls, W.DSindex, n)
					Else
						'Do nothing, make modification automatically, and notify
						'in some way the user atomations already happened
					End If
					W.IsResolved = True
				Case 61
					'do nothing 
				Case 62
					' This case has no form; clearing the flag is the whole remedy, and it stops
					' Warnings_ClassicalAssumptions from adding template 62 for this stage on the
					' next check.
					If ComputeOnWall0 Then DS(W.DSindex).Stages(W.StageNo).Drive_Zero_BelowSubgrade = False
					If ComputeOnWall1 Then
						If DS(W.DSindex).UseRightWall Then
							DS(W.DSindex).StagesR(W.StageNo).Drive_Zero_BelowSubgrade = False
						End If
					End If
					W.IsResolved = True
					'Resist_Ko
				Case 63
					' The left-wall write uses CDbl while the right-wall write relies on implicit
					' conversion; both store the same number.
					If ComputeOnWall0 Then DS(W.DSindex).Stages(W.StageNo).Resist_Ko_M = CDbl(W.ValueRec)
					If ComputeOnWall1 Then
						If DS(W.DSindex).UseRightWall Then
							DS(W.DSindex).StagesR(W.StageNo).Resist_Ko_M = W.ValueRec
						End If
					End If
					If LaunchFormB Then
						n = 4
						Dim QCO As New FRM_QuickCalcOptions(W.StageNo, ComputeOnWall1, ComputeForBothWalls, W.DSindex, n)
					Else
						'Do nothing, make modification automatically, and notify
						'in some way the user atomations already happened
					End If
					W.IsResolved = True
				Case 64
					If ComputeOnWall0 Then DS(W.DSindex).Stages(W.StageNo).Resist_KpDIV = CDbl(W.ValueRec)
					If ComputeOnWall1 Then
						If DS(W.DSindex).UseRightWall Then
							DS(W.DSindex).StagesR(W.StageNo).Resist_KpDIV = W.ValueRec
						End If
					End If
					If LaunchFormB Then
						n = 4
						Dim QCO As New FRM_QuickCalcOptions(W.StageNo, ComputeOnWall1, ComputeForBothWalls, W.DSindex, n)
					Else
						'Do nothing, make modification automatically, and notify
						'in some way the user atomations already happened
					End If
					W.IsResolved = True
				Case 65
					'WarningGWTheadBelowBottomPointsofSoils
					DS(W.DSindex).Water(0).Mode(W.StageNo) = 3
					If DS(W.DSindex).UseRightWall Then
						DS(W.DSindex).Water(1).Mode(W.StageNo) = 3
					End If
					If LaunchFormB Then
						n = 4
						Dim WTR As New WaterData(ComputeOnWall1, W.WLindex, W.DSindex, W.StageNo, MyMainForm)
					End If
					W.IsResolved = True
				Case 66 'WarningNoStageSettlementClouphFactors
					If ComputeOnWall0 Then DS(W.DSindex).Stages(W.StageNo).Clough_Factors = True
					If ComputeOnWall1 Then
						If DS(W.DSindex).UseRightWall Then DS(W.DSindex).StagesR(W.StageNo).Clough_Factors = True
					End If
					W.IsResolved = True
				Case 67 'WarningNoLayInfluenceDepthBasalStability
					' Changes the section setting but does not set IsResolved. The new setting
					' makes Warnings_Settlement skip template 67 on the next check.
					DS(W.DSindex).UseSlopeFSforClough = True
				Case 68 'WarningGWTsettlementswithZeroStiffness
				Case 69 'NdbigMultU
					' CInt rounds the recommended node count, so "39.6" becomes 40.
					DS(W.DSindex).MyWall(W.WLindex).Nd = CInt(W.ValueRec)
					If LaunchFormB Then
						Dim QWL As New FRM_QuickWall(W.DSindex, W.WLindex, tempBwallEdited, False)
					End If
					W.IsResolved = True
				Case 70
					DS(W.DSindex).MyWall(W.WLindex).Nd = CInt(W.ValueRec)
					If LaunchFormB Then
						Dim QWL As New FRM_QuickWall(W.DSindex, W.WLindex, tempBwallEdited, False)
					End If
					W.IsResolved = True
				Case 71 '#=W.Index 'Nd too small, single wall only
					' Math.Max maps a both-walls index of -1 to wall 0, so the first wall's length
					' and node count give the element size. Example: L = 12 and Nd = 40 give
					' DeltaTB = 0.3. That size is written to both walls' DELTA and to
					' PARATIE_Mesh, so the next mesh check in Warnings_MeshDensity_Nodes computes
					' 12 / 0.3 = 40.
					DS(W.DSindex).MyWall(Math.Max(W.WLindex, 0)).Nd = W.ValueRec
					Dim DeltaTB As Double = Math.Round(DS(W.DSindex).MyWall(Math.Max(W.WLindex, 0)).L / DS(W.DSindex).MyWall(Math.Max(W.WLindex, 0)).Nd, 3)
					DS(W.DSindex).MyWall(0).DELTA = DeltaTB
					If DS(W.DSindex).UseRightWall Then DS(W.DSindex).MyWall(1).DELTA = DeltaTB

					DS(W.DSindex).PARATIE_Mesh = DeltaTB
					If LaunchFormB Then
						Dim QWL As New FRM_QuickWall(W.DSindex, W.WLindex, tempBwallEdited, False)
					End If
					W.IsResolved = True
				Case 72 '#=W.Index 'Nd too small, double wall only
					' Unlike case 71, which sets Nd on one wall, cases 72 and 73 set it on both
					' walls before deriving the shared element size.
					DS(W.DSindex).MyWall(0).Nd = W.ValueRec
					If DS(W.DSindex).UseRightWall Then DS(W.DSindex).MyWall(1).Nd = W.ValueRec
					Dim DeltaTB As Double = Math.Round(DS(W.DSindex).MyWall(Math.Max(W.WLindex, 0)).L / DS(W.DSindex).MyWall(Math.Max(W.WLindex, 0)).Nd, 3)
					DS(W.DSindex).MyWall(0).DELTA = DeltaTB
					If DS(W.DSindex).UseRightWall Then DS(W.DSindex).MyWall(1).DELTA = DeltaTB

					DS(W.DSindex).PARATIE_Mesh = DeltaTB
					W.IsResolved = True
				Case 73 '#=W.Index 'Nd too small, single and double wall
					DS(W.DSindex).MyWall(0).Nd = W.ValueRec
					If DS(W.DSindex).UseRightWall Then DS(W.DSindex).MyWall(1).Nd = W.ValueRec

					Dim DeltaTB As Double = Math.Round(DS(W.DSindex).MyWall(Math.Max(W.WLindex, 0)).L / DS(W.DSindex).MyWall(Math.Max(W.WLindex, 0)).Nd, 3)
					DS(W.DSindex).MyWall(0).DELTA = DeltaTB
					If DS(W.DSindex).UseRightWall Then DS(W.DSindex).MyWall(1).DELTA = DeltaTB

					DS(W.DSindex).PARATIE_Mesh = DeltaTB
					W.IsResolved = True
				Case 74
					'WarningSoilKpCVZero 'Soil, limit: KpP, load: soilindex, (SoilData)
					SL(W.Index).KpCV = CDbl(W.ValueRec)
					If LaunchFormB Then
						Dim FRS As New SoilData(W.DSindex, W.Index, True)
					End If
					W.IsResolved = True
				Case 75
					'WarningSoilKpPZero 'Soil, limit: KpP, load: soilindex, (SoilData)
					SL(W.Index).KpP = CDbl(W.ValueRec)
					If LaunchFormB Then
						Dim FRS As New SoilData(W.DSindex, W.Index, True)
						FRS.ShowDialog()
					End If
					W.IsResolved = True
				Case 76
					'WarningSoilKaCVZero 'Soil, limit: KpP, load: soilindex, (SoilData)
					SL(W.Index).KaCV = CDbl(W.ValueRec)
					If LaunchFormB Then
						Dim FRS As New SoilData(W.DSindex, W.Index, True)
						FRS.ShowDialog()
					End If
					W.IsResolved = True
				Case 77
					'WarningSoilKaPZero 'Soil, limit: KpP, load: soilindex, (SoilData)
					SL(W.Index).KaP = CDbl(W.ValueRec)
					If LaunchFormB Then
						Dim FRS As New SoilData(W.DSindex, W.Index, True)
						FRS.ShowDialog()
					End If
					W.IsResolved = True
				Case 78 'WarningNegativeDfix
					' W.Index is the tieback section index that Warnings_TiebackSections passed
					' from the support's Index, so the Dfix change goes to that section.
					TB(W.Index).Dfix = CDbl(W.ValueRec)
					If LaunchFormB Then
						Dim FRT As New FRM_Tiebacks(0, W.DSindex, W.Index)
					End If
					W.IsResolved = True
				Case 79 'warningLargeDfix
					TB(W.Index).Dfix = CDbl(W.ValueRec)
					If LaunchFormB Then
						Dim FRT As New FRM_Tiebacks(0, W.DSindex, W.Index)
					End If
					W.IsResolved = True
				Case 80 'warningSmallFSgeo
					TB(W.Index).FSgeo = CDbl(W.ValueRec)
					If LaunchFormB Then
						Dim FRT As New FRM_Tiebacks(0, W.DSindex, W.Index)
					End If
					W.IsResolved = True
				Case 81 'warningSmallFSgeo 
					TB(W.Index).FSgeo = CDbl(W.ValueRec)
					If LaunchFormB Then
						Dim FRT As New FRM_Tiebacks(0, W.DSindex, W.Index)
					End If
					W.IsResolved = True
				Case 82 'warningSmallAllSTR
					TB(W.Index).AllSTR = CDbl(W.ValueRec)
					If LaunchFormB Then
						Dim FRT As New FRM_Tiebacks(0, W.DSindex, W.Index)
					End If
					W.IsResolved = True
				Case 83 'warningSmallAllSTR
					TB(W.Index).AllSTR = CDbl(W.ValueRec)
					If LaunchFormB Then
						Dim FRT As New FRM_Tiebacks(0, W.DSindex, W.Index)
					End If
					W.IsResolved = True
				Case 84 'warningLfreeLessReq
					' Here W.Index is a position in DS.Supports, as set by
					' Warnings_TiebackSupportsLfree, not a tieback section index. ValueRec holds
					' the minimum free length computed by that checker.
					DS(W.DSindex).Supports(W.Index).Lfree = W.ValueRec
					If LaunchFormB Then
						Dim FRM_MS As New FRM_ModSupport(W.Index, W.StageNo, W.DSindex, tempBwallEdited)
					End If
					W.IsResolved = True
				Case 88 To 92
					If LaunchFormB Then
						' For wall element warnings, Index is the element and StageNo the stage,
						' so the section shown is the property the element uses in that stage.
						' These cases only open the form.
						Dim Sect As Integer = DS(W.DSindex).WallElements(W.Index).WallProperty(W.StageNo)
						Dim FRWL0 As New FRM_Wall(False, WallSections(Sect), tempBwallEdited)
					End If
			End Select
		End Function

		''' <summary>
		''' Overwrites every field of W2 with the value from W1, including location, Value and
		''' IsResolved. Warnings_SlopeStability uses it to reset its working warning from the
		''' template at each stage.
		''' </summary>
		Public Function Copy(ByRef W1 As Warning, ByRef W2 As Warning)

			W2.BaseID = W1.BaseID
			W2.Type = W1.Type
			W2.Name = W1.Name
			W2.Subject = W1.Subject
			W2.SubjectType = W1.SubjectType
			W2.AnalysisType = W1.AnalysisType
			W2.Description = W1.Description
			W2.Recommend = W1.Recommend
			W2.ActionDirection = W1.ActionDirection
			W2.MyU = W1.MyU
			W2.ValueRec = W1.ValueRec
			W2.UnitType = W1.UnitType
			W2.Comparison = W1.Comparison
			W2.ActionLauches = W1.ActionLauches
			W2.DSindex = W1.DSindex
			W2.WLindex = W1.WLindex
			W2.Index = W1.Index
			W2.StageNo = W1.StageNo
			W2.Value = W1.Value
			W2.Critical = W1.Critical
			W2.Vital = W1.Vital
			W2.IsResolved = W1.IsResolved
		End Function
	End Class

#Region "Pre_Post Warning Checks"

	''' <summary>
	''' Template table filled by SetStandardWarnings. Entries are addressed by position, and
	''' checkers receive the table as STW and pick entries as STW(n).
	''' </summary>
	Public StandardWarnings() As Warning

	''' <summary>
	''' W(0) exists only so the instance method LoadWarnings can be called. LoadWarnings then
	''' replaces the caller's whole array through ByRef.
	''' </summary>
	Public Sub SetStandardWarnings(ByRef W() As Warning, ByRef MyU As Integer, ByRef U() As ModMain.UnitConversion, ByRef LanguageNo As Integer)
		ReDim W(0)
		W(0) = New Warning
		W(0).LoadWarnings(LanguageNo, W, MyU, U)
	End Sub
#Region "Pre_Analysis"
	'Checks for warnings based on user input data
	Public Sub PerformPreWarningTests(ByRef DS As DesignSection, ByRef STW() As Warning, ByRef DS_Index As Integer, ByVal ResetWarningsB As Boolean)
		' Runs the pre-analysis checks for one design section in a fixed order, each in its own
		' Try so that one failure does not stop the rest. The order is: boring soils, node counts,
		' wall friction, tieback sections, tieback free lengths, cantilever height, water and
		' classical settings for each stage, and settlement. With ResetWarningsB True the list is
		' cleared first, so AddFromStandardWarning restarts at index 0. Otherwise new warnings are
		' appended after the existing ones.
		Dim k As Integer, i As Integer, j As Integer = -1, n As Integer
		If ResetWarningsB = False Then
			Try 'avoiding losing set values for iCalcBasal and it CalcSlopeSTB
				j = DS.MyWarnings.GetUpperBound(0)
			Catch ex As System.Exception
				j = -1
			End Try
		Else
			Try
				DS.MyWarnings = Nothing
			Catch ex As System.Exception
			End Try
		End If

		n = DS.ProjectInfo.UnitSystem
		Try
			' The classical and springs switches come from stage 0 only, and are applied to every
			' soil in the boring.
			Warnings_Boring_PRE(Borings(DS.BoringIndex), Soils, DS.MyWarnings, DS.Stages(0).UseConventional, DS.Stages(0).UseSprings, DS_Index, -1, STW)
		Catch ex As Exception
		End Try
		Try
			Warnings_MeshDensity_Nodes(DS, DS.MyWarnings, STW, DS_Index)
		Catch ex As Exception
		End Try
		Try
			Warnings_WallFriction(DS, DS.MyWarnings, STW, DS_Index)
		Catch ex As Exception
		End Try
		Try
			Warnings_TiebackSections(DS, Tiebacks, DS.MyWarnings, STW, DS_Index)
		Catch ex As Exception
		End Try
		Try
			Warnings_TiebackSupportsLfree(DS, DS_Index, DS.MyWarnings, STW, Soils, Borings(DS.BoringIndex))
		Catch ex As Exception
		End Try
		Try
			Warnings_Cantilever(DS, DS.MyWarnings, STW, DS_Index)
		Catch ex As Exception
		End Try
		' Water and classical checks run for each stage k. The right-wall versions use Water(1)
		' and StagesR(k) and run only when the section has a right wall.
		For k = 0 To DS.Stages.GetUpperBound(0)
			Try
				Warnings_WaterChecks(k, DS.Water(0), DS.MyWarnings, STW, DS_Index, 0)
				If DS.UseRightWall Then
					Warnings_WaterChecks(k, DS.Water(1), DS.MyWarnings, STW, DS_Index, 1)
				End If
			Catch ex As Exception
			End Try

			Try
				' Classical assumptions are checked only when stage 0 uses the conventional
				' method, though each stage's own settings are then inspected.
				If DS.Stages(0).UseConventional Then
					Warnings_ClassicalAssumptions(k, DS.Stages(k), DS.MyWarnings, STW, DS_Index, 0, DS)
					If DS.UseRightWall Then
						Warnings_ClassicalAssumptions(k, DS.StagesR(k), DS.MyWarnings, STW, DS_Index, 1, DS)
					End If
				End If
			Catch ex As Exception
			End Try
		Next
		Try
			Warnings_Settlement(DS, DS.MyWarnings, STW, DS_Index, Borings(DS.BoringIndex))
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Runs Warnings_Soil for the soil of each boring layer, passing the layer's soil index both to
	''' pick the soil and to record on the warnings. A soil used by several layers is checked once
	''' per layer, so its warnings repeat. Each layer has its own Try, so one bad soil index does
	''' not stop the others.
	''' </summary>
	Public Sub Warnings_Boring_PRE(ByRef MyB As Boring, ByRef SL() As Soil, ByRef W() As Warning, ByRef UseClassic As Boolean, ByRef UseSprings As Boolean, ByRef DS_Index As Integer, ByRef nWall As Integer, ByRef STW() As Warning)
		Dim i As Integer
		Dim u As Integer
		Dim n As Integer = -1
		Try
			n = W.GetUpperBound(0)
		Catch ex As Exception
			n = -1
		End Try
		Try
			For i = 1 To MyB.Layers.GetUpperBound(0)
				Try
					Warnings_Soil(SL(MyB.Layers(i)), W, STW, UseClassic, UseSprings, DS_Index, MyB.Layers(i))
				Catch ex As Exception
				End Try
			Next
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Adds the warnings for one soil. Friction, cohesion, shear strength and unit-weight templates
	''' are tested through CompareToValue on the property named in each block. Which templates apply
	''' depends on IsClay, IsSand, IsSilt, IsRock and on which analyses are enabled. With springs it
	''' also recomputes Rankine coefficients from the friction angles. Every warning stores the soil
	''' index in Index, the soil name in its subject and description, and -1 for wall and stage.
	''' </summary>
	Public Sub Warnings_Soil(ByRef S As Soil, ByRef W() As Warning, ByRef STW() As Warning, ByRef UseClassic As Boolean, ByRef UseSprings As Boolean, ByRef DS_Index As Integer, ByRef SoilIndex As Integer)
		Dim n As Integer = -1
		Dim nW As Integer = -1
		' StrT is appended to both subject and description, so warnings from different soils can
		' be told apart in the tree view.
		Dim StrT As String = " (Soil: " & S.Name & ")"
		Dim strAdd As String
		Dim B As Boolean
		Dim CurrentValue As Double
		Try
			n = W.GetUpperBound(0)
		Catch ex As Exception
			n = -1
		End Try
		' Every soil with IsClay False takes this branch, whatever its other flags. The IsSand,
		' IsClay, IsSilt and IsRock blocks further down are tested separately and can add more
		' warnings for the same soil.
		If S.IsClay = False Then 'Sand-Gravel

			CurrentValue = S.FR
			nW = 26 'Zero soil FR (sand-gravel)
			B = STW(nW).CompareToValue(STW(nW), CurrentValue)
			If B Then
				STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, -1, -1, SoilIndex, StrT, CurrentValue, StrT)
			End If

			' Templates 26 and 27 are both tested against FR. Each carries its own Comparison and
			' ValueRec from the table, so one value can trigger either or both.
			CurrentValue = S.FR
			nW = 27 'Zero soil FRcv (sand-gravel)
			B = STW(nW).CompareToValue(STW(nW), CurrentValue)
			If B Then
				STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, -1, -1, SoilIndex, StrT, CurrentValue, StrT)
			End If

			CurrentValue = S.c
			nW = 31 'Cohesion  c' is not zero (sand-gravel)
			B = STW(nW).CompareToValue(STW(nW), CurrentValue)
			If B Then
				STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, -1, -1, SoilIndex, StrT, CurrentValue, StrT)
			End If

		Else 'Clay-Silt
			CurrentValue = S.FR
			nW = 28 'Zero soil FR (clay-silt)
			B = STW(nW).CompareToValue(STW(nW), CurrentValue)
			If B Then
				STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, -1, -1, SoilIndex, StrT, CurrentValue, StrT)
			End If

			CurrentValue = S.FR
			nW = 29 'Zero soil Frcv (clay-silt)
			B = STW(nW).CompareToValue(STW(nW), CurrentValue)
			If B Then
				STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, -1, -1, SoilIndex, StrT, CurrentValue, StrT)
			End If

			' Template 51 on MinSh is checked only when the classical method is in use.
			If UseClassic Then
				CurrentValue = S.MinSh
				nW = 51 'Zero soil Shmin (clay-silt)
				B = STW(nW).CompareToValue(STW(nW), CurrentValue)
				If B Then
					STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, -1, -1, SoilIndex, StrT, CurrentValue, StrT)
				End If

			End If
			If UseSprings Then
				'Fr peak
				CurrentValue = S.FRcv
				nW = 28 'Zero soil FR (clay-silt)
				B = STW(nW).CompareToValue(STW(nW), CurrentValue)
				If B Then
					STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, -1, -1, SoilIndex, StrT, CurrentValue, StrT)
				End If

				CurrentValue = S.FRcv
				nW = 29 'Zero soil Frcv (clay-silt)
				B = STW(nW).CompareToValue(STW(nW), CurrentValue)
				If B Then
					STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, -1, -1, SoilIndex, StrT, CurrentValue, StrT)
				End If

				CurrentValue = S.FRpeak
				nW = 28 'Zero soil Frpeak (clay-silt)
				B = STW(nW).CompareToValue(STW(nW), CurrentValue)
				If B Then
					STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, -1, -1, SoilIndex, StrT, CurrentValue, StrT)
				End If

				CurrentValue = S.FRpeak
				nW = 29 'Zero soil Frcv (clay-silt)
				B = STW(nW).CompareToValue(STW(nW), CurrentValue)
				If B Then
					STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, -1, -1, SoilIndex, StrT, CurrentValue, StrT)
				End If
				'Additional warning if Fr peak < Fr cv
				If S.FRcv < S.FRpeak Then
					nW = 30
					CurrentValue = S.FRcv
					strAdd = StrT
					strAdd &= ", FRpeak= " & S.FRpeak & " deg., FRcv = " & S.FRcv & " deg."
					' The extended text goes into the description only; the subject keeps just the
					' soil name. Example: FRpeak 32 and FRcv 28 give a description ending ",
					' FRpeak= 32 deg., FRcv = 28 deg.". FollowAction case 30 resolves it by
					' setting FRpeak to FRcv.
					STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, -1, -1, SoilIndex, strAdd, CurrentValue, StrT)
				End If

				CurrentValue = S.c
				nW = 31 'Cohesion  c' is not zero (sand-gravel)
				'modify to eliminate peak
				B = False
				' Template 31 is not compared here: any positive c adds it.
				If S.c > 0 Then
					B = True
				End If
				If B Then
					STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, -1, -1, SoilIndex, StrT, CurrentValue, StrT)
					' The entry just added is the last one, so its description and subject are
					' replaced with clay-specific text in place of the template's wording.
					W(W.GetUpperBound(0)).Description = "Soil type: " & StrT & ", c' not used in Paratie analysis for clays. Only used for classical analysis."
					W(W.GetUpperBound(0)).Subject = "Soil type: " & StrT & ", clay effective cohesion."
				End If

				CurrentValue = S.Su
				nW = 33 'Undrained Shear Strength zero
				B = STW(nW).CompareToValue(STW(nW), CurrentValue)
				If B Then
					STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, -1, -1, SoilIndex, StrT, CurrentValue, StrT)
				End If

				CurrentValue = S.Su
				nW = 34 'Undrained Shear Strength zero
				B = STW(nW).CompareToValue(STW(nW), CurrentValue)
				If B Then
					STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, -1, -1, SoilIndex, StrT, CurrentValue, StrT)
				End If
			End If
		End If

		' Each soil family has its own templates, with gt and gd each tested against two of them
		' (for example 35 and 37 for sand gt). A soil with several family flags set gets each
		' family's warnings.
		If S.IsSand Then
			CurrentValue = S.gt
			nW = 35
			B = STW(nW).CompareToValue(STW(nW), CurrentValue)
			If B Then
				STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, -1, -1, SoilIndex, StrT, CurrentValue, StrT)
			End If
			CurrentValue = S.gd
			nW = 36
			B = STW(nW).CompareToValue(STW(nW), CurrentValue)
			If B Then
				STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, -1, -1, SoilIndex, StrT, CurrentValue, StrT)
			End If
			CurrentValue = S.gt
			nW = 37
			B = STW(nW).CompareToValue(STW(nW), CurrentValue)
			If B Then
				STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, -1, -1, SoilIndex, StrT, CurrentValue, StrT)
			End If
			CurrentValue = S.gd
			nW = 38
			B = STW(nW).CompareToValue(STW(nW), CurrentValue)
			If B Then
				STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, -1, -1, SoilIndex, StrT, CurrentValue, StrT)
			End If
		End If

		If S.IsClay Then
			CurrentValue = S.gt
			nW = 39
			B = STW(nW).CompareToValue(STW(nW), CurrentValue)
			If B Then
				STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, -1, -1, SoilIndex, StrT, CurrentValue, StrT)
			End If
			CurrentValue = S.gd
			nW = 40
			B = STW(nW).CompareToValue(STW(nW), CurrentValue)
			If B Then
				STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, -1, -1, SoilIndex, StrT, CurrentValue, StrT)
			End If
			CurrentValue = S.gt
			nW = 41
			B = STW(nW).CompareToValue(STW(nW), CurrentValue)
			If B Then
				STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, -1, -1, SoilIndex, StrT, CurrentValue, StrT)
			End If
			CurrentValue = S.gd
			nW = 42
			B = STW(nW).CompareToValue(STW(nW), CurrentValue)
			If B Then
				STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, -1, -1, SoilIndex, StrT, CurrentValue, StrT)
			End If
		End If

		If S.IsSilt Then
			CurrentValue = S.gt
			nW = 43
			B = STW(nW).CompareToValue(STW(nW), CurrentValue)
			If B Then
				STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, -1, -1, SoilIndex, StrT, CurrentValue, StrT)
			End If
			CurrentValue = S.gd
			nW = 44
			B = STW(nW).CompareToValue(STW(nW), CurrentValue)
			If B Then
				STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, -1, -1, SoilIndex, StrT, CurrentValue, StrT)
			End If
			CurrentValue = S.gt
			nW = 45
			B = STW(nW).CompareToValue(STW(nW), CurrentValue)
			If B Then
				STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, -1, -1, SoilIndex, StrT, CurrentValue, StrT)
			End If
			CurrentValue = S.gd
			nW = 46
			B = STW(nW).CompareToValue(STW(nW), CurrentValue)
			If B Then
				STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, -1, -1, SoilIndex, StrT, CurrentValue, StrT)
			End If
		End If

		If S.IsRock Then
			CurrentValue = S.gt
			nW = 47
			B = STW(nW).CompareToValue(STW(nW), CurrentValue)
			If B Then
				STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, -1, -1, SoilIndex, StrT, CurrentValue, StrT)
			End If
			CurrentValue = S.gd
			nW = 48
			B = STW(nW).CompareToValue(STW(nW), CurrentValue)
			If B Then
				STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, -1, -1, SoilIndex, StrT, CurrentValue, StrT)
			End If
			CurrentValue = S.gt
			nW = 49
			B = STW(nW).CompareToValue(STW(nW), CurrentValue)
			If B Then
				STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, -1, -1, SoilIndex, StrT, CurrentValue, StrT)
			End If
			CurrentValue = S.gd
			nW = 50
			B = STW(nW).CompareToValue(STW(nW), CurrentValue)
			If B Then
				STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, -1, -1, SoilIndex, StrT, CurrentValue, StrT)
			End If
		End If

		Dim RanK_KpT As Double
		Dim RanK_KaT As Double
		' The Rankine check applies only with springs. For non-clay soils FR drives both
		' coefficients, compared with KpP and KaP. For clays FRpeak drives KpP and KaP, and FRcv
		' drives KpCV and KaCV.
		If UseSprings Then
			If S.IsClay = False Then
				RanK_KpT = Rankine_Kp(S.FR, False)
				RanK_KaT = Rankine_Ka(S.FR, False)
				' Both values are rounded to three decimals before comparing, so tiny differences
				' are ignored. On a mismatch, the new warning's ValueRec is replaced by the
				' computed coefficient, which FollowAction cases 74 to 77 write into the soil.
				' Example: a computed Kp of 3.0 against a stored KpP of 2.95 adds template 75 with
				' Value "2.95" and ValueRec "3".
				If Not Math.Round(RanK_KpT, 3) = Math.Round(S.KpP, 3) Then
					nW = 75
					STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, -1, -1, SoilIndex, StrT, CStr(S.KpP), StrT)
					W(W.GetUpperBound(0)).ValueRec = CStr(Math.Round(RanK_KpT, 3))
				End If
				If Not Math.Round(RanK_KaT, 3) = Math.Round(S.KaP, 3) Then
					nW = 77
					STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, -1, -1, SoilIndex, StrT, CStr(S.KaP), StrT)
					W(W.GetUpperBound(0)).ValueRec = CStr(Math.Round(RanK_KaT, 3))
				End If
			Else
				RanK_KpT = Rankine_Kp(S.FRpeak, False)
				RanK_KaT = Rankine_Ka(S.FRpeak, False)
				If Not Math.Round(RanK_KpT, 3) = Math.Round(S.KpP, 3) Then
					nW = 75
					STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, -1, -1, SoilIndex, StrT, CStr(S.KpP), StrT)
					W(W.GetUpperBound(0)).ValueRec = CStr(Math.Round(RanK_KpT, 3))
				End If
				If Not Math.Round(RanK_KaT, 3) = Math.Round(S.KaP, 3) Then
					nW = 77
					STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, -1, -1, SoilIndex, StrT, CStr(S.KaP), StrT)
					W(W.GetUpperBound(0)).ValueRec = CStr(Math.Round(RanK_KaT, 3))
				End If

				RanK_KpT = Rankine_Kp(S.FRcv, False)
				RanK_KaT = Rankine_Ka(S.FRcv, False)
				If Not Math.Round(RanK_KpT, 3) = Math.Round(S.KpCV, 3) Then
					nW = 74
					STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, -1, -1, SoilIndex, StrT, CStr(S.KpCV), StrT)
					W(W.GetUpperBound(0)).ValueRec = CStr(Math.Round(RanK_KpT, 3))
				End If
				If Not Math.Round(RanK_KaT, 3) = Math.Round(S.KaCV, 3) Then
					nW = 76
					STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, -1, -1, SoilIndex, StrT, CStr(S.KaCV), StrT)
					W(W.GetUpperBound(0)).ValueRec = CStr(Math.Round(RanK_KaT, 3))
				End If
			End If
		End If
	End Sub


	''' <summary>
	''' For each stage, measures the height spread among the wall top and the two ground levels
	''' beside the wall: the last point of the left surface and the first point of the right
	''' surface. Template 25 is added when CompareToValue accepts that height and no support
	''' touching the wall is active in the stage. Example: left ground 10, right ground 4 and wall
	''' top 10 give dEx = 6. The same is done for the right wall when the section has one.
	''' </summary>
	Public Sub Warnings_Cantilever(ByRef DS As DesignSection, ByRef W() As Warning, ByRef STW() As Warning, ByRef DS_Index As Integer)
		Dim MyS As Integer, nW As Integer, i As Integer, n As Integer
		Dim MaxG As Double, MinG As Double, dEx As Double
		Dim B As Boolean
		Dim CurrentValue As Double

		Try
			n = DS.Supports.GetUpperBound(0)
		Catch ex As Exception
			n = -1
		End Try

		Try
			For MyS = 0 To DS.Stages.GetUpperBound(0)
				i = DS.Stages(MyS).SurfaceL.GetUpperBound(0)
				MaxG = Math.Max(DS.Stages(MyS).SurfaceL(i).Y, DS.Stages(MyS).SurfaceR(0).Y)
				MaxG = Math.Max(MaxG, DS.MyWall(0).Top)
				MinG = Math.Min(DS.Stages(MyS).SurfaceL(i).Y, DS.Stages(MyS).SurfaceR(0).Y)
				MinG = Math.Min(MinG, DS.MyWall(0).Top)

				dEx = MaxG - MinG
				dEx = Math.Max(dEx, 0)
				B = False
				If n >= 0 Then
					For nW = 0 To n
						' A support counts for the first wall when either of its ends is attached
						' to wall 0. Finding an active one jumps past the warning for this wall.
						' Otherwise B is reassigned by the comparison, so the search result only
						' matters through that jump.
						If DS.Supports(nW).WallIndex = 0 Or DS.Supports(nW).WallIndexEnd = 0 Then
							If DS.Supports(nW).IsActive(MyS) Then
								B = True
								GoTo EndLoop0
							End If
						End If
					Next
				Else
					B = False
				End If

				CurrentValue = (dEx)
				nW = 25 'Excavation
				B = STW(nW).CompareToValue(STW(nW), CurrentValue)
				If B Then
					' The warning stores WLindex 0, and the stage number in both StageNo and
					' Index.
					STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, 0, MyS, MyS, "", CurrentValue, " (1st wall)")
				End If
EndLoop0:
				If DS.UseRightWall Then
					MaxG = Math.Max(DS.StagesR(MyS).SurfaceL(i).Y, DS.StagesR(MyS).SurfaceR(0).Y)
					MaxG = Math.Max(MaxG, DS.MyWall(1).Top)
					MinG = Math.Min(DS.StagesR(MyS).SurfaceL(i).Y, DS.StagesR(MyS).SurfaceR(0).Y)
					MinG = Math.Min(MinG, DS.MyWall(1).Top)
					dEx = MaxG - MinG
					dEx = Math.Max(dEx, 0)
					B = False
					If n >= 0 Then
						For nW = 0 To n
							If DS.Supports(nW).WallIndex = 1 Or DS.Supports(nW).WallIndexEnd = 1 Then
								If DS.Supports(nW).IsActive(MyS) Then
									B = True
									GoTo EndLoop1
								End If
							End If
						Next
					Else
						B = False
					End If


					CurrentValue = (dEx)
					nW = 25 'Excavation
					B = STW(MyS).CompareToValue(STW(nW), CurrentValue)

					If B Then
						STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, 1, MyS, MyS, " (Right Wall)", CurrentValue, " (2nd wall)")
					End If
EndLoop1:
				End If
			Next
		Catch ex As Exception
		End Try

	End Sub

	''' <summary>
	''' Checks each wall's friction input. DFrictionType 1 tests DFRP against template 17, and type
	''' 2 tests DFR against template 18; zero values are skipped. If a wall was flagged, one more
	''' warning of the same template is added for each stage that uses passive wall friction, tagged
	''' with that stage. The right wall is handled the same way with its own flag when the section
	''' uses one.
	''' </summary>
	Public Sub Warnings_WallFriction(ByRef DS As DesignSection, ByRef W() As Warning, ByRef STW() As Warning, ByRef DS_Index As Integer)
		Dim CutWarningNo As Integer, HasToCut As Boolean = False, HasToCutRight As Boolean = False, CurrentValue As Double
		Dim i As Integer
		Dim B As Boolean
		Select Case DS.MyWall(0).DFrictionType
			Case 0
				'do nothing
			Case 1 'Wall friction
				If Not DS.MyWall(0).DFRP = 0 Then
					CurrentValue = DS.MyWall(0).DFRP
					i = 17
					B = STW(i).CompareToValue(STW(i), CurrentValue)
					If B Then
						CutWarningNo = i
						' FollowAction cases 17 and 18 write the recommended angle into
						' DS.MyWall(W.WLindex), so the wall number passed as nWall is what places
						' the change.
						STW(i).AddFromStandardWarning(W, STW(i), DS_Index, 0, -1, 0, " (1st Wall)", CStr(CurrentValue), " (1st Wall)")
						HasToCut = True
					End If
				End If
			Case 2 'Soil friction
				If Not DS.MyWall(0).DFR = 0 Then
					CurrentValue = DS.MyWall(0).DFR
					i = 18
					B = STW(i).CompareToValue(STW(i), CurrentValue)
					If B Then
						CutWarningNo = 18
						STW(i).AddFromStandardWarning(W, STW(i), DS_Index, 0, -1, 0, " (Left Wall)", CStr(CurrentValue), " (1st Wall)")
						HasToCut = True
					End If
				End If
		End Select
		' Per-stage entries follow only when the wall-level check fired, and CurrentValue still
		' holds that wall's friction value.
		For i = 0 To DS.Stages.GetUpperBound(0)
			If DS.Stages(i).UseWallFRP And HasToCut Then
				STW(CutWarningNo).AddFromStandardWarning(W, STW(CutWarningNo), DS_Index, 0, i, i, " (Passive Wall Friction Left Wall)", CurrentValue, " (1st Wall)")
			End If
		Next
		If DS.UseRightWall Then
			Select Case DS.MyWall(1).DFrictionType
				Case 0
					'do nothing
				Case 1 'Wall friction
					If Not DS.MyWall(1).DFRP = 0 Then
						CurrentValue = DS.MyWall(1).DFRP
						i = 17
						B = STW(i).CompareToValue(STW(i), CurrentValue)
						If B Then
							STW(i).AddFromStandardWarning(W, STW(i), DS_Index, 1, -1, 1, " (Right Wall)", CStr(CurrentValue), " (Right Wall)")
							HasToCutRight = True
							CutWarningNo = i
						End If
					End If
				Case 2 'Soil friction
					If Not DS.MyWall(1).DFR = 0 Then
						CurrentValue = DS.MyWall(1).DFR
						i = 18
						B = STW(i).CompareToValue(STW(i), CurrentValue)
						If B Then
							CutWarningNo = 18
							STW(i).AddFromStandardWarning(W, STW(i), DS_Index, 1, -1, 1, " (Right Wall)", CStr(CurrentValue), " (Right Wall)")
							HasToCutRight = True
						End If
					End If
			End Select
			For i = 0 To DS.Stages.GetUpperBound(0)
				If DS.StagesR(i).UseWallFRP And HasToCutRight Then
					STW(CutWarningNo).AddFromStandardWarning(W, STW(CutWarningNo), DS_Index, 1, i, i, " (Passive Wall Friction Right Wall)", CStr(CurrentValue), " (Right Wall)")
				End If
			Next
		End If
	End Sub



	''' <summary>
	''' Checks one stage's classical earth-pressure settings for wall Windex. Exactly one
	''' driving-pressure branch applies: trapezoid, FHWA, Ko, custom, or the plain Ka case, where
	''' template 60 depends on the support search. The below-subgrade flag and the resisting-side
	''' options are then checked on their own. Each warning stores Windex, the stage in both StageNo
	''' and Index, and the label wN. FollowAction cases 53 to 64 write back the matching stage
	''' field.
	''' </summary>
	Public Sub Warnings_ClassicalAssumptions(ByRef MyN As Integer, ByRef ST As Stage, ByRef W() As Warning, ByRef STW() As Warning, ByRef DS_Index As Integer, ByRef Windex As Integer, ByRef DS As DesignSection)
		Dim i As Integer
		Dim B As Boolean
		Dim wN As String
		Dim CurrentValue As Double
		Dim n As Integer, nW As Integer
		If nWINDEX = 0 Then
			wN = " (left wall)"
		ElseIf nWINDEX = 1 Then
			wN = " (right wall)"
		ElseIf nWINDEX < 0 Then
			wN = " (both walls)"
		End If

		If ST.Drive_KaTrapezoid Then
			i = 53 'WarningDriveMultKa
			CurrentValue = ST.Drive_Ka_Mult
			B = STW(i).CompareToValue(STW(i), CurrentValue)
			If B Then
				STW(i).AddFromStandardWarning(W, STW(i), DS_Index, Windex, MyN, MyN, wN, CurrentValue, wN)
			End If
			i = 54 'WarningDriveMultKa
			CurrentValue = ST.Drive_Ka_Mult
			B = STW(i).CompareToValue(STW(i), CurrentValue)
			If B Then
				STW(i).AddFromStandardWarning(W, STW(i), DS_Index, Windex, MyN, MyN, wN, CurrentValue, wN)
			End If
			i = 55 'WarningDriveKahtri
			CurrentValue = ST.Drive_Ka_Htri
			B = STW(i).CompareToValue(STW(i), CurrentValue)
			If B Then
				STW(i).AddFromStandardWarning(W, STW(i), DS_Index, Windex, MyN, MyN, wN, CurrentValue, wN)
			End If
			i = 56 'WarningDriveKahtri
			CurrentValue = ST.Drive_Ka_HtriBot
			B = STW(i).CompareToValue(STW(i), CurrentValue)
			If B Then
				STW(i).AddFromStandardWarning(W, STW(i), DS_Index, Windex, MyN, MyN, wN, CurrentValue, wN)
			End If
			i = 59 'WarningPassiveKatri
			CurrentValue = ST.Drive_Ka_HtriBot
			B = STW(i).CompareToValue(STW(i), CurrentValue)
			If B Then
				STW(i).AddFromStandardWarning(W, STW(i), DS_Index, Windex, MyN, MyN, wN, CurrentValue, wN)
			End If
		Else
			If ST.Drive_FHWA Then
				i = 57 'WarningDriveMultKa
				CurrentValue = ST.Drive_Ka_Mult
				B = STW(i).CompareToValue(STW(i), CurrentValue)
				If B Then
					STW(i).AddFromStandardWarning(W, STW(i), DS_Index, Windex, MyN, MyN, wN, CurrentValue, wN)
				End If
				i = 58 'WarningDriveMultKa
				CurrentValue = ST.Drive_Ka_Mult
				B = STW(i).CompareToValue(STW(i), CurrentValue)
				If B Then
					STW(i).AddFromStandardWarning(W, STW(i), DS_Index, Windex, MyN, MyN, wN, CurrentValue, wN)
				End If
				' Without the 50 percent stiffness limit, template 59 is added with no comparison
				' and a Value of 0.
				If Not ST.Use50PerCentLimitStiffProfiles Then
					CurrentValue = 0
					i = 59 'WarningPassiveKatri
					STW(i).AddFromStandardWarning(W, STW(i), DS_Index, Windex, MyN, MyN, wN, CurrentValue, wN)
				End If
			Else
				If ST.Drive_Ko Then
					i = 61 'WarningDriveKo
					' Templates 61 and 62 are added whenever their flags are set, with descriptive
					' text instead of a number as Value.
					STW(i).AddFromStandardWarning(W, STW(i), DS_Index, Windex, MyN, MyN, wN, "Ko", wN)
				Else
					If ST.Drive_Custom Then

					Else
						Try
							n = DS.Supports.GetUpperBound(0)
						Catch ex As Exception
							n = -1
						End Try
						If n >= 0 Then
							For nW = 0 To n
								If DS.Supports(nW).WallIndex = 0 Or DS.Supports(nW).WallIndexEnd = 0 Then
									If DS.Supports(nW).IsActive(i) Then
										B = True
										Exit For
									End If
								End If
							Next
						Else
							B = False
						End If
						If B Then
							i = 60 'WarningDriveSimplifOrNotskew
							STW(i).AddFromStandardWarning(W, STW(i), DS_Index, Windex, MyN, MyN, wN, "Ka", wN)
						Else

						End If
					End If
				End If
			End If
		End If
		If ST.Drive_Zero_BelowSubgrade Then
			i = 62 'WarningPassiveKoCustom
			STW(i).AddFromStandardWarning(W, STW(i), DS_Index, Windex, MyN, MyN, wN, "Potentially Unsafe", wN)
		End If
		If ST.Resist_Ko_Custom Then
			i = 63 'WarningPassiveKoCustom
			CurrentValue = ST.Resist_Ko_M
			B = STW(i).CompareToValue(STW(i), CurrentValue)
			If B Then
				STW(i).AddFromStandardWarning(W, STW(i), DS_Index, Windex, MyN, MyN, wN, CurrentValue, wN)
			End If
		Else
			If ST.Resist_KpMult Then
				i = 64 'WarningPassiveKpCustom
				CurrentValue = ST.Resist_KpDIV
				B = STW(i).CompareToValue(STW(i), CurrentValue)
				If B Then
					STW(i).AddFromStandardWarning(W, STW(i), DS_Index, Windex, MyN, MyN, wN, CurrentValue, wN)
				End If
			Else
			End If
		End If
	End Sub

	''' <summary>
	''' Only for stages whose groundwater mode is 1, compares the absolute difference between that
	''' stage's two water elevations, Z and Zexc, with template 65. Example: Z = 5 and Zexc = 2 give
	''' 3. FollowAction case 65 changes the mode, which takes the stage out of this check.
	''' </summary>
	Public Sub Warnings_WaterChecks(ByRef MyN As Integer, ByRef GWT As GroundWater, ByRef W() As Warning, ByRef STW() As Warning, ByRef DS_Index As Integer, ByRef Windex As Integer)
		Dim i As Integer
		Dim B As Boolean
		Dim CurrentValue As Double
		Dim wN As String
		If GWT.Mode(MyN) = 1 Then
			If nWINDEX = 0 Then
				wN = " (left wall)"
			ElseIf nWINDEX = 1 Then
				wN = " (right wall)"
			ElseIf nWINDEX < 0 Then
				wN = " (both walls)"
			End If

			CurrentValue = Math.Abs(GWT.Z(MyN) - GWT.Zexc(MyN))
			i = 65
			B = STW(i).CompareToValue(STW(i), CurrentValue)
			If B Then
				STW(i).AddFromStandardWarning(W, STW(i), DS_Index, Windex, MyN, MyN, wN, CurrentValue, wN)
			End If
		Else
			'Do Nothing;
		End If
	End Sub

#End Region

	'Checks for warnings based on program've selected for calculations
	'Mostly important for automatic standardized changes
	Public Sub Warnings_MeshDensity_Nodes(ByRef DS As DesignSection, ByRef W() As Warning, ByRef STW() As Warning, ByRef DS_Index As Integer)
		' With the classical method, each wall's node count Nd is tested against templates 69 and
		' 70. With springs, the node count implied by the mesh size (L / PARATIE_Mesh, rounded) is
		' tested against templates 71 and 72, recorded either for the first wall alone or for both
		' walls. Example: L = 12 and PARATIE_Mesh = 0.5 give 24 nodes. FollowAction cases 69 to 73
		' set Nd from ValueRec, and cases 71 to 73 also recompute DELTA and PARATIE_Mesh.
		Dim B As Boolean
		Dim CurrentValue As Double
		Dim i As Integer
		'Check mesh density
		If DS.Stages(0).UseConventional Then 'check number of points
			CurrentValue = DS.MyWall(0).Nd
			i = 69 'ndSmall
			B = STW(i).CompareToValue(STW(i), CurrentValue)
			If B Then
				' False converts to 0 for both the wall and the Index argument.
				STW(i).AddFromStandardWarning(W, STW(i), DS_Index, False, -1, 0, " (1st Wall)", CurrentValue, " (1st Wall)")
			End If
			CurrentValue = DS.MyWall(0).Nd
			i = 70 'Nd!=Nu
			B = STW(i).CompareToValue(STW(i), CurrentValue)
			If B Then
				STW(i).AddFromStandardWarning(W, STW(i), DS_Index, 0, -1, False, " (1st Wall)", CurrentValue, "(1st Wall)")
			End If
			If DS.UseRightWall Then
				CurrentValue = DS.MyWall(1).Nd
				i = 69 'nd big
				B = STW(i).CompareToValue(STW(i), CurrentValue)
				If B Then
					STW(i).AddFromStandardWarning(W, STW(i), DS_Index, 1, -1, 0, " (Right Wall)", CurrentValue, " (Right Wall)")
				End If

				CurrentValue = DS.MyWall(1).Nd
				i = 70 'Nd!=Nu
				B = STW(i).CompareToValue(STW(i), CurrentValue)
				If B Then
					STW(i).AddFromStandardWarning(W, STW(i), DS_Index, 1, -1, 0, " (Right Wall)", CurrentValue, " (Right Wall)")
				End If
			End If
		End If

		If DS.Stages(0).UseSprings Then 'assign standard value to DELTA
			CurrentValue = Math.Round(DS.MyWall(0).L / DS.PARATIE_Mesh, 0)
			If Not DS.UseRightWall Then
				i = 71 'NdbigMultU
				B = STW(i).CompareToValue(STW(i), CurrentValue)
				If B Then
					STW(i).AddFromStandardWarning(W, STW(i), DS_Index, False, -1, 0, " (1st Wall)", CurrentValue, " (1st Wall)")
				End If
				i = 72 'NdbigMultU
				B = STW(i).CompareToValue(STW(i), CurrentValue)
				If B Then
					STW(i).AddFromStandardWarning(W, STW(i), DS_Index, 0, -1, 0, " (1st Wall)", CurrentValue, " (1st Wall)")
				End If
			Else
				i = 71 'NdSmall
				B = STW(i).CompareToValue(STW(i), CurrentValue)
				If B Then
					' Both-walls entries store -1 as WLindex; True converts to -1 as well.
					' FollowAction reads -1 as both walls and takes wall 0's length through
					' Math.Max.
					STW(i).AddFromStandardWarning(W, STW(i), DS_Index, -1, -1, 0, " (Both Walls)", CurrentValue, " (Both Walls)")
				End If
				i = 72 'NdBIG
				B = STW(i).CompareToValue(STW(i), CurrentValue)
				If B Then
					STW(i).AddFromStandardWarning(W, STW(i), DS_Index, True, -1, 0, " (Both Wall)", CurrentValue, " (Both Walls)")
				End If

			End If
		End If

	End Sub

	''' <summary>
	''' For each stage with settlement calculation, adds template 66 when Clough factors are off.
	''' When the excavation height dEx is positive, it also probes the soil at 16 levels below the
	''' lower ground line at the wall, down to 1.5 times dEx. If no probe finds clay and the section
	''' does not use the slope FS for Clough, template 67 is added. Example: dEx = 6 gives dy = 0.6,
	''' probing from MinG down to MinG - 9. The right wall repeats this with StagesR and MyWall(1).
	''' </summary>
	Public Sub Warnings_Settlement(ByRef DS As DesignSection, ByRef W() As Warning, ByRef STW() As Warning, ByRef DS_Index As Integer, ByRef MyB As Boring)
		'Check if settlement is calculated but not set to Clough calculations yet
		'no clay layer behinf the wall Clough not used
		Dim NoClayFound As Boolean
		Dim CurrentValue As Double
		Dim B As Boolean
		Dim i As Integer, ii As Integer, j As Integer, nW As Integer, n As Integer, MyS As Integer, MyM As Integer
		Dim MaxG As Double
		Dim MinG As Double
		Dim dEx As Double
		Dim dy As Double
		Dim IP As MOD_SoilCodes.General_SoilCode = Nothing
		Dim MySoilp0 As Soil

		Dim minIp As Double


		Try
			n = DS.Supports.GetUpperBound(0)
		Catch ex As Exception
			n = -1
		End Try
		' IP is built from the first user soil code with every factor set to 1, and is passed to
		' SoilAt_XYZ for the probes.
		ReDim IP.S(0)
		IP.S(0) = MOD_SoilCodes.UserSoilCodes(0).S(0)
		IP.S(0).F_ANCH_P = 1
		IP.S(0).F_ANCH_T = 1
		IP.S(0).F_C = 1
		IP.S(0).F_EQ = 1
		IP.S(0).F_Fr = 1
		IP.S(0).F_LP = 1
		IP.S(0).F_LV = 1
		IP.S(0).F_Su = 1
		IP.S(0).F_Wall = 1
		IP.S(0).F_gDSTAB = 1
		IP.S(0).F_gSTAB = 1
		IP.S(0).F_RES = 1
		Try


			For MyS = 0 To DS.Stages.GetUpperBound(0)
				i = DS.Stages(MyS).SurfaceL.GetUpperBound(0)
				MaxG = Math.Max(DS.Stages(MyS).SurfaceL(i).Y, DS.Stages(MyS).SurfaceR(0).Y)
				MaxG = Math.Max(MaxG, DS.MyWall(0).Top)
				MinG = Math.Min(DS.Stages(MyS).SurfaceL(i).Y, DS.Stages(MyS).SurfaceR(0).Y)
				MinG = Math.Min(MinG, DS.MyWall(0).Top)

				dEx = MaxG - MinG
				dEx = Math.Max(dEx, 0)
				minIp = MinG - dEx * 1.5

				If DS.Stages(MyS).SETTL_Calc Then
					If DS.Stages(MyS).Clough_Factors = False Then
						nW = 66 'ButNoClouphFactorsForSettelement
						STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, False, MyS, MyS, " (1st wall)", "Clouph Factors for stage settlements not used", "( 1st Wall)")
					End If
					If dEx > 0 Then 'Risc of basal heave
						dy = dEx * 1.5 / 15
						For MyM = 0 To 15
							MySoilp0 = SoilAt_XYZ(MyS, DS.MyWall(0).X, MinG - dy * MyM, DS.Stages(MyS), MyB, DS.MyWall(0), Soils, IP, False, DS, DS.UseCustomLineMode, False, False)
							If MySoilp0.IsClay Then
								' Finding clay ends the first wall's search early. EndLoop sits
								' before the right-wall part, so the right wall is still checked.
								GoTo EndLoop
							End If
						Next
						If DS.UseSlopeFSforClough = False Then
							nW = 67 'NoClayBehindWallNoCloughFS
							STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, False, MyS, MyS, "(1st wall)", "Basal stability used for settlements but no clay layer can be found in influence depth.", "( 1st wall)")
						End If
					End If
				End If
EndLoop:
				If DS.UseRightWall Then
					MaxG = Math.Max(DS.StagesR(MyS).SurfaceL(i).Y, DS.StagesR(MyS).SurfaceR(0).Y)
					MaxG = Math.Max(MaxG, DS.MyWall(1).Top)
					MinG = Math.Min(DS.StagesR(MyS).SurfaceL(i).Y, DS.StagesR(MyS).SurfaceR(0).Y)
					MinG = Math.Min(MinG, DS.MyWall(1).Top)
					dEx = MaxG - MinG
					dEx = Math.Max(dEx, 0)
					minIp = MinG - dEx * 1.5

					If DS.StagesR(MyS).SETTL_Calc Then
						If DS.StagesR(MyS).Clough_Factors = False Then
							nW = 66 'ButNoClouphFactorsForSettelement
							STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, 1, MyS, MyS, " (Right Wall)", "Clouph Factors for stage settlements not used", " (Right Wall)")
						End If
						If dEx > 0 Then 'Risc of basal heave
							dy = dEx * 1.5 / 15
							For MyM = 0 To 15
								MySoilp0 = SoilAt_XYZ(MyS, DS.MyWall(1).X, MinG - dy * MyM, DS.StagesR(MyS), MyB, DS.MyWall(1), Soils, IP, False, DS, DS.UseCustomLineMode, False, False)
								If MySoilp0.IsClay Then
									GoTo EndLoop1
								End If
							Next
							If DS.UseSlopeFSforClough = False Then
								nW = 67 'NoClayBehindWallNoCloughFS
								STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, False, MyS, MyS, "(Right wall)", "Basal stability used for settlements but no clay layer can be found in influence depth.", " (Right Wall)")
							End If
						End If
					End If
EndLoop1:
				End If
			Next
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' If any stage uses a soil code or multiple codes, the service checks on FSgeo and AllSTR are
	''' turned off for every tieback. Each support of Type 0 whose end is not attached to a wall
	''' (WallIndexEnd below 0) is then checked through Warnings_TiebackSection. The check uses its
	''' tieback section TB(Support.Index) and its permanence flag.
	''' </summary>
	Public Sub Warnings_TiebackSections(ByRef DS As DesignSection, ByRef TB() As Tieback, ByRef W() As Warning, ByRef STW() As Warning, ByRef DS_Index As Integer)
		Dim i As Integer
		Dim IsPermanentB As Boolean
		Dim CheckServiceAnalysisOptionsB As Boolean = False
		Dim ChechServiceStiff As Boolean = True
		Try
			For i = 0 To DS.Stages.GetUpperBound(0)
				'this condition may have to become an OR at some point
				If DS.Stages(i).SoilCode_Use Or DS.Stages(i).UseMultipleCodes Then
					ChechServiceStiff = False
					Exit For
				End If
			Next
			For i = 0 To DS.Supports.GetUpperBound(0)
				If DS.Supports(i).Type = 0 Then 'Tiebacks only
					If DS.Supports(i).WallIndexEnd < 0 Then 'only free support
						Warnings_TiebackSection(TB(DS.Supports(i).Index), W, STW, DS_Index, DS.Supports(i).Index, DS.Supports(i).WallIndex, -1, ChechServiceStiff, DS.Supports(i).IsPermanent)
					End If
				End If
			Next
		Catch ex As Exception
		End Try

	End Sub

	''' <summary>
	''' Tests the tieback's Dfix against templates 78 and 79. When service checks are on, it also
	''' tests FSgeo and AllSTR against the temporary pair 80 and 82, or the permanent pair 81 and
	''' 83. TB_Index goes into Index, which FollowAction cases 78 to 83 use to reach TB(W.Index).
	''' </summary>
	Public Sub Warnings_TiebackSection(ByRef TB As Tieback, ByRef W() As Warning, ByRef STW() As Warning, ByRef DS_Index As Integer, ByRef TB_Index As Integer, ByRef Windex As Integer, ByRef iST As Integer, ByRef CheckServiceAnalysisOptionsB As Boolean, ByRef IsPermanentB As Boolean)
		Dim i As Integer
		Dim k As Integer
		Dim B As Boolean
		Dim CurrentValue As Double
		k = 78 'DminNegative
		CurrentValue = TB.Dfix
		B = STW(k).CompareToValue(STW(k), CurrentValue)
		If B Then
			STW(k).AddFromStandardWarning(W, STW(k), DS_Index, Windex, iST, TB_Index, "", CurrentValue, "")
		End If
		i = 79 'BigDist
		CurrentValue = TB.Dfix
		B = STW(i).CompareToValue(STW(i), CurrentValue)
		If B Then
			STW(i).AddFromStandardWarning(W, STW(i), DS_Index, Windex, iST, TB_Index, "", CurrentValue, "")
		End If
		'Check that FSgeo is big enough to perform  factor of safety analysis
		If CheckServiceAnalysisOptionsB Then
			If Not IsPermanentB Then
				k = 80 'FSgeoTooSmall_Temp
				CurrentValue = TB.FSgeo
				B = STW(k).CompareToValue(STW(k), CurrentValue)
				If B Then
					STW(k).AddFromStandardWarning(W, STW(k), DS_Index, Windex, iST, TB_Index, "", CurrentValue, "")
				End If

				k = 82 'AllStrTooSmall_ModalOnly
				CurrentValue = TB.AllSTR
				B = STW(k).CompareToValue(STW(k), CurrentValue)
				If B Then
					STW(k).AddFromStandardWarning(W, STW(k), DS_Index, Windex, iST, TB_Index, "", CurrentValue, "")
				End If
			Else
				k = 81 'FSgeoTooSmall_Perm
				CurrentValue = TB.FSgeo
				B = STW(k).CompareToValue(STW(k), CurrentValue)
				If B Then
					STW(k).AddFromStandardWarning(W, STW(k), DS_Index, Windex, iST, TB_Index, "", CurrentValue, "")
				End If

				k = 83 'AllStrTooSmall_ModalLongTerm
				CurrentValue = TB.AllSTR
				B = STW(k).CompareToValue(STW(k), CurrentValue)
				If B Then
					STW(k).AddFromStandardWarning(W, STW(k), DS_Index, Windex, iST, TB_Index, "", CurrentValue, "")
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' MinLengthTiebackSupports fills LfreeMinArr with a minimum free length per support, in
	''' DS.Supports order. A support with a positive minimum and a shorter Lfree gets template 84,
	''' with its elevation appended, Index set to its position, and ValueRec replaced by the
	''' minimum. If the array is never filled, the second Try ends without adding anything. Example:
	''' Lfree 6 against a minimum of 7.5 adds a warning with Value "6" and ValueRec "7.5".
	''' </summary>
	Public Sub Warnings_TiebackSupportsLfree(ByRef DS As DesignSection, ByRef DS_Index As Integer, ByRef W() As Warning, ByRef STW() As Warning, ByRef SL() As Soil, ByRef MyB As Boring)
		Dim LfreeMinArr() As Double
		Dim i, j, nU As Integer
		Dim CurrentValue As Double
		Dim Recommend As String
		Try
			MinLengthTiebackSupports(DS, SL, MyB, LfreeMinArr, DS.UseCustomLineMode)
		Catch ex As Exception
		End Try


		Try
			j = LfreeMinArr.GetUpperBound(0)
			For i = 0 To j
				If LfreeMinArr(i) > 0 Then
					' The index i of LfreeMinArr is used directly as a position in DS.Supports, so
					' both must follow the same order.
					If DS.Supports(i).Lfree < LfreeMinArr(i) Then
						nU = 84
						CurrentValue = Math.Round(DS.Supports(i).Lfree, 3)
						' UnitL is appended so the elevation in the text carries the project's
						' length unit.
						Recommend = ". Support at El. " & Math.Round(DS.Supports(i).Z, 3) & " " & MODprojectInfo.GeneralInfo.UnitL
						STW(nU).AddFromStandardWarning(W, STW(nU), DS_Index, DS.Supports(i).WallIndex, -1, i, Recommend, CurrentValue, Recommend)
						' The new entry is the last one, and its ValueRec is overwritten with the
						' minimum so that FollowAction case 84 writes that length into the
						' support.
						W(W.GetUpperBound(0)).ValueRec = LfreeMinArr(i)
					End If
				End If
			Next
		Catch ex As Exception
		End Try

	End Sub

#Region "Toggles"

	''' <summary>
	''' Adds one top node per design section and one child per warning, labelled with the warning's
	''' position j, so a selected child maps back to DS(i).MyWarnings(j). The icon is chosen from
	''' IsResolved first and Vital second. Top nodes are addressed as e.Nodes(i), which is the node
	''' just added only when the tree starts empty.
	''' </summary>
	Public Sub WarningsToTreeView(ByRef DS() As DesignSection, ByRef e As TreeView)
		Dim i As Integer, j As Integer
		Dim k As Integer
		Dim S As String
		Try
			For i = 0 To DS.GetUpperBound(0)
				e.Nodes.Add("DS: " & DesignSections(i).Name)
				e.Nodes(i).ImageIndex = 0
				e.Nodes(i).SelectedImageIndex = 0
				Try
					k = DS(i).MyWarnings.GetUpperBound(0)
				Catch ex As Exception
					k = -1
				End Try
				If k >= 0 Then
					For j = 0 To k
						S = j & ": " & DS(i).MyWarnings(j).Subject
						' Warnings with StageNo -1 get no stage suffix.
						If Not DS(i).MyWarnings(j).StageNo < 0 Then S = j & ": " & DS(i).MyWarnings(j).Subject & ", Stage: " & DS(i).MyWarnings(j).StageNo
						e.Nodes(i).Nodes.Add(S)
						If Not DS(i).MyWarnings(j).IsResolved Then
							If DS(i).MyWarnings(j).Vital Then
								e.Nodes(i).Nodes(j).ImageIndex = 1 'ICRedError24
								e.Nodes(i).Nodes(j).SelectedImageIndex = 1 'ICRedError24
							Else
								e.Nodes(i).Nodes(j).ImageIndex = 3 'ICHelp24
								e.Nodes(i).Nodes(j).SelectedImageIndex = 3 'ICHelp24
							End If
						Else
							e.Nodes(i).Nodes(j).ImageIndex = 2 'ICCorrect24
							e.Nodes(i).Nodes(j).SelectedImageIndex = 2 'ICCorrect24
						End If
					Next
				End If
			Next

		Catch ex As Exception
		End Try
	End Sub

#End Region

#Region "Post Analysis Warning Checks"

	''' <summary>
	''' Runs the post-analysis checks on computed results and appends to W. It covers wall and wall
	''' element capacities and reinforcement, classical toe factors of safety, support forces,
	''' seepage FS, wall displacements, basal stability and slope stability. Each call has its own
	''' Try, so a failing check does not stop the others, and right-wall checks run only when the
	''' section uses a right wall.
	''' </summary>
	Public Sub PerformPostAnalysisWarningChecks(ByRef DS As DesignSection, ByRef W() As Warning, ByRef STW() As Warning, ByRef DS_Index As Integer)
		Dim i As Integer
		Try
			Warnings_WallCapacity(DS.MyWall(0), DS_Index, 0, W, STW)
		Catch ex As Exception

		End Try
		If DS.UseRightWall Then
			Try
				Warnings_WallCapacity(DS.MyWall(1), DS_Index, 1, W, STW)
			Catch ex As Exception

			End Try
		End If

		Try
			For i = 0 To DS.WallElements.GetUpperBound(0)
				Warnings_WallElementCapacity(DS.WallElements(i), DS_Index, DS.WallElements(i).WallIndex, W, STW, i)
				Warnings_WallElementReinforcement(DS.WallElements(i), W, STW, DS_Index, DS.WallElements(i).WallIndex, ModMain.WallSections, i)
			Next
		Catch ex As Exception
		End Try

		If DS.Stages(0).UseConventional Then 'check toe FS calculated in classical calcs
			Try
				Warnings_WallToeFS_Classical(DS.Stages, W, STW, DS_Index, 0)
			Catch ex As Exception
			End Try
			Try
				If DS.UseRightWall Then
					Warnings_WallToeFS_Classical(DS.StagesR, W, STW, DS_Index, 1)
				End If
			Catch ex As Exception
			End Try
		End If

		Try
			Warnings_SupportResults(DS, DS_Index, W, STW) 'if support is calculated and has stress over bearing/pul flag
		Catch ex As Exception

		End Try

		Try
			Warnings_GroundWaterFlow(DS, DS_Index, W, STW)
		Catch ex As Exception

		End Try


		Try
			Dim nBuild As Boolean
			Try
				' Any building or footing switches the displacement check from template 23 to 24.
				' Empty or missing arrays leave nBuild False.
				If Buildings.GetUpperBound(0) >= 0 Then nBuild = True
				If Footings.GetUpperBound(0) >= 0 Then nBuild = True
			Catch ex As Exception
				nBuild = False
			End Try
			Warnings_WallDisplacement(DS.MyWall(0), W, STW, DS_Index, 0, nBuild)
			If DS.UseRightWall Then
				Warnings_WallDisplacement(DS.MyWall(1), W, STW, DS_Index, 1, nBuild)
			End If
		Catch ex As Exception
		End Try

		Try
			Warnings_BasalStability(DS, DS_Index, W, STW)
		Catch ex As Exception
		End Try
		Try
			For i = 0 To DS.MyWall.GetUpperBound(0)
				Warnings_WallReinforcement(DS.MyWall(i), W, STW, DS_Index, i)
			Next
		Catch ex As Exception
		End Try

		Try
			Warnings_SlopeStability(DS, DS_Index, 0, W, STW)
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' For each active stage i, scans every node j. For bending it computes the moment divided by
	''' the capacity on the side it loads (MultR for negative moment, MultL for positive); shear is
	''' done the same way for VI and VJ. It keeps the largest ratio per sign and the force where it
	''' occurs, and adds templates 0 to 3 when a ratio exceeds 1, storing the force as Value. A zero
	''' or missing capacity gives a ratio of 1000, so such nodes always produce a warning. Example:
	''' M = -120 with MultR = 100 gives 1.2, so template 1 is added with Value "120".
	''' </summary>
	Public Sub Warnings_WallCapacity(ByRef MyW As Wall, ByRef DS_Index As Integer, ByRef Windex As Integer, ByRef W() As Warning, ByRef STW() As Warning)
		Dim i As Integer
		Dim j As Integer
		Dim c As Integer
		Dim SagP As Double
		Dim SagN As Double
		Dim tagP As Double
		Dim tagN As Double
		Dim x As Double
		Dim VagP As Double
		Dim VagN As Double

		Dim SP As Double
		Dim SN As Double
		Dim stP As Double
		Dim stN As Double
		Dim vP As Double
		Dim vN As Double

		Dim Daf As Double
		Try
			Dim n As Integer
			Dim LeftSurcharge As Double
			' Top minus length, the elevation of the wall toe.
			LeftSurcharge = MyW.Top - MyW.L
			For i = 0 To MyW.M.GetUpperBound(1)
				SagP = 0
				SagN = 0
				tagP = 0
				tagN = 0
				SP = 0
				SN = 0
				stP = 0
				stN = 0

				If Not MyW.IsActive(i) Then Continue For
				For j = 0 To MyW.M.GetUpperBound(0)
					x = 0
					If MyW.EL(i) > MyW.Top Then
						Continue For
					End If
					If LeftSurcharge > MyW.EL(i) Then Continue For
					Try
						If MyW.M(j, i) < 0 Then
							n = 1
							If MyW.MultR(j, i) > 0 Then
								x = Math.Abs(MyW.M(j, i) / MyW.MultR(j, i))
							Else
								x = 1000
							End If

							If SagP < x Then
								SagP = Math.Max(SagP, x)
								stP = Math.Abs(MyW.M(j, i))
							End If

						ElseIf MyW.M(j, i) > 0 Then
							n = -1
							If MyW.MultL(j, i) > 0 Then
								x = Math.Abs(MyW.M(j, i) / MyW.MultL(j, i))
							Else
								x = 1000
							End If

							If SagN < x Then
								SagN = Math.Max(SagN, x)
								stN = Math.Abs(MyW.M(j, i))
							End If

						End If
					Catch ex As Exception
					End Try
					Try
						If MyW.VI(j, i) > 0 Then
							n = 1
							If MyW.VultR(j, i) > 0 Then
								x = Math.Abs(MyW.VI(j, i) / MyW.VultR(j, i))
							Else
								x = 1000
							End If

							If tagP < x Then
								tagP = Math.Max(tagP, x)
								vP = Math.Abs(MyW.VI(j, i))
							End If

						ElseIf MyW.VI(j, i) < 0 Then
							n = -1
							If MyW.VultL(j, i) > 0 Then
								x = Math.Abs(MyW.VI(j, i) / MyW.VultR(j, i))
							Else
								x = 1000
							End If

							If tagN < x Then
								tagN = Math.Max(tagN, x)
								vN = Math.Abs(MyW.VI(j, i))
							End If

						End If


					Catch ex As Exception
					End Try
					x = 0
					Try
						If MyW.VJ(j, i) > 0 Then
							n = 1
							If MyW.VultR(j, i) > 0 Then
								x = Math.Abs(MyW.VJ(j, i) / MyW.VultR(j, i))
							Else
								x = 1000
							End If

							If tagP < x Then
								tagP = Math.Max(tagP, x)
								vP = Math.Abs(MyW.VJ(j, i))
							End If

						ElseIf MyW.VJ(j, i) < 0 Then
							n = -1
							If MyW.VultL(j, i) > 0 Then
								x = Math.Abs(MyW.VJ(j, i) / MyW.VultR(j, i))
							Else
								x = 1000
							End If

							If tagN < x Then
								tagN = Math.Max(tagN, x)
								vN = Math.Abs(MyW.VJ(j, i))
							End If

						End If
					Catch ex As Exception
					End Try
				Next

				'Sagp = s agains pressure
				'tagn= s against underpressure
				If SagN > 1 Then
					c = 0
					' Value is the largest moment at the worst node, rounded to three decimals;
					' the wall index fills WLindex and the stage fills both StageNo and Index.
					STW(c).AddFromStandardWarning(W, STW(c), DS_Index, Windex, i, i, "", CStr(Math.Round(stN, 3)), "")
				End If
				If SagP > 1 Then
					c = 1
					STW(c).AddFromStandardWarning(W, STW(c), DS_Index, Windex, i, i, "", CStr(Math.Round(stP, 3)), "")
				End If

				If tagN > 1 Then
					c = 2
					STW(c).AddFromStandardWarning(W, STW(c), DS_Index, Windex, i, i, "", CStr(Math.Round(vN, 3)), "")
				End If
				If tagP > 1 Then
					c = 3
					STW(c).AddFromStandardWarning(W, STW(c), DS_Index, Windex, i, i, "", CStr(Math.Round(vP, 3)), "")
				End If
			Next

		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' For each stage, checks the rotation, passive and embedment factors of safety that the stage
	''' asks for. Without a soil code, each is compared with its template (12, 13, 14). With a soil
	''' code or multiple codes, the limit is a fixed 1 and the new warning's Recommend is set to
	''' "1". Example: ToeFSrot 0.9 under a code adds template 12 with Value "0.9".
	''' </summary>
	Public Sub Warnings_WallToeFS_Classical(ByRef ST() As Stage, ByRef W() As Warning, ByRef STW() As Warning, ByRef DS_index As Integer, ByRef Windex As Integer)
		Dim CurrentValue As Double
		Dim nW As Integer
		Dim B As Boolean
		Dim wN As String
		Try
			If Windex = 0 Then
				wN = " (1st wall)"
			End If
			If Windex = 1 Then
				wN = " (Right wall)"
			End If
			Dim i As Integer
			For i = 0 To ST.GetUpperBound(0)
				If ST(i).UseMultipleCodes = False And ST(i).SoilCode_Use = False Then
					If ST(i).Use_FS_ROT Then
						CurrentValue = ST(i).ToeFSrot
						nW = 12
						B = STW(nW).CompareToValue(STW(nW), CurrentValue)
						If B Then
							STW(nW).AddFromStandardWarning(W, STW(nW), DS_index, Windex, i, i, "", CurrentValue, wN)
						End If

					End If
					If ST(i).Use_FS_PAS Then
						CurrentValue = ST(i).ToeFSpas
						nW = 13
						B = STW(nW).CompareToValue(STW(nW), CurrentValue)
						If B Then
							STW(nW).AddFromStandardWarning(W, STW(nW), DS_index, Windex, i, i, "", CurrentValue, wN)
						End If
					End If
					If ST(i).Use_FS_Embed Then
						CurrentValue = ST(i).ToeFSembed
						nW = 14
						B = STW(nW).CompareToValue(STW(nW), CurrentValue)
						If B Then
							STW(nW).AddFromStandardWarning(W, STW(nW), DS_index, Windex, i, i, "", CurrentValue, wN)
						End If
					End If
				Else
					If ST(i).Use_FS_ROT Then
						CurrentValue = ST(i).ToeFSrot
						nW = 12
						If CurrentValue < 1 Then
							STW(nW).AddFromStandardWarning(W, STW(nW), DS_index, Windex, i, i, "", CurrentValue, wN)
							W(W.GetUpperBound(0)).Recommend = 1
						End If
					End If
					If ST(i).Use_FS_PAS Then
						CurrentValue = ST(i).ToeFSpas
						nW = 13
						If CurrentValue < 1 Then
							STW(nW).AddFromStandardWarning(W, STW(nW), DS_index, Windex, i, i, "", CurrentValue, wN)
							W(W.GetUpperBound(0)).Recommend = 1
						End If
					End If
					If ST(i).Use_FS_Embed Then
						CurrentValue = ST(i).ToeFSembed
						nW = 14
						If CurrentValue < 1 Then
							STW(nW).AddFromStandardWarning(W, STW(nW), DS_index, Windex, i, i, "", CurrentValue, wN)
							W(W.GetUpperBound(0)).Recommend = 1
						End If
					End If
				End If

			Next
		Catch ex As Exception

		End Try
	End Sub


	''' <summary>
	''' Scans the displacements dx(node, stage) of all stages, keeping a running largest positive
	''' and most negative value. These are not reset between stages, so the result is the envelope
	''' over the whole analysis, and iMaxSTP is the last stage that enlarged it. The larger
	''' magnitude, rounded to three decimals, is tested against template 23, or 24 when buildings or
	''' footings exist. Example: stage 0 ranging -0.01 to 0.02 and stage 1 ranging -0.03 to 0.01
	''' give 0.03 at stage 1.
	''' </summary>
	Public Sub Warnings_WallDisplacement(ByRef MyW As Wall, ByRef W() As Warning, ByRef STW() As Warning, ByVal DS_Index As Integer, ByVal Windex As Integer, ByVal BuildingsExistB As Boolean)
		Dim i As Integer
		Dim j As Integer
		Dim Havg As Double
		Dim hmaxNeg As Double
		Dim B As Boolean
		Dim iMaxSTP As Integer
		Dim Recommend As Object
		Dim CurrentValue As Double
		Dim nW As Integer
		Dim YmaxNegAbs As Double
		Try
			For j = 0 To MyW.dx.GetUpperBound(1)
				YmaxNegAbs = Math.Max(Havg, Math.Abs(hmaxNeg))
				For i = 0 To MyW.dx.GetUpperBound(0)
					Havg = Math.Max(Havg, MyW.dx(i, j))
					hmaxNeg = Math.Min(hmaxNeg, MyW.dx(i, j))

				Next
				If Math.Max(Havg, Math.Abs(hmaxNeg)) > YmaxNegAbs Then
					iMaxSTP = j
				End If
			Next
			If BuildingsExistB = False Then
				nW = 23
				CurrentValue = Math.Round(Math.Max(Havg, Math.Abs(hmaxNeg)), 3)
				B = STW(nW).CompareToValue(STW(nW), CurrentValue)
				If B Then
					STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, Windex, iMaxSTP, iMaxSTP, "", CurrentValue, Recommend)
				End If
			Else
				nW = 24
				CurrentValue = Math.Round(Math.Max(Havg, Math.Abs(hmaxNeg)), 3)
				B = STW(nW).CompareToValue(STW(nW), CurrentValue)
				If B Then
					STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, Windex, iMaxSTP, iMaxSTP, "", CurrentValue, Recommend)
				End If
			End If
		Catch ex As Exception
		End Try

	End Sub

	''' <summary>
	''' For each support and stage whose StressCheck exceeds 1, compares the absolute axial force Fx
	''' with the support's capacities. Tiebacks with a free end get geotechnical limits; tiebacks,
	''' struts, rakers and slabs get structural limits. A force above the ultimate value adds the
	''' failure template (7 geotechnical, 6 structural); a force between allowable and ultimate adds
	''' the limit-state one (9 or 8). The allowable capacity is appended to Recommend. Example: Fx =
	''' -250, PallSTR = 200 and PultSTR = 300 add template 8 with Value "250".
	''' </summary>
	Public Sub Warnings_SupportResults(ByRef DS As DesignSection, ByRef DS_Index As Integer, ByRef W() As Warning, ByRef STW() As Warning)
		Try
			Dim i As Integer, j As Integer, k As Integer, c1 As Double, c2 As Double, n As Integer
			Dim B1 As Boolean, B2 As Boolean
			Dim d As Double
			Dim W1 As String, W2 As String
			n = DS.Stages.GetUpperBound(0)
			For i = 0 To DS.Supports.GetUpperBound(0)
				For k = 0 To n
					' StressCheck acts as a gate: in a stage where it is 1 or less, the support is
					' not compared with its capacities at all.
					If DS.Supports(i).StressCheck(k) > 1 Then
						W2 = ""
						W1 = ""

						B1 = False
						B2 = False
						Select Case DS.Supports(i).Type
							Case 0
								B2 = True
								' Geotechnical limits are checked only when one end of the tieback
								' is not attached to a wall.
								If DS.Supports(i).WallIndex < 0 Or DS.Supports(i).WallIndexEnd < 0 Then
									B1 = True
									W2 = " Tieback @ EL. " & Math.Round(DS.Supports(i).Z, 3) & " " & MODprojectInfo.GeneralInfo.UnitL
								End If
							Case 1
								B2 = True
								W2 = " Strut @ EL. " & Math.Round(DS.Supports(i).Z, 3) & " " & MODprojectInfo.GeneralInfo.UnitL
							Case 2
								B2 = True
								W2 = " Raker @ EL. " & Math.Round(DS.Supports(i).Z, 3) & " " & MODprojectInfo.GeneralInfo.UnitL
							Case 3
								B2 = True
								W2 = " Slab @ EL. " & Math.Round(DS.Supports(i).Z, 3) & " " & MODprojectInfo.GeneralInfo.UnitL
							Case 4
								'Not ready yet for free/fixed deep foundations
						End Select
						If B1 Then
							If Math.Abs(DS.Supports(i).Fx(k)) > DS.Supports(i).PultGEO(k) Then
								c1 = 7 'SupportCrushedFailureGeo
								d = Math.Abs(Math.Round(DS.Supports(i).Fx(k), 3))
								STW(c1).AddFromStandardWarning(W, STW(c1), DS_Index, DS.Supports(i).WallIndex, k, i, W1, CStr(d), W2)
								W(W.GetUpperBound(0)).Recommend = W(W.GetUpperBound(0)).Recommend & ". PallGEO= " & Math.Round(DS.Supports(i).PallGEO(k), 3) & " " & MODprojectInfo.GeneralInfo.UnitF
							ElseIf Math.Abs(DS.Supports(i).Fx(k)) > DS.Supports(i).PallGEO(k) And Math.Abs(DS.Supports(i).Fx(k)) <= DS.Supports(i).PultGEO(k) Then
								c1 = 9 'WarningSuppPullOutLimitStateGeo
								d = Math.Abs(Math.Round(DS.Supports(i).Fx(k), 3))
								STW(c1).AddFromStandardWarning(W, STW(c1), DS_Index, DS.Supports(i).WallIndex, k, i, W1, CStr(d), W2)
								W(W.GetUpperBound(0)).Recommend = W(W.GetUpperBound(0)).Recommend & ". PallGEO= " & Math.Round(DS.Supports(i).PallGEO(k), 3)
							End If
						End If
						If B2 Then
							If Math.Abs(DS.Supports(i).Fx(k)) > DS.Supports(i).PultSTR(k) Then
								c2 = 6 'SupportCrushed ALERT
								d = Math.Abs(Math.Round(DS.Supports(i).Fx(k), 3))
								STW(c2).AddFromStandardWarning(W, STW(c2), DS_Index, DS.Supports(i).WallIndex, k, i, W1, CStr(d), W2)
								W(W.GetUpperBound(0)).Recommend = W(W.GetUpperBound(0)).Recommend & ". PallSTR= " & Math.Round(DS.Supports(i).PallSTR(k), 3) & " " & MODprojectInfo.GeneralInfo.UnitF
							ElseIf Math.Abs(DS.Supports(i).Fx(k)) > DS.Supports(i).PallSTR(k) And Math.Abs(DS.Supports(i).Fx(k)) <= DS.Supports(i).PultSTR(k) Then
								c2 = 8 'PullOutLimitStateSTR
								d = Math.Abs(Math.Round(DS.Supports(i).Fx(k), 3))
								STW(c2).AddFromStandardWarning(W, STW(c2), DS_Index, DS.Supports(i).WallIndex, k, i, W1, CStr(d), W2)
								W(W.GetUpperBound(0)).Recommend = W(W.GetUpperBound(0)).Recommend & ". PallSTR= " & Math.Round(DS.Supports(i).PallSTR(k), 3) & " " & MODprojectInfo.GeneralInfo.UnitF
							End If
							' Slabs over the stress limit always get template 6, with the stress
							' ratio as Value, in addition to any force-based warning above.
							If DS.Supports(i).Type = 3 Then 'Slabs
								c2 = 6 'SupportCrushed ALERT
								d = Math.Abs(Math.Round(DS.Supports(i).StressCheck(k), 3))
								STW(c2).AddFromStandardWarning(W, STW(c2), DS_Index, DS.Supports(i).WallIndex, k, i, W1, CStr(d), W2)
								W(W.GetUpperBound(0)).Recommend = W(W.GetUpperBound(0)).Recommend & ". Moment reinforcement may have to be increased"
							End If
						End If
					End If
				Next
			Next
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Only stages whose first water table is in mode 3 are checked; the right wall's water mode is
	''' not consulted. For each, it takes the smallest positive FS among active pore-pressure cells.
	''' The minimum starts at 1000, so a stage with no such cell compares 1000, and a grid that
	''' cannot be read gives 1. Template 16 is added when CompareToValue accepts the value, with
	''' WLindex -1 and the stage in StageNo and Index.
	''' </summary>
	Public Sub Warnings_GroundWaterFlow(ByRef DS As DesignSection, ByRef DS_Index As Integer, ByRef W() As Warning, ByRef STW() As Warning)
		Dim i As Integer, j As Integer, k As Integer, y As Double, n As Integer
		Dim B1 As Boolean, B2 As Boolean
		Dim W1 As String, W2 As String
		Dim MinSfactor As Double = 1000
		Try
			n = DS.Stages.GetUpperBound(0)
			For j = 0 To n
				MinSfactor = 1000
				If DS.Water(0).Mode(j) = 3 Then
					Try
						For i = 0 To DS.Stages(j).Pwp.GetUpperBound(0)
							For k = 0 To DS.Stages(j).Pwp.GetUpperBound(1)
								If DS.Stages(j).Pwp(i, k).IsActive = True And DS.Stages(j).Pwp(i, k).FS > 0 Then
									MinSfactor = Math.Min(DS.Stages(j).Pwp(i, k).FS, MinSfactor)
								End If
							Next
						Next
					Catch ex As Exception
						MinSfactor = 1
					End Try

					i = 16 ' GamaWaterTooBig
					y = MinSfactor
					B2 = STW(i).CompareToValue(STW(i), y)
					If B2 Then
						STW(i).AddFromStandardWarning(W, STW(i), DS_Index, -1, j, j, "", CStr(y), "")
					End If

				Else
					'Do nothing;
				End If
			Next

		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' For each stage, takes the basal FS of each wall that requested and calculated it, using -2
	''' to mark a wall with no result. It keeps the smaller value with its wall index k, and adds
	''' template 20 with that FS and a label naming the wall. Example: d1 = 1.4 and d2 = 1.1 give d
	''' = 1.1, k = 1 and the label " Right wall". When only one wall has a result, it decides alone.
	''' </summary>
	Public Sub Warnings_BasalStability(ByRef DS As DesignSection, ByRef DS_Index As Integer, ByRef W() As Warning, ByRef STW() As Warning)
		Dim i As Integer, j As Integer, B As Boolean, B1 As Boolean, B2 As Boolean, d As Double, d1 As Double, d2 As Double
		Dim k As Integer = -1
		Try
			Dim Message As String
			For j = 0 To DS.Stages.GetUpperBound(0)
				B2 = False
				If DS.Stages(j).Calculate_BasalFS And DS.Stages(j).FS_BasalIsCalculated Then
					d1 = DS.Stages(j).FS_BasalStability
					B2 = True
				Else
					d1 = -2
				End If
				d2 = -2
				If DS.UseRightWall Then
					If DS.StagesR(j).Calculate_BasalFS And DS.StagesR(j).FS_BasalIsCalculated Then
						B2 = True
						d2 = DS.StagesR(j).FS_BasalStability
					End If
				End If
				If B2 Then
					If d1 > -2 Then
						d = d1
						k = 0
					End If
					If d2 > -2 Then
						If d1 > -2 Then
							If d2 < d1 Then
								k = 1
								d = d2
							End If
						Else
							d = d2
							k = 1
						End If
					End If
					If B2 Then
						i = 20 'BasalHeavingFS_Low
						B = STW(i).CompareToValue(STW(i), d)
						If B Then
							Message = " 1st wall"
							If k = 1 Then Message = " Right wall"
							STW(i).AddFromStandardWarning(W, STW(i), DS_Index, k, j, j, "", CStr(d), Message)
						End If
					End If
				End If
			Next

		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Total number of warnings across calculated design sections. Sections with no list add 0, and
	''' uncalculated sections are not counted.
	''' </summary>
	Public Function WarningNumbers(ByRef DS() As DesignSection) As Integer
		Dim i As Integer
		Dim n As Integer
		Dim c As Integer = 0
		Try
			For i = 0 To DS.GetUpperBound(0)
				If DS(i).IsCalculated Then
					Try
						n = 0
						n = DS(i).MyWarnings.GetUpperBound(0)
						n += 1
					Catch ex As Exception
						n = 0
					End Try
					c += n
				End If
			Next
		Catch ex As Exception
		End Try
		Return c
	End Function

	''' <summary>
	''' Runs only for walls whose shear reinforcement was checked. Template 85 is added when the
	''' minimum area is not met and a code area is known, with that area as Recommend. When spacing
	''' fails, template 86 is added if the vertical spacing Sv is above a positive maximum, or 87 if
	''' it is below a positive minimum, with the limit as Recommend rounded to 5 decimals. False and
	''' True give WLindex 0 and StageNo -1, with the wall number in Index.
	''' </summary>
	Public Sub Warnings_WallReinforcement(ByRef WL As Wall, ByRef W() As Warning, ByRef STW() As Warning, ByRef DS_Index As Integer, ByRef iW As Integer)
		Dim iMinAreaTmp As Integer
		Dim B As Boolean
		Dim nW As Integer
		Dim CurrentValue As Double
		If WL.Shear_ReinforcementIsChecked Then
			nW = 85 'WarningWallInsuffReinfVel  'Extrapolation will show insufficient steel for shear case at "W.StageNo" stress point
			B = WL.Shear_MeetsMinArea
			If B = False Then
				If WL.Shear_MinShearAreaCode >= 0 Then
					STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, False, True, iW, " (" & CStr(iW + 1) & " Wall)", CurrentValue, " (" & CStr(iW + 1) & " Wall)")
					' The entry just added gets the required area as its Recommend text, replacing
					' the template's wording.
					W(W.GetUpperBound(0)).Recommend = CStr(Math.Round(WL.Shear_MinShearAreaCode, 5))
				Else
					'fix logistically, not enough info to fix...
				End If
			End If

			B = WL.Shear_MeetsSpacing
			If B = False Then
				nW = 86 'WarningVertBarsCloserThanReq
				If WL.Diaphragm(0).Sv > WL.Shear_MaxSpaceV Then
					If WL.Shear_MaxSpaceV > 0 Then
						CurrentValue = Math.Round(WL.Diaphragm(0).Sv, 5)
						STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, False, True, iW, " (" & CStr(iW + 1) & " Wall)", CurrentValue, " (" & CStr(iW + 1) & " Wall)")
						W(W.GetUpperBound(0)).Recommend = CStr(Math.Round(WL.Shear_MaxSpaceV, 5))
					End If
				End If
				nW = 87 'WarningVertBarsFartherThanReq
				If WL.Diaphragm(0).Sv < WL.Shear_MinSpaceV Then
					If WL.Shear_MinSpaceV > 0 Then
						CurrentValue = Math.Round(WL.Diaphragm(0).Sv, 5)
						STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, False, True, iW, " (" & CStr(iW + 1) & " Wall)", CurrentValue, " (" & CStr(iW + 1) & " Wall)")
						W(W.GetUpperBound(0)).Recommend = CStr(Math.Round(WL.Shear_MinSpaceV, 5))
					End If
				End If
			End If
		End If

	End Sub

	''' <summary>
	''' Same ratio scan as Warnings_WallCapacity, but per wall element over its active stages, using
	''' the moments at both ends, MI and MJ. It also remembers the stage at which each maximum
	''' occurred. Templates 88 to 91 are added with that stage in StageNo and the element in Index,
	''' which FollowAction uses to find the element's wall property for that stage.
	''' </summary>
	Public Sub Warnings_WallElementCapacity(ByRef MyW As WallElement, ByRef DS_Index As Integer, ByRef Windex As Integer, ByRef W() As Warning, ByRef STW() As Warning, ByRef iELEM As Integer)
		Dim i As Integer
		Dim j As Integer
		Dim c As Integer
		Dim SagP As Double
		Dim SagN As Double
		Dim tagP As Double
		Dim tagN As Double
		Dim x As Double
		Dim VagP As Double
		Dim VagN As Double

		Dim SP As Double
		Dim SN As Double
		Dim stP As Double
		Dim stN As Double
		Dim vP As Double
		Dim vN As Double

		Dim Daf As Double

		Dim metric As Integer
		Dim English As Integer

		Dim YmaxP As Integer
		Dim YmaxN As Integer
		Dim YVmaxP As Integer
		Dim YVmaxN As Integer

		Dim tmpStr As String
		Try
			Dim n As Integer
			For i = 0 To MyW.IsActive.GetUpperBound(0)
				If Not MyW.IsActive(i) Then Continue For
				SagP = 0
				SagN = 0
				tagP = 0
				tagN = 0
				SP = 0
				SN = 0
				stP = 0
				stN = 0

				For j = 0 To MyW.EL.GetUpperBound(0)
					x = 0
					Try
						If MyW.MI(j, i) < 0 Then
							n = 1
							If MyW.MultR(j, i) > 0 Then
								x = Math.Abs(MyW.MI(j, i) / MyW.MultR(j, i))
							Else
								x = 1000
							End If

							If SagP < x Then
								YmaxP = i
								SagP = Math.Max(SagP, x)
								stP = Math.Abs(MyW.MI(j, i))
							End If

						ElseIf MyW.MI(j, i) > 0 Then
							n = -1
							If MyW.MultL(j, i) > 0 Then
								x = Math.Abs(MyW.MI(j, i) / MyW.MultL(j, i))
							Else
								x = 1000
							End If

							If SagN < x Then
								YmaxN = i
								SagN = Math.Max(SagN, x)
								stN = Math.Abs(MyW.MI(j, i))
							End If

						End If
						' MJ is skipped when it equals MI, since it would give the same ratio.
						If Not MyW.MJ(j, i) = MyW.MI(j, i) Then
							If MyW.MJ(j, i) < 0 Then
								n = 1
								If MyW.MultR(j, i) > 0 Then
									x = Math.Abs(MyW.MJ(j, i) / MyW.MultR(j, i))
								Else
									x = 1000
								End If

								If SagP < x Then
									YmaxP = i
									SagP = Math.Max(SagP, x)
									stP = Math.Abs(MyW.MJ(j, i))
								End If

							ElseIf MyW.MJ(j, i) > 0 Then
								n = -1
								If MyW.MultL(j, i) > 0 Then
									x = Math.Abs(MyW.MJ(j, i) / MyW.MultL(j, i))
								Else
									x = 1000
								End If

								If SagN < x Then
									YmaxN = i
									SagN = Math.Max(SagN, x)
									stN = Math.Abs(MyW.MJ(j, i))
								End If

							End If
						End If
					Catch ex As Exception
					End Try
					Try
						If MyW.VI(j, i) > 0 Then
							n = 1
							If MyW.VultR(j, i) > 0 Then
								x = Math.Abs(MyW.VI(j, i) / MyW.VultR(j, i))
							Else
								x = 1000
							End If

							If tagP < x Then
								YVmaxP = i
								tagP = Math.Max(tagP, x)
								vP = Math.Abs(MyW.VI(j, i))
							End If

						ElseIf MyW.VI(j, i) < 0 Then
							n = -1
							If MyW.VultL(j, i) > 0 Then
								x = Math.Abs(MyW.VI(j, i) / MyW.VultR(j, i))
							Else
								x = 1000
							End If

							If tagN < x Then
								YVmaxN = i
								tagN = Math.Max(tagN, x)
								vN = Math.Abs(MyW.VI(j, i))
							End If

						End If


					Catch ex As Exception
					End Try
					x = 0
					Try
						If MyW.VJ(j, i) > 0 Then
							n = 1
							If MyW.VultR(j, i) > 0 Then
								x = Math.Abs(MyW.VJ(j, i) / MyW.VultR(j, i))
							Else
								x = 1000
							End If

							If tagP < x Then
								YVmaxP = i
								tagP = Math.Max(tagP, x)
								vP = Math.Abs(MyW.VJ(j, i))
							End If

						ElseIf MyW.VJ(j, i) < 0 Then
							n = -1
							If MyW.VultL(j, i) > 0 Then
								x = Math.Abs(MyW.VJ(j, i) / MyW.VultR(j, i))
							Else
								x = 1000
							End If

							If tagN < x Then
								YVmaxN = i
								tagN = Math.Max(tagN, x)
								vN = Math.Abs(MyW.VJ(j, i))
							End If

						End If
					Catch ex As Exception
					End Try
				Next
				'Sagp = s agains pressure
				'tagn= s against underpressure
				If SagN > 1 Then
					c = 88
					STW(c).AddFromStandardWarning(W, STW(c), DS_Index, Windex, YmaxN, iELEM, "", CStr(Math.Round(stN, 3)), "")
				End If
				If SagP > 1 Then
					c = 89
					STW(c).AddFromStandardWarning(W, STW(c), DS_Index, Windex, YmaxP, iELEM, "", CStr(Math.Round(stP, 3)), "")
				End If

				If tagN > 1 Then
					c = 90
					STW(c).AddFromStandardWarning(W, STW(c), DS_Index, Windex, YVmaxN, iELEM, "", CStr(Math.Round(vN, 3)), "")
				End If
				If tagP > 1 Then
					c = 91
					STW(c).AddFromStandardWarning(W, STW(c), DS_Index, Windex, YVmaxP, iELEM, "", CStr(Math.Round(vP, 3)), "")
				End If
			Next
		Catch ex As Exception
		End Try
	End Sub


	''' <summary>
	''' Same checks as Warnings_WallReinforcement, run per active stage of one wall element. The
	''' actual bar spacing comes from the section WSEC(WallProperty(j)) used in that stage, and the
	''' required limits come from the element's per-stage arrays. The subject names the element by
	''' iWEL.
	''' </summary>
	Public Sub Warnings_WallElementReinforcement(ByRef WL As WallElement, ByRef W() As Warning, ByRef STW() As Warning, ByRef DS_Index As Integer, ByRef iW As Integer, ByRef WSEC() As Wall, ByVal iWEL As Integer)
		Dim i As Integer
		Dim iMinAreaTmp As Integer
		Dim B As Boolean
		Dim nW As Integer
		Dim CurrentValue As Double
		Dim nELEM As Integer = WL.IsActive.GetUpperBound(0)
		Dim j As Integer
		Dim k As Integer
		For j = 0 To nELEM
			If Not WL.IsActive(j) Then Continue For
			k = WL.WallProperty(j)
			If WL.Shear_ReinforcementIsChecked(j) Then
				nW = 85 'WarningWallInsuffReinfVel  'Extrapolation will show insufficient steel for shear case at "W.StageNo" stress point
				B = WL.Shear_MeetsMinArea(j)
				If B = False Then
					If WL.Shear_MinShearAreaCode(j) >= 0 Then
						STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, False, True, iW, " (" & CStr(iW + 1) & " Wall)", CurrentValue, " (" & CStr(iWEL) & " Wall element)")
						W(W.GetUpperBound(0)).Recommend = CStr(Math.Round(WL.Shear_MinShearAreaCode(j), 5))
					Else
						'fix normally
					End If
				End If

				B = WL.Shear_MeetsSpacing(j)
				If B = False Then
					nW = 86 'WarningVertBarsCloserThanReq
					If WSEC(k).Diaphragm(0).Sv > WL.Shear_MaxSpaceV(j) Then
						If WL.Shear_MaxSpaceV(j) > 0 Then
							CurrentValue = Math.Round(WSEC(k).Diaphragm(0).Sv, 5)
							STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, False, True, iW, " (" & CStr(iW + 1) & " Wall)", CurrentValue, " (" & CStr(iWEL) & " Wall element)")
							W(W.GetUpperBound(0)).Recommend = CStr(Math.Round(WL.Shear_MaxSpaceV(j), 5))
						End If
					End If
					nW = 87 'WarningVertBarsFartherThanReq
					If WSEC(k).Diaphragm(0).Sv < WL.Shear_MinSpaceV(j) Then
						If WL.Shear_MinSpaceV(j) > 0 Then
							CurrentValue = Math.Round(WSEC(k).Diaphragm(0).Sv, 5)
							STW(nW).AddFromStandardWarning(W, STW(nW), DS_Index, False, True, iW, " (" & CStr(iW + 1) & " Wall)", CurrentValue, " (" & CStr(iWEL) & " Wall element)")
							W(W.GetUpperBound(0)).Recommend = CStr(Math.Round(WL.Shear_MinSpaceV(j), 5))
						End If
					End If
				End If
			End If
		Next
	End Sub

	''' <summary>
	''' For each stage with slope stability results, rebuilds a working warning from template 21
	''' with Copy and uses the suggested minimum FS as limit and recommended value when it is
	''' positive, otherwise 1. It marks the warning vital and adds it when the critical rotational
	''' FS is below the limit. On Error sends any runtime error to L0, which ends the check.
	''' Example: a suggested 1.3 with FSrot 1.25 adds a warning with Value "1.25".
	''' </summary>
	Public Sub Warnings_SlopeStability(ByRef DS As DesignSection, ByRef DS_Index As Integer, ByRef Windex As Integer, ByRef W() As Warning, ByRef STW() As Warning)
		On Error GoTo L0
		Dim j As Integer, MinSFS As Double = 1, i As Integer = 21, Warn As New Warning, Message As String
		Warn = New Warning
		For j = 0 To DS.Stages.GetUpperBound(0)
			If DS.Stages(j).SlopeStabIsCalculated Then
				' Copying from the template at every stage keeps the description and ValueRec set
				' for one stage from carrying over into the next.
				Warn.Copy(STW(i), Warn)
				MinSFS = 1 '1 if excavation cut does not reach below the moved line, else 2
				If DS.Stages(j).FSslopeMinSuggested > 0 Then
					Warn.ValueRec = CStr(DS.Stages(j).FSslopeMinSuggested)
					MinSFS = DS.Stages(j).FSslopeMinSuggested
					Warn.Description = "Current Slope FS appears to be smaller than suggested slope FS depends on the conditions examined. Current code may have more than one suggested minimum value of global FS= " & CStr(DS.Stages(j).FSslopeMinSuggested)
				End If
				Warn.Vital = True
				If DS.Stages(j).SLPcrit.FSrot < MinSFS Then
					Warn.AddFromStandardWarning(W, Warn, DS_Index, False, j, 21, Message, Math.Round(DS.Stages(j).SLPcrit.FSrot, 3), " ")
				End If
			End If
		Next
L0:
	End Sub
#End Region

#End Region
End Module
