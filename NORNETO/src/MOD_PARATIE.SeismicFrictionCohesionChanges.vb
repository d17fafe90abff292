' Builds text for the command script of an external retaining-wall analysis program. PAR_Sample
' returns a fixed example script. PAR_GEN_EQ writes the seismic "eqk" command for one stage from
' the ground surface on each side of the wall, the wall friction and the ground slope angles. It
' can also run the Wood-method calculation and append the text from PAR_ADD_WOOD.
' PAR_CHANGE_FRICTION and PAR_CHANGE_COHE write "change" lines for one layer only when its
' friction or cohesion differs from the previous stage, or from the base value at stage 0; they
' return vbNullString when there is nothing to write.
Option Strict Off
Option Explicit On

Partial Module MOD_PARATIE

	''' <summary>
	''' Returns a complete example script built line by line, each line ending in vbCrLf except the
	''' last. It holds header comment lines, units, the wall, two soil entries, prescribed values,
	''' the material, the beam, one clay layer block ending in "endlayer", and ten staged steps.
	''' </summary>
	Public Function PAR_Sample() As String

		' The variable starts as Nothing; the & operator treats Nothing as an empty string, so the
		' first append needs no initial value.
		Dim myStringSample As String

		' Lines beginning with "*" are the same kind of comment line that PAR_GEN_EQ leaves out
		' when OptionIgnoreParatieCommentsB is set.
		myStringSample = myStringSample & "* Paratie for Windows version 6.2 " & vbCrLf
		myStringSample = myStringSample & "* Filename= <c:\program files\peldero\paratie6.2\samples\boston  blue  clay\c1_bostonblueclay-26-4000-5_hist00.d>  Date= 09/Jan/07 12:40:33" & vbCrLf
		myStringSample = myStringSample & "* project with run time parameters" & vbCrLf
		myStringSample = myStringSample & "* Force=kN Lenght=m" & vbCrLf
		myStringSample = myStringSample & "*" & vbCrLf
		myStringSample = myStringSample & "units m kN" & vbCrLf
		myStringSample = myStringSample & "title History 0 - PROPPED CANTILEVER IN BOSTON BLUE CLAY   .." & vbCrLf
		myStringSample = myStringSample & "delta 0.25" & vbCrLf
		myStringSample = myStringSample & "option param itemax 400" & vbCrLf
		myStringSample = myStringSample & " " & vbCrLf
		myStringSample = myStringSample & "wall LeftWall 0 -40 0" & vbCrLf
		myStringSample = myStringSample & "*" & vbCrLf

		myStringSample = myStringSample & "soil UHLeft LeftWall -40 0 1 0" & vbCrLf
		myStringSample = myStringSample & "soil DHLeft LeftWall -40 0 2 180" & vbCrLf
		myStringSample = myStringSample & "*" & vbCrLf

		' One prescribe line per 2.5 m of depth, from 0 to -20. The number after REL matches the
		' step whose title introduces that prop: the props at 0 and -2.5 use 3, matching "props at
		' 0 and -2.5" in step 3, and -20 uses 10, matching step 10.
		myStringSample = myStringSample & "prescribe LeftWall 0 1 0 REL 3 10" & vbCrLf
		myStringSample = myStringSample & "prescribe LeftWall -2.5 1 0 REL 3 10" & vbCrLf
		myStringSample = myStringSample & "prescribe LeftWall -5 1 0 REL 4 10" & vbCrLf
		myStringSample = myStringSample & "prescribe LeftWall -7.5 1 0 REL 5 10" & vbCrLf
		myStringSample = myStringSample & "prescribe LeftWall -10 1 0 REL 6 10" & vbCrLf
		myStringSample = myStringSample & "prescribe LeftWall -12.5 1 0 REL 7 10" & vbCrLf
		myStringSample = myStringSample & "prescribe LeftWall -15 1 0 REL 8 10" & vbCrLf
		myStringSample = myStringSample & "prescribe LeftWall -17.5 1 0 REL 9 10" & vbCrLf
		myStringSample = myStringSample & "prescribe LeftWall -20 1 0 REL 10 10" & vbCrLf

		myStringSample = myStringSample & "*" & vbCrLf
		myStringSample = myStringSample & "material concrete 2.3E+007" & vbCrLf
		myStringSample = myStringSample & "*" & vbCrLf
		myStringSample = myStringSample & "beam wall LeftWall -40 0 concrete 0.9 00 00" & vbCrLf
		myStringSample = myStringSample & "*" & vbCrLf
		myStringSample = myStringSample & "* Soil Profile" & vbCrLf
		myStringSample = myStringSample & "*" & vbCrLf
		myStringSample = myStringSample & "ldata          bostonblueclay 0" & vbCrLf
		myStringSample = myStringSample & "weight     18 8 10" & vbCrLf
		myStringSample = myStringSample & "atrest     0.53 0.5 1" & vbCrLf
		myStringSample = myStringSample & "clay       1 26 0.308 4.262 18 0.408 2.407 10000 50000 0" & vbCrLf
		myStringSample = myStringSample & "moduli     4000 5 1 0 98.0665 1" & vbCrLf
		myStringSample = myStringSample & "endlayer" & vbCrLf
		myStringSample = myStringSample & "*" & vbCrLf
		' Each step ends with "endstep". From step 2 on, the second geom value drops 2.5 per step,
		' and from step 3 on, the second water value rises 2.5 per step. For example, step 3 has
		' geom 0 -5 with water -2.5 2.5, and step 10 has geom 0 -22.5 with water -2.5 20.
		myStringSample = myStringSample & "step 1 :  -initial step" & vbCrLf
		myStringSample = myStringSample & " setwall LeftWall" & vbCrLf
		myStringSample = myStringSample & "geom 0 0" & vbCrLf
		myStringSample = myStringSample & "water -2.5 0" & vbCrLf
		myStringSample = myStringSample & "endstep" & vbCrLf
		myStringSample = myStringSample & "*" & vbCrLf
		myStringSample = myStringSample & "step 2 :  " & vbCrLf
		myStringSample = myStringSample & " setwall LeftWall" & vbCrLf
		myStringSample = myStringSample & "geom 0 -2.5" & vbCrLf
		myStringSample = myStringSample & "water -2.5 0" & vbCrLf
		myStringSample = myStringSample & "endstep" & vbCrLf
		myStringSample = myStringSample & "*" & vbCrLf
		myStringSample = myStringSample & "step 3 :  excv at -5, props at 0 and -2.5" & vbCrLf
		myStringSample = myStringSample & "setwall LeftWall" & vbCrLf
		myStringSample = myStringSample & "geom 0 -5" & vbCrLf
		myStringSample = myStringSample & "water -2.5 2.5" & vbCrLf
		myStringSample = myStringSample & "endstep" & vbCrLf
		myStringSample = myStringSample & "*" & vbCrLf
		myStringSample = myStringSample & "step 4 :  excv at -7.5, prop at -5" & vbCrLf
		myStringSample = myStringSample & "setwall LeftWall" & vbCrLf
		myStringSample = myStringSample & "geom 0 -7.5" & vbCrLf
		myStringSample = myStringSample & "water -2.5 5" & vbCrLf
		myStringSample = myStringSample & "endstep" & vbCrLf
		myStringSample = myStringSample & "*" & vbCrLf
		myStringSample = myStringSample & "step 5 :  excav at -10, prop at -7.5" & vbCrLf
		myStringSample = myStringSample & "setwall LeftWall" & vbCrLf
		myStringSample = myStringSample & "geom 0 -10" & vbCrLf
		myStringSample = myStringSample & "water -2.5 7.5" & vbCrLf
		myStringSample = myStringSample & "endstep" & vbCrLf
		myStringSample = myStringSample & "*" & vbCrLf
		myStringSample = myStringSample & "step 6 :  excv at -12.5, prop at -10" & vbCrLf
		myStringSample = myStringSample & "setwall LeftWall" & vbCrLf
		myStringSample = myStringSample & "geom 0 -12.5" & vbCrLf
		myStringSample = myStringSample & "water -2.5 10" & vbCrLf
		myStringSample = myStringSample & "endstep" & vbCrLf
		myStringSample = myStringSample & "*" & vbCrLf
		myStringSample = myStringSample & "step 7 :  excv at -15, prop at -12.5" & vbCrLf
		myStringSample = myStringSample & "setwall LeftWall" & vbCrLf
		myStringSample = myStringSample & "geom 0 -15" & vbCrLf
		myStringSample = myStringSample & "water -2.5 12.5" & vbCrLf
		myStringSample = myStringSample & "endstep" & vbCrLf
		myStringSample = myStringSample & "*" & vbCrLf
		myStringSample = myStringSample & "step 8 :  excv at -17.5, prop at -15" & vbCrLf
		myStringSample = myStringSample & "setwall LeftWall" & vbCrLf
		myStringSample = myStringSample & "geom 0 -17.5" & vbCrLf
		myStringSample = myStringSample & "water -2.5 15" & vbCrLf
		myStringSample = myStringSample & "endstep" & vbCrLf
		myStringSample = myStringSample & "*" & vbCrLf
		myStringSample = myStringSample & "step 9 :  excv at -20, prop at -17.5" & vbCrLf
		myStringSample = myStringSample & "setwall LeftWall" & vbCrLf
		myStringSample = myStringSample & "geom 0 -20" & vbCrLf
		myStringSample = myStringSample & "water -2.5 17.5" & vbCrLf
		myStringSample = myStringSample & "endstep" & vbCrLf
		myStringSample = myStringSample & "*" & vbCrLf
		myStringSample = myStringSample & "step 10 :  excv at -22.5, prop at -20" & vbCrLf
		myStringSample = myStringSample & "setwall LeftWall" & vbCrLf
		myStringSample = myStringSample & "geom 0 -22.5" & vbCrLf
		myStringSample = myStringSample & "water -2.5 20" & vbCrLf
		myStringSample = myStringSample & "endstep" & vbCrLf
		myStringSample = myStringSample & "*" & vbCrLf
		' The closing line has no vbCrLf, so a caller that appends more text must add its own line
		' break first.
		myStringSample = myStringSample & "*"

		PAR_Sample = myStringSample

	End Function

	''' <summary>
	''' Returns the seismic block for stage ST of wall MyW: one "eqk" line, an optional "*" comment
	''' line, then PAR_ADD_WOOD text. IsRight selects one of two branches that run the same steps.
	''' They differ only in the eqk line: the left branch clamps EQkFlag at 0 and ends with param_As
	''' and par_azk, while the right branch writes EQkFlag unclamped and ends with resultATTRITO and
	''' tempBeta.
	''' </summary>
	Public Function PAR_GEN_EQ(ByRef ST As Stage, ByRef MyW As Wall, ByRef MyN As Integer, ByRef Wname As String, ByVal MyB As Boring, ByRef IsRight As Boolean, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, ByRef GWT As GroundWater, ByRef MyI As ProjectInformation, ByRef tempECHO As String, ByRef DS As DesignSection, ByRef UseCustomLineMode As Boolean, ByRef DR_SideFinal As Integer, ByRef tempSpace As String) As String

		Dim temp_String_PreFixWood As String

		Dim iExc_xx As Integer
		Dim Y_SURF_LEFT, Y_SURF_RIGHT As Double
		' Fexc starts at the Double default of 0 and is filled only when ST.EQ_Hexc is set;
		' otherwise 0 is written.
		Dim Fexc As Double
		Dim DF_CL, DG_CL As Double
		Dim MYS As Soil
		Dim cC, cT As Integer
		Dim ii As Integer
		Dim EQ_Gmed, EQkFlag As Double
		Dim DF_ALPHA_L, DG_ALPHA_L As Double

		PAR_GEN_EQ = vbNullString
		Dim Stringa As String = ""

		Dim eqSlopeL As Double
		Dim eqSlopeR As Double
		Dim tempY As Double
		Dim tempx As Double
		Dim eqLR As Double
		Dim eqLL As Double
		Dim tempBASEy As Double
		Dim keySide As Integer

		If IsRight = False Then

			'-----------------------------------------------------------------------
			'preparo env per analisi seismic
			Dim iMax As Integer
			' The last point of SurfaceL and the first point of SurfaceR are the ones beside the
			' wall. The slope code below steps leftward, to smaller X, from the left one and
			' rightward from the right one.
			iMax = ST.SurfaceL.GetUpperBound(0)
			Y_SURF_LEFT = ST.SurfaceL(iMax).Y
			Y_SURF_RIGHT = ST.SurfaceR(0).Y
			' keySide is -1 when the left surface is higher, 1 when the right is higher and 0 when
			' they are level. For example, left at 0 and right at -5 gives -1.
			keySide = 0
			If Y_SURF_LEFT > Y_SURF_RIGHT Then
				keySide = -1
			ElseIf Y_SURF_LEFT < Y_SURF_RIGHT Then
				keySide = 1

			End If
			'forced
			If DS.UserDrivingSide = True Then
				' A user-chosen driving side overrides the side derived from the surface
				' elevations.
				keySide = DR_SideFinal
			End If
			' With custom layer lines, an equivalent boring is rebuilt before soil lookups: at the
			' wall X when keySide is -1 or 0, and at the first right-surface X when it is 1.
			If UseCustomLineMode = True Then
				If keySide <= 0 Then
					DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, MyW.X, DS, MyB, MySoils)
				Else
					DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, ST.SurfaceR(0).X, DS, MyB, MySoils)
				End If
			End If


			' Find_iExc sets the last index of MyW.EL scanned by the friction loops.
			iExc_xx = Find_iExc(MyW, ST)
			If ST.EQ_Hexc = True Then
				' cC starts at -1, so after the loop cC + 1 is the number of elevations at or
				' below the surface. A value still below 0 means none qualified, and Fexc is left
				' at its sum of 0.
				cC = -1
				If keySide = -1 Then
					'sinistra: loop su strati
					If ST.UseWallFRA = True Then
						'teniamo conto di FRA mobilitato
						For ii = 0 To iExc_xx
							' Soil is sampled at the wall's left face (MyW.X) for each wall
							' elevation up to iExc_xx.
							MYS = SoilAt_XYZ(MyN, MyW.X, MyW.EL(ii), ST, MyB, MyW, MySoils, tempUserCode, False, DS, False, False, False)
							'count only available layers
							If MyW.EL(ii) <= Y_SURF_LEFT Then
								cC = cC + 1
								' Layers with negative FR still count in cC but add nothing to the
								' sum.
								If MYS.FR < 0 Then
								Else
									Fexc = Fexc + MYS.FR
								End If
							End If
						Next ii
						If cC < 0 Then
						Else
							' Worked case: three counted elevations with FR 30, -1 and 20 give cC
							' = 2 and a sum of 50. Type 1 with DFRP 50 gives 50*50/(100*3) ≈ 8.33.
							' Type 2 with DFR 10 gives 3*10/50 = 0.6. Type 0 gives 0, and any
							' other type leaves the sum of 50.
							Select Case MyW.DFrictionType
								Case 0
									Fexc = 0
								Case 1
									Fexc = Fexc * MyW.DFRP / (100 * (cC + 1))
								Case 2
									Fexc = (cC + 1) * MyW.DFR / Fexc
							End Select
						End If
					Else
						Fexc = 0 'no dead friction considered
					End If
				ElseIf keySide = 1 Then
					'destra
					cT = -1
					If keySide = 1 Then
						If ST.UseWallFRA = True Then
							'loop su strati
							For ii = 0 To iExc_xx
								' The right-side scan samples soil at the wall's right face, X +
								' W, and counts elevations against the right surface.
								MYS = SoilAt_XYZ(MyN, (MyW.X + MyW.W), MyW.EL(ii), ST, MyB, MyW, MySoils, tempUserCode, False, DS, False, False, False)
								If MyW.EL(ii) <= Y_SURF_RIGHT Then
									cT = cT + 1
									If MYS.FR < 0 Then
									Else
										Fexc = Fexc + MYS.FR
									End If
								End If
							Next ii
							If cT < 0 Then
							Else
								Select Case MyW.DFrictionType
									Case 0
										Fexc = 0
									Case 1
										Fexc = Fexc * MyW.DFRP / (100 * (cT + 1))
									Case 2
										Fexc = (cT + 1) * MyW.DFR / Fexc
								End Select
							End If
						Else
							Fexc = 0 'no dead friction considered
						End If
					End If
				End If
			End If

			Dim param_As, par_azk As Double
			' param_As is taken straight from the stage's EQ_Ru and written as the eighth eqk
			' value.
			param_As = ST.EQ_Ru

			EQkFlag = ST.EQ_kFlag

			' Equal surfaces fall into this branch, where the left side is treated as backfill.
			' DF_CL is then 0, so DF_ALPHA_L keeps its default of 0.
			If ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y >= ST.SurfaceR(0).Y Then
				'	left BACKFILL
				Y_SURF_LEFT = ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y
				tempx = ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).X
				' Retained height. The ground is sampled at horizontal distances of DF_CL/2 and
				' DF_CL from the wall-side point, and the two angles are averaged.
				DF_CL = Y_SURF_LEFT - ST.SurfaceR(0).Y
				If DF_CL > 0 Then
					eqLR = ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).X - DF_CL / 2
					tempY = Y_Surface(MyN, eqLR, ST, MyW)
					eqLL = ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).X - DF_CL
					tempBASEy = Y_Surface(MyN, eqLL, ST, MyW)
					' Atan of rise over horizontal run, converted to degrees; the angle is
					' positive when the ground rises away from the wall. Example: wall-side point
					' (0, 0) with the right surface at -5 gives DF_CL = 5. If Y_Surface returns 1
					' at X = -2.5 and 2 at X = -5, both angles are atan(0.4) ≈ 21.8°, so
					' DF_ALPHA_L ≈ 21.8. The run is DF_CL/2 or DF_CL, so it is never 0 inside this
					' If.
					eqSlopeL = System.Math.Atan((tempY - Y_SURF_LEFT) / Math.Abs(eqLR - tempx)) * 180 / System.Math.PI
					eqSlopeR = System.Math.Atan((tempBASEy - Y_SURF_LEFT) / Math.Abs(eqLL - tempx)) * 180 / System.Math.PI
					DF_ALPHA_L = (eqSlopeL + eqSlopeR) / 2
				End If

				'	right FRONTFILL
				Y_SURF_RIGHT = ST.SurfaceR(0).Y
				tempx = ST.SurfaceR(0).X
				' DG_CL is the right surface height above MyW.Top + MyW.L, clamped at 0. Only a
				' positive value produces a front-side angle; otherwise DG_ALPHA_L stays 0.
				DG_CL = Math.Max(ST.SurfaceR(0).Y - MyW.Top - MyW.L, 0)
				If DG_CL > 0 Then
					eqLR = ST.SurfaceR(0).X + DG_CL / 2
					tempY = Y_Surface(MyN, eqLR, ST, MyW)
					eqLL = ST.SurfaceR(0).X + DG_CL
					tempBASEy = Y_Surface(MyN, eqLL, ST, MyW)
					eqSlopeL = System.Math.Atan((tempY - Y_SURF_RIGHT) / Math.Abs(eqLR - tempx)) * 180 / System.Math.PI
					eqSlopeR = System.Math.Atan((tempBASEy - Y_SURF_RIGHT) / Math.Abs(eqLL - tempx)) * 180 / System.Math.PI
					DG_ALPHA_L = (eqSlopeL + eqSlopeR) / 2
				End If
			Else
				'	left FRONTFILL

				Y_SURF_LEFT = ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y
				tempx = ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).X
				' Unlike the right front side, this is not clamped, but the > 0 test below has the
				' same effect.
				DG_CL = Y_SURF_LEFT - MyW.Top - MyW.L

				If DG_CL > 0 Then
					eqLR = ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).X - DG_CL / 2
					tempY = Y_Surface(MyN, eqLR, ST, MyW)
					eqLL = ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).X - DG_CL
					tempBASEy = Y_Surface(MyN, eqLL, ST, MyW)
					eqSlopeL = System.Math.Atan((tempY - Y_SURF_LEFT) / Math.Abs(eqLR - tempx)) * 180 / System.Math.PI
					eqSlopeR = System.Math.Atan((tempBASEy - Y_SURF_LEFT) / Math.Abs(eqLL - tempx)) * 180 / System.Math.PI
					DG_ALPHA_L = (eqSlopeL + eqSlopeR) / 2
				End If
				'	right BACKFILL
				Y_SURF_RIGHT = ST.SurfaceR(0).Y
				tempx = ST.SurfaceR(0).X
				' In this branch the right side is higher, so DF_CL is positive unless the two Y
				' values are equal. Its angle is sampled at X + DF_CL/2 and X + DF_CL.
				DF_CL = Y_SURF_RIGHT - ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y
				If DF_CL > 0 Then
					eqLR = ST.SurfaceR(0).X + DF_CL / 2
					tempY = Y_Surface(MyN, eqLR, ST, MyW)
					eqLL = ST.SurfaceR(0).X + DF_CL
					tempBASEy = Y_Surface(MyN, eqLL, ST, MyW)
					eqSlopeL = System.Math.Atan((tempY - Y_SURF_RIGHT) / Math.Abs(eqLR - tempx)) * 180 / System.Math.PI
					eqSlopeR = System.Math.Atan((tempBASEy - Y_SURF_RIGHT) / Math.Abs(eqLL - tempx)) * 180 / System.Math.PI
					DF_ALPHA_L = (eqSlopeL + eqSlopeR) / 2
				End If
			End If
			' eqk value order: EQ_ax, EQ_ay negated, back-side angle, Fexc, front-side angle,
			' EQ_Gmed, EQkFlag clamped at 0, param_As, par_azk. Doubles are turned into text by
			' implicit conversion, so their format follows the current culture.
			Stringa = tempSpace & "eqk " & (ST.EQ_ax) & " " & (-ST.EQ_ay) & " " & (DF_ALPHA_L) & " " & (Fexc) & " " & (DG_ALPHA_L) & " " & (EQ_Gmed) & " " & (Math.Max(EQkFlag, 0)) & " " & (param_As) & " " & (par_azk) & vbCrLf
			If OptionIgnoreParatieCommentsB = True Then
			Else
				' The comment line shows EQ_ay as entered, positive upward, while the eqk line
				' carries it with the opposite sign.
				Stringa = Stringa & tempSpace & "*  SEISMIC Ax= " & (ST.EQ_ax) & ", Az(+UP)= " & (ST.EQ_ay) & vbCrLf
			End If
			'Wood method
			If ST.EQ_Method = 4 Then
				' For EQ_Method 4, CALC_EQ_Wood runs with the resolved keySide before PAR_ADD_WOOD
				' reads ST. PAR_ADD_WOOD's text is appended for every method.
				Call CALC_EQ_Wood(MyN, keySide, MyW, ST, GWT, MyI, MyB, tempUserCode, True, tempECHO, DS, False, "        ")
			End If

			temp_String_PreFixWood = PAR_ADD_WOOD(ST)
			Stringa = Stringa & tempSpace & temp_String_PreFixWood
		Else
			'--- (RIGHT SIDE) ---
			'-----------------------------------------------------------------------
			'preparo env per analisi seismic
			Dim iMax As Integer
			' Right-side branch: side detection, boring regeneration, friction sum and slope
			' angles repeat the left branch step for step, so a change to one branch usually needs
			' the same change in the other.
			iMax = ST.SurfaceL.GetUpperBound(0)
			Y_SURF_LEFT = ST.SurfaceL(iMax).Y
			Y_SURF_RIGHT = ST.SurfaceR(0).Y
			keySide = 0
			If Y_SURF_LEFT > Y_SURF_RIGHT Then
				keySide = -1
			ElseIf Y_SURF_LEFT < Y_SURF_RIGHT Then
				keySide = 1

			End If
			'forced
			If DS.UserDrivingSide = True Then
				keySide = DR_SideFinal
			End If
			If UseCustomLineMode = True Then
				If keySide <= 0 Then
					DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, MyW.X, DS, MyB, MySoils)
				Else
					DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, ST.SurfaceR(0).X, DS, MyB, MySoils)
				End If
			End If

			iExc_xx = Find_iExc(MyW, ST)
			If ST.EQ_Hexc = True Then
				cC = -1
				If keySide = -1 Then
					'sinistra: loop su strati
					If ST.UseWallFRA = True Then
						'teniamo conto di FRA mobilitato
						For ii = 0 To iExc_xx
							MYS = SoilAt_XYZ(MyN, MyW.X, MyW.EL(ii), ST, MyB, MyW, MySoils, tempUserCode, False, DS, False, False, False)
							'count only available layers
							If MyW.EL(ii) <= Y_SURF_LEFT Then
								cC = cC + 1
								If MYS.FR < 0 Then
								Else
									Fexc = Fexc + MYS.FR
								End If
							End If
						Next ii
						If cC < 0 Then
						Else
							Select Case MyW.DFrictionType
								Case 0
									Fexc = 0
								Case 1
									Fexc = Fexc * MyW.DFRP / (100 * (cC + 1))
								Case 2
									Fexc = (cC + 1) * MyW.DFR / Fexc
							End Select
						End If
					Else
						Fexc = 0 'no dead friction considered
					End If
				ElseIf keySide = 1 Then
					'destra
					cT = -1
					If keySide = 1 Then
						If ST.UseWallFRA = True Then
							'loop su strati
							For ii = 0 To iExc_xx
								MYS = SoilAt_XYZ(MyN, (MyW.X + MyW.W), MyW.EL(ii), ST, MyB, MyW, MySoils, tempUserCode, False, DS, False, False, False)
								If MyW.EL(ii) <= Y_SURF_RIGHT Then
									cT = cT + 1
									If MYS.FR < 0 Then
									Else
										Fexc = Fexc + MYS.FR
									End If
								End If
							Next ii
							If cT < 0 Then
							Else
								Select Case MyW.DFrictionType
									Case 0
										Fexc = 0
									Case 1
										Fexc = Fexc * MyW.DFRP / (100 * (cT + 1))
									Case 2
										Fexc = (cT + 1) * MyW.DFR / Fexc
								End Select
							End If
						Else
							Fexc = 0 'no dead friction considered
						End If
					End If
				End If
			End If

			Dim resultATTRITO As Double
			' resultATTRITO takes EQ_Ru exactly as param_As does in the left branch.
			resultATTRITO = ST.EQ_Ru
			EQkFlag = ST.EQ_kFlag

			Dim tempBeta As Double
			If ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y >= ST.SurfaceR(0).Y Then
				'	left BACKFILL
				Y_SURF_LEFT = ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y
				tempx = ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).X
				DF_CL = Y_SURF_LEFT - ST.SurfaceR(0).Y
				If DF_CL > 0 Then
					eqLR = ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).X - DF_CL / 2
					tempY = Y_Surface(MyN, eqLR, ST, MyW)
					eqLL = ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).X - DF_CL
					tempBASEy = Y_Surface(MyN, eqLL, ST, MyW)
					eqSlopeL = System.Math.Atan((tempY - Y_SURF_LEFT) / Math.Abs(eqLR - tempx)) * 180 / System.Math.PI
					eqSlopeR = System.Math.Atan((tempBASEy - Y_SURF_LEFT) / Math.Abs(eqLL - tempx)) * 180 / System.Math.PI
					DF_ALPHA_L = (eqSlopeL + eqSlopeR) / 2
				End If

				'	right FRONTFILL
				Y_SURF_RIGHT = ST.SurfaceR(0).Y
				tempx = ST.SurfaceR(0).X
				DG_CL = Math.Max(ST.SurfaceR(0).Y - MyW.Top - MyW.L, 0)
				If DG_CL > 0 Then
					eqLR = ST.SurfaceR(0).X + DG_CL / 2
					tempY = Y_Surface(MyN, eqLR, ST, MyW)
					eqLL = ST.SurfaceR(0).X + DG_CL
					tempBASEy = Y_Surface(MyN, eqLL, ST, MyW)
					eqSlopeL = System.Math.Atan((tempY - Y_SURF_RIGHT) / Math.Abs(eqLR - tempx)) * 180 / System.Math.PI
					eqSlopeR = System.Math.Atan((tempBASEy - Y_SURF_RIGHT) / Math.Abs(eqLL - tempx)) * 180 / System.Math.PI
					DG_ALPHA_L = (eqSlopeL + eqSlopeR) / 2
				End If
			Else
				'	left FRONTFILL

				Y_SURF_LEFT = ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y
				tempx = ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).X
				DG_CL = Y_SURF_LEFT - MyW.Top - MyW.L

				If DG_CL > 0 Then
					eqLR = ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).X - DG_CL / 2
					tempY = Y_Surface(MyN, eqLR, ST, MyW)
					eqLL = ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).X - DG_CL
					tempBASEy = Y_Surface(MyN, eqLL, ST, MyW)
					eqSlopeL = System.Math.Atan((tempY - Y_SURF_LEFT) / Math.Abs(eqLR - tempx)) * 180 / System.Math.PI
					eqSlopeR = System.Math.Atan((tempBASEy - Y_SURF_LEFT) / Math.Abs(eqLL - tempx)) * 180 / System.Math.PI
					DG_ALPHA_L = (eqSlopeL + eqSlopeR) / 2
				End If
				'	right BACKFILL
				Y_SURF_RIGHT = ST.SurfaceR(0).Y
				tempx = ST.SurfaceR(0).X
				DF_CL = Y_SURF_RIGHT - ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y
				If DF_CL > 0 Then
					eqLR = ST.SurfaceR(0).X + DF_CL / 2
					tempY = Y_Surface(MyN, eqLR, ST, MyW)
					eqLL = ST.SurfaceR(0).X + DF_CL
					tempBASEy = Y_Surface(MyN, eqLL, ST, MyW)
					eqSlopeL = System.Math.Atan((tempY - Y_SURF_RIGHT) / Math.Abs(eqLR - tempx)) * 180 / System.Math.PI
					eqSlopeR = System.Math.Atan((tempBASEy - Y_SURF_RIGHT) / Math.Abs(eqLL - tempx)) * 180 / System.Math.PI
					DF_ALPHA_L = (eqSlopeL + eqSlopeR) / 2
				End If
			End If
			' Same layout as the left-branch eqk line, except that EQkFlag is written without
			' clamping and the last value is tempBeta.
			Stringa = tempSpace & "eqk " & (ST.EQ_ax) & " " & (-ST.EQ_ay) & " " & (DF_ALPHA_L) & " " & (Fexc) & " " & (DG_ALPHA_L) & " " & (EQ_Gmed) & " " & (EQkFlag) & " " & (resultATTRITO) & " " & (tempBeta) & vbCrLf
			If OptionIgnoreParatieCommentsB = True Then
			Else
				Stringa = Stringa & tempSpace & "* SEISMIC Ax= " & (ST.EQ_ax) & ", Az(+UP)= " & (ST.EQ_ay) & vbCrLf
			End If
			'Wood method
			If ST.EQ_Method = 4 Then
				' Same Wood-method order as the left branch: CALC_EQ_Wood first, then
				' PAR_ADD_WOOD.
				Call CALC_EQ_Wood(MyN, keySide, MyW, ST, GWT, MyI, MyB, tempUserCode, True, tempECHO, DS, False, "        ")
			End If
			temp_String_PreFixWood = PAR_ADD_WOOD(ST)
			Stringa = Stringa & tempSpace & temp_String_PreFixWood
		End If

		PAR_GEN_EQ = Stringa

	End Function

	''' <summary>
	''' Writes "change" friction lines for layer nL1 at stage MyN. MyFRU and MyFRD are indexed
	''' (layer, stage), and MyFRB holds base values per layer. isSIDE -1 checks only u-frict, 1
	''' checks only d-frict and 0 checks both; any other value writes nothing. Example: MyFRU(2,3) =
	''' 28, MyFRU(2,2) = 30, isSIDE -1, LayerBaseDes "L" and wall name "W1" give tempSpace &amp;
	''' "change L2 u-frict 28 W1".
	''' </summary>
	Public Function PAR_CHANGE_FRICTION(ByRef IsCL() As Boolean, ByRef MyB As Boring, ByRef MyFRU(,) As Double, ByRef MyFRD(,) As Double, ByRef MyFRB() As Double, ByVal MyN As Integer, ByVal nL1 As Integer, ByVal isSIDE As Integer, ByRef tempSpace As String, ByRef MyWname As String, ByRef LayerBaseDes As String) As String
		PAR_CHANGE_FRICTION = vbNullString

		Dim Stringa As String = ""
		Dim Param_ID_STRING As String = ""

		If MyWname <> "" Then

			' The wall name is appended, after a space, only when it is non-empty.
			Param_ID_STRING = " " & MyWname

		End If

		Dim ii As Integer = nL1
		' Layers flagged in IsCL write nothing for this stage.
		If IsCL(ii) = True Then
			'current layer nL1
		Else
			Select Case isSIDE
				Case -1
					'driving on the left: active only
					Dim tempFCM As String
					If MyN = 0 Then
						' At stage 0 there is no previous column, so the value is compared with
						' the base friction. Later stages compare with column MyN - 1, so a line
						' appears only on a change.
						If MyFRB(ii) = MyFRU(ii, MyN) Then
							'friction not changed
						Else
							' Assigning the Double to a String relies on Option Strict Off and
							' formats the number with the current culture.
							tempFCM = MyFRU(ii, MyN)
							Stringa = Stringa & tempSpace & "change " & LayerBaseDes & ii & " u-frict " & tempFCM & Param_ID_STRING & vbCrLf
							Exit Select
						End If
					Else
						'previous friction
						If MyFRU(ii, MyN) = MyFRU(ii, MyN - 1) Then
							'friction not changed
						Else
							tempFCM = MyFRU(ii, MyN)
							Stringa = Stringa & tempSpace & "change " & LayerBaseDes & ii & " u-frict " & tempFCM & Param_ID_STRING & vbCrLf

							Exit Select
						End If
					End If
				' Both sides are checked independently, so this case can write zero, one or two
				' lines, u-frict first.
				Case 0
					'active+passive

					Dim tempFCM As String
					'active
					If MyN = 0 Then
						If MyFRB(ii) = MyFRU(ii, MyN) Then
							'friction not changed
						Else
							tempFCM = MyFRU(ii, MyN)
							Stringa = Stringa & tempSpace & "change " & LayerBaseDes & ii & " u-frict " & tempFCM & Param_ID_STRING & vbCrLf
						End If
					Else
						'previous friction
						If MyFRU(ii, MyN) = MyFRU(ii, MyN - 1) Then
							'friction not changed
						Else
							tempFCM = MyFRU(ii, MyN)
							Stringa = Stringa & tempSpace & "change " & LayerBaseDes & ii & " u-frict " & tempFCM & Param_ID_STRING & vbCrLf

						End If
					End If
					'passive
					Dim tempFCm1 As String
					' The passive check compares MyFRD with the same base array MyFRB used for the
					' active side.
					If MyN = 0 Then
						If MyFRB(ii) = MyFRD(ii, MyN) Then
							'friction not changed
						Else
							tempFCm1 = MyFRD(ii, MyN)
							Stringa = Stringa & tempSpace & "change " & LayerBaseDes & ii & " d-frict " & tempFCm1 & Param_ID_STRING & vbCrLf

						End If
					Else
						'previous friction
						If MyFRD(ii, MyN) = MyFRD(ii, MyN - 1) Then
							'friction not changed
						Else
							tempFCm1 = MyFRD(ii, MyN)
							Stringa = Stringa & tempSpace & "change " & LayerBaseDes & ii & " d-frict " & tempFCm1 & Param_ID_STRING & vbCrLf
						End If
					End If
				Case 1
					'driving on the right: passive only
					Dim tempFCm1 As String
					' Only the d-frict column is checked, against MyFRB at stage 0 and against the
					' previous stage after that.
					If MyN = 0 Then
						If MyFRB(ii) = MyFRD(ii, MyN) Then
							'friction not changed
						Else
							tempFCm1 = MyFRD(ii, MyN)
							Stringa = Stringa & tempSpace & "change " & LayerBaseDes & ii & " d-frict " & tempFCm1 & Param_ID_STRING & vbCrLf

							Exit Select
						End If
					Else
						'previous friction
						If MyFRD(ii, MyN) = MyFRD(ii, MyN - 1) Then
							'friction not changed
						Else
							tempFCm1 = MyFRD(ii, MyN)
							Stringa = Stringa & tempSpace & "change " & LayerBaseDes & ii & " d-frict " & tempFCm1 & Param_ID_STRING & vbCrLf

							Exit Select
						End If
					End If
			End Select
		End If

		' With no line built, the function keeps vbNullString (Nothing), which VB string
		' comparison treats as equal to "".
		If Stringa <> "" Then
			PAR_CHANGE_FRICTION = Stringa
		End If

	End Function

	''' <summary>
	''' Same rules as PAR_CHANGE_FRICTION, applied to cohesion. MyCU gives "u-cohe", MyCD gives
	''' "d-cohe" and MyCB holds the per-layer base values used at stage 0.
	''' </summary>
	Public Function PAR_CHANGE_COHE(ByRef IsCL() As Boolean, ByRef MyB As Boring, ByRef MyCU(,) As Double, ByRef MyCD(,) As Double, ByRef MyCB() As Double, ByVal MyN As Integer, ByVal nL1 As Integer, ByVal isSIDE As Integer, ByRef tempSpace As String, ByRef MyWname As String, ByRef LayerBaseDes As String) As String
		PAR_CHANGE_COHE = vbNullString

		Dim Stringa As String = ""
		Dim Param_ID_STRING As String = ""

		If MyWname <> "" Then

			Param_ID_STRING = " " & MyWname

		End If

		Dim ii As Integer = nL1
		' A layer flagged in IsCL writes no cohesion change.
		If IsCL(ii) = True Then
			'current layer nL1
		Else
			Select Case isSIDE
				Case -1
					'driving on the left: active only
					Dim temp_FC_M As String
					If MyN = 0 Then
						' Stage 0 compares with the base cohesion; later stages compare with
						' column MyN - 1.
						If MyCB(ii) = MyCU(ii, MyN) Then
							'cohesion not changed
						Else
							temp_FC_M = MyCU(ii, MyN)
							Stringa = Stringa & tempSpace & "change " & LayerBaseDes & ii & " u-cohe " & temp_FC_M & Param_ID_STRING & vbCrLf
							Exit Select
						End If
					Else
						'previous cohesion
						If MyCU(ii, MyN) = MyCU(ii, MyN - 1) Then
							'cohesion not changed
						Else
							temp_FC_M = MyCU(ii, MyN)
							Stringa = Stringa & tempSpace & "change " & LayerBaseDes & ii & " u-cohe " & temp_FC_M & Param_ID_STRING & vbCrLf

							Exit Select
						End If
					End If
				' Both cohesion sides are checked, and u-cohe comes before d-cohe when both
				' changed.
				Case 0
					'active+passive

					Dim temp_FC_M As String
					'active
					If MyN = 0 Then
						If MyCB(ii) = MyCU(ii, MyN) Then
							'cohesion not changed
						Else
							temp_FC_M = MyCU(ii, MyN)
							Stringa = Stringa & tempSpace & "change " & LayerBaseDes & ii & " u-cohe " & temp_FC_M & Param_ID_STRING & vbCrLf
						End If
					Else
						'previous cohesion
						If MyCU(ii, MyN) = MyCU(ii, MyN - 1) Then
							'cohesion not changed
						Else
							temp_FC_M = MyCU(ii, MyN)
							Stringa = Stringa & tempSpace & "change " & LayerBaseDes & ii & " u-cohe " & temp_FC_M & Param_ID_STRING & vbCrLf

						End If
					End If
					'passive
					Dim temp_FC_M1 As String
					If MyN = 0 Then
						If MyCB(ii) = MyCD(ii, MyN) Then
							'cohesion not changed
						Else
							temp_FC_M1 = MyCD(ii, MyN)
							Stringa = Stringa & tempSpace & "change " & LayerBaseDes & ii & " d-cohe " & temp_FC_M1 & Param_ID_STRING & vbCrLf

						End If
					Else
						'previous cohesion
						If MyCD(ii, MyN) = MyCD(ii, MyN - 1) Then
							'cohesion not changed
						Else
							temp_FC_M1 = MyCD(ii, MyN)
							Stringa = Stringa & tempSpace & "change " & LayerBaseDes & ii & " d-cohe " & temp_FC_M1 & Param_ID_STRING & vbCrLf
						End If
					End If
				Case 1
					'driving on the right: passive only
					Dim temp_FC_M1 As String
					If MyN = 0 Then
						' Driving on the right checks only MyCD, using the same stage-0 and
						' previous-stage rule.
						If MyCB(ii) = MyCD(ii, MyN) Then
							'cohesion not changed
						Else
							temp_FC_M1 = MyCD(ii, MyN)
							Stringa = Stringa & tempSpace & "change " & LayerBaseDes & ii & " d-cohe " & temp_FC_M1 & Param_ID_STRING & vbCrLf

							Exit Select
						End If
					Else
						'previous cohesion
						If MyCD(ii, MyN) = MyCD(ii, MyN - 1) Then
							'cohesion not changed
						Else
							temp_FC_M1 = MyCD(ii, MyN)
							Stringa = Stringa & tempSpace & "change " & LayerBaseDes & ii & " d-cohe " & temp_FC_M1 & Param_ID_STRING & vbCrLf

							Exit Select
						End If
					End If
			End Select
		End If

		' An unchanged layer leaves the result as vbNullString, so callers can append it without
		' adding a line.
		If Stringa <> "" Then
			PAR_CHANGE_COHE = Stringa
		End If

	End Function

End Module
