' Finds the soil properties at a point below a stage's ground surface, reduces them by partial
' factors from a soil code, and measures ground-surface slopes next to a wall. Each soil lookup
' works in the same order: get the surface height at X, pick the boring layer at elevation Z, use
' undrained strength for clay when the stage asks for it, divide c, PL and tan of the friction
' angles by the selected factors, and convert angles to radians last. The layer lookup repeats the
' same search but returns only the index. A separate routine sets at-rest spring stresses on the
' wall from vertical stress. The angle helpers read the stage's left and right surface polylines
' and return slopes in radians, or 0 when they find no match.
Option Strict Off
Option Explicit On

Partial Module ModMain
	'*************************************************************************************************************
	'*************************************************************************************************************

	Public Function SoilAt_XYZ_BASE(ByRef MyN As Integer, ByRef X As Double, ByRef Z As Double, ByRef DS As MOD_DesignSections.DesignSection, ByRef MyB As ModBorings.Boring, ByRef MySoils() As MODsoils.Soil, ByRef tempUserCode As MOD_SoilCodes.General_SoilCode, ByRef UseRadians As Boolean, ByRef UseSlopeSearchCode As Boolean, ByRef UseSoilNailMassB As Boolean) As MODsoils.Soil
		' This variant reads stage MyN from DS and gets the surface height from Y_SurfaceGeneral.
		' It also supports the soil nail mass factor set and scales PL. The result starts from
		' zeroed fields, so a point above the surface returns with c, FR, gd and gt all 0.
		Dim ISOIL As Integer
		Dim M As Integer
		Dim F_C As Double
		Dim F_Su As Double
		Dim F_FR As Double
		Dim F_PL As Double
		Dim Fs_Cv As Double
		Dim ytemp As Double

		SoilAt_XYZ_BASE.c = 0
		SoilAt_XYZ_BASE.FR = 0
		SoilAt_XYZ_BASE.gd = 0
		SoilAt_XYZ_BASE.gt = 0
		SoilAt_XYZ_BASE.c = 0
		'----------------------------------------
		'search the soil
		'----------------------------------------
		ytemp = Y_SurfaceGeneral(MyN, X, DS)
		' The surface test includes equality, so a point exactly on the ground still gets a soil.
		' LayerAt_XYZ_BASE uses a strict test instead.
		If Z <= ytemp Then
			ISOIL = 1
			' Keeps the last M for which Z < EL(M), and falls back to 1 when no elevation lies
			' above Z. Example: EL(1)=10, EL(2)=5, EL(3)=0 and Z=3 give 1, then 2, and nothing
			' after that, so ISOIL=2.
			For M = 1 To MyB.Nlayers
				If Z < MyB.EL(M) Then ISOIL = M
			Next M
			' The whole soil record is copied first. The undrained switch below then only
			' overrides c and FR for clay.
			SoilAt_XYZ_BASE = MySoils(MyB.Layers(ISOIL))
			'----------------------------------------
			'Apply the UNDRAINED ANALYSIS CONDITION
			'----------------------------------------
			If MySoils(MyB.Layers(ISOIL)).IsClay Then
				' Mode 0 keeps the drained c and FR. Mode 1 sets FR=0 and c=Su for every clay.
				' Mode 2 does so only for clays flagged undrained. Any other value leaves the
				' copied values unchanged.
				Select Case DS.Stages(MyN).UndrainedAnalysis
					Case 0 'do nothing
						SoilAt_XYZ_BASE.c = MySoils(MyB.Layers(ISOIL)).c
						SoilAt_XYZ_BASE.FR = MySoils(MyB.Layers(ISOIL)).FR
					Case 1 'always consider soil in undrained condition
						SoilAt_XYZ_BASE.FR = 0
						SoilAt_XYZ_BASE.c = MySoils(MyB.Layers(ISOIL)).Su
					Case 2
						If MySoils(MyB.Layers(ISOIL)).IsUndrained Then
							SoilAt_XYZ_BASE.FR = 0
							SoilAt_XYZ_BASE.c = MySoils(MyB.Layers(ISOIL)).Su
						End If
				End Select
			End If
		Else
			Exit Function
		End If

		'----------------------------------------
		'apply the soil code
		'----------------------------------------
		If (DS.Stages(0).UseMultipleCodes = False And UseSlopeSearchCode = True) OrElse (SoilAt_XYZ_BASE.UseInVariation And DS.Stages(MyN).SoilCode_Use And (DS.Stages(0).UseMultipleCodes = False)) Then
			If DS.Stages(0).UseMultipleCodes = False And UseSlopeSearchCode = True Then
				'do nothing !!!! -> this is dealt with somewhere else
			Else
				'use SoilCode factor
				F_C = 1
				F_Su = 1
				F_FR = 1
				F_PL = 1
				Fs_Cv = 1
				' The nail-mass set replaces the friction, cohesion and Su factors but keeps the
				' ordinary F_PL.
				If UseSoilNailMassB = False Then
					F_FR = SoilCodes(DS.Stages(MyN).SoilCode_Index).S(DS.Stages(MyN).SoilCode_Case).F_Fr
					F_C = SoilCodes(DS.Stages(MyN).SoilCode_Index).S(DS.Stages(MyN).SoilCode_Case).F_C
					F_Su = SoilCodes(DS.Stages(MyN).SoilCode_Index).S(DS.Stages(MyN).SoilCode_Case).F_Su
					F_PL = SoilCodes(DS.Stages(MyN).SoilCode_Index).S(DS.Stages(MyN).SoilCode_Case).F_PL
				Else
					F_FR = SoilCodes(DS.Stages(MyN).SoilCode_Index).S(DS.Stages(MyN).SoilCode_Case).F_FrNailM
					F_C = SoilCodes(DS.Stages(MyN).SoilCode_Index).S(DS.Stages(MyN).SoilCode_Case).F_CnailM
					F_Su = SoilCodes(DS.Stages(MyN).SoilCode_Index).S(DS.Stages(MyN).SoilCode_Case).F_SuNailM
					F_PL = SoilCodes(DS.Stages(MyN).SoilCode_Index).S(DS.Stages(MyN).SoilCode_Case).F_PL
				End If
			End If

			' This block is only reached with multiple codes off. Its strength factors come from
			' the DS.SlopeSR(0) case, while F_PL still comes from the stage code.
			If UseSlopeSearchCode = True Then
				Fs_Cv = 1
				F_PL = SoilCodes(DS.Stages(MyN).SoilCode_Index).S(DS.Stages(MyN).SoilCode_Case).F_PL
				If UseSoilNailMassB = False Then
					F_FR = SoilCodes(DS.SlopeSR(0).SoilCode_Index).S(DS.SlopeSR(0).SoilCode_Case).F_Fr
					F_C = SoilCodes(DS.SlopeSR(0).SoilCode_Index).S(DS.SlopeSR(0).SoilCode_Case).F_C
					F_Su = SoilCodes(DS.SlopeSR(0).SoilCode_Index).S(DS.SlopeSR(0).SoilCode_Case).F_Su
				Else
					F_FR = SoilCodes(DS.SlopeSR(0).SoilCode_Index).S(DS.SlopeSR(0).SoilCode_Case).F_FrNailM
					F_C = SoilCodes(DS.SlopeSR(0).SoilCode_Index).S(DS.SlopeSR(0).SoilCode_Case).F_CnailM
					F_Su = SoilCodes(DS.SlopeSR(0).SoilCode_Index).S(DS.SlopeSR(0).SoilCode_Case).F_SuNailM
				End If
			End If

			'==Check if the soil is clay
			If MySoils(MyB.Layers(ISOIL)).IsClay Then
				' c was replaced by Su wherever the soil is treated as undrained above. It is
				' therefore divided by F_Su in those cases and by F_C otherwise.
				Select Case DS.Stages(MyN).UndrainedAnalysis
					Case 0 'do nothing
						Fs_Cv = F_C
					Case 1 'always consider soil in undrained condition
						Fs_Cv = F_Su
					Case 2
						If MySoils(MyB.Layers(ISOIL)).IsUndrained Then
							Fs_Cv = F_Su
						Else
							Fs_Cv = F_C
						End If
				End Select
				' For clay, the stored FRcv and FRpeak are factored in place, and the factor
				' divides tan of the angle, not the angle itself. Example: 30 degrees with
				' F_FR=1.25 gives atan(0.5774/1.25), about 24.8 degrees.
				SoilAt_XYZ_BASE.FRcv = (Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FRcv * Math.PI / 180) / F_FR)) * 180 / Math.PI
				SoilAt_XYZ_BASE.FRpeak = (Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FRpeak * Math.PI / 180) / F_FR)) * 180 / Math.PI
			Else
				Fs_Cv = F_C
				' For non-clay soil, FRcv and FRpeak are both rebuilt from the unfactored FR. This
				' must happen before FR itself is factored, or the factor would apply twice.
				SoilAt_XYZ_BASE.FRcv = (Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FR * Math.PI / 180) / F_FR)) * 180 / Math.PI
				SoilAt_XYZ_BASE.FRpeak = (Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FR * Math.PI / 180) / F_FR)) * 180 / Math.PI
			End If
			'----AT RESIDUAL STRENGTH ---
			SoilAt_XYZ_BASE.FR = (Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FR * Math.PI / 180) / F_FR)) * 180 / Math.PI
			'-----------------------------
			SoilAt_XYZ_BASE.c = SoilAt_XYZ_BASE.c / Fs_Cv
			' PL is scaled only on this path; the user-code branch leaves it as read.
			SoilAt_XYZ_BASE.PL = SoilAt_XYZ_BASE.PL / F_PL
		Else
			'------------------------------------------
			'do nothing and use the USER DEFINED CODE
			'------------------------------------------
			If SoilAt_XYZ_BASE.UseInVariation And DS.Stages(0).UseMultipleCodes Then
				'use SoilCode factor
				F_C = 1
				F_Su = 1
				F_FR = 1
				F_PL = 1
				Fs_Cv = 1
				' The user code supplies factors only from its case S(0), and only when multiple
				' codes are on and the soil is marked for variation. Otherwise the soil is
				' returned unfactored.
				If UseSoilNailMassB = False Then
					F_FR = tempUserCode.S(0).F_Fr
					F_C = tempUserCode.S(0).F_C
					F_Su = tempUserCode.S(0).F_Su
				Else
					F_FR = tempUserCode.S(0).F_FrNailM
					F_C = tempUserCode.S(0).F_CnailM
					F_Su = tempUserCode.S(0).F_SuNailM
				End If

				'==Check if the soil is clay
				If MySoils(MyB.Layers(ISOIL)).IsClay Then
					Select Case DS.Stages(MyN).UndrainedAnalysis
						Case 0 'do nothing
							Fs_Cv = F_C
						Case 1 'always consider soil in undrained condition
							Fs_Cv = F_Su
						Case 2
							If MySoils(MyB.Layers(ISOIL)).IsUndrained Then
								Fs_Cv = F_Su
							Else
								Fs_Cv = F_C
							End If
					End Select
					SoilAt_XYZ_BASE.FRcv = (Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FRcv * Math.PI / 180) / F_FR)) * 180 / Math.PI
					SoilAt_XYZ_BASE.FRpeak = (Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FRpeak * Math.PI / 180) / F_FR)) * 180 / Math.PI
				Else
					Fs_Cv = F_C
					SoilAt_XYZ_BASE.FRcv = (Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FR * Math.PI / 180) / F_FR)) * 180 / Math.PI
					SoilAt_XYZ_BASE.FRpeak = (Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FR * Math.PI / 180) / F_FR)) * 180 / Math.PI
				End If
				'----AT RESIDUAL STRENGTH ---
				SoilAt_XYZ_BASE.FR = (Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FR * Math.PI / 180) / F_FR)) * 180 / Math.PI
				'-----------------------------
				SoilAt_XYZ_BASE.c = SoilAt_XYZ_BASE.c / Fs_Cv
			End If
		End If

		' All factoring above is done in degrees, so this conversion has to stay last. c and PL
		' are not affected.
		If UseRadians = True Then
			SoilAt_XYZ_BASE.FR *= Math.PI / 180
			SoilAt_XYZ_BASE.FRcv *= Math.PI / 180
			SoilAt_XYZ_BASE.FRpeak *= Math.PI / 180
		End If

	End Function


	'*************************************************************************************************************
	'*************************************************************************************************************

	Public Function SoilAt_XYZ_BASE(ByVal MyN As Integer, ByVal X As Double, ByVal Z As Double, ByRef MyST As Stage, ByRef MyB As ModBorings.Boring, ByRef MyW As Wall, ByRef MySoils() As MODsoils.Soil, ByRef tempUserCode As MOD_SoilCodes.General_SoilCode, ByRef UseRadians As Boolean, ByRef UseSlopeSearchCode As Boolean, ByRef SL As MOD_SlopeStabl.SlopeSearch) As MODsoils.Soil
		' This variant takes the Stage and Wall directly, gets the surface height from Y_Surface
		' and reads slope search factors from SL. It has no nail-mass option and does not scale
		' PL.
		Dim ISOIL As Integer
		Dim M As Integer
		Dim F_C As Double
		Dim F_Su As Double
		Dim F_FR As Double
		Dim Fs_Cv As Double
		Dim ytemp As Double

		SoilAt_XYZ_BASE.c = 0
		SoilAt_XYZ_BASE.FR = 0
		SoilAt_XYZ_BASE.gd = 0
		SoilAt_XYZ_BASE.gt = 0
		'----------------------------------------
		'search the soil
		'----------------------------------------
		ytemp = Y_Surface(MyN, X, MyST, MyW)
		' There is no early exit here. For a point above the surface, ISOIL stays 0 and the
		' code-factor step below still runs on the zeroed result.
		If Z <= ytemp Then
			ISOIL = 1
			' At or above EL(1), the first layer is taken directly. Below it, the loop starts at
			' 0, but since Z < EL(1) there, M=1 always overwrites a hit at M=0.
			If Z >= MyB.EL(1) Then ' the value of 1 is correct as is the MAX ELEVATION !!!
			Else
				For M = 0 To MyB.Nlayers
					If Z < MyB.EL(M) Then ISOIL = M
				Next M
			End If

			SoilAt_XYZ_BASE = MySoils(MyB.Layers(ISOIL))
			'----------------------------------------
			'Apply the UNDRAINED ANALYSIS CONDITION
			'----------------------------------------
			If MySoils(MyB.Layers(ISOIL)).IsClay Then
				Select Case MyST.UndrainedAnalysis
					Case 0 'do nothing
						SoilAt_XYZ_BASE.c = MySoils(MyB.Layers(ISOIL)).c
						SoilAt_XYZ_BASE.FR = MySoils(MyB.Layers(ISOIL)).FR
					Case 1 'always consider soil in undrained condition
						SoilAt_XYZ_BASE.FR = 0
						SoilAt_XYZ_BASE.c = MySoils(MyB.Layers(ISOIL)).Su
					Case 2
						If MySoils(MyB.Layers(ISOIL)).IsUndrained Then
							SoilAt_XYZ_BASE.FR = 0
							SoilAt_XYZ_BASE.c = MySoils(MyB.Layers(ISOIL)).Su
						End If
				End Select
			End If

		End If

		'----------------------------------------
		'apply the soil code
		'----------------------------------------
		If (MyST.UseMultipleCodes = False And UseSlopeSearchCode = True) OrElse (SoilAt_XYZ_BASE.UseInVariation And MyST.SoilCode_Use And (MyST.UseMultipleCodes = False)) Then
			' With multiple codes off and the slope search code requested, the stage factors are
			' skipped and the SL case supplies all three factors.
			If MyST.UseMultipleCodes = False And UseSlopeSearchCode = True Then
			Else
				'======================================================================================================================================
				'use SoilCode factor
				F_C = 1
				F_Su = 1
				F_FR = 1
				Fs_Cv = 1
				F_FR = SoilCodes(MyST.SoilCode_Index).S(MyST.SoilCode_Case).F_Fr
				F_C = SoilCodes(MyST.SoilCode_Index).S(MyST.SoilCode_Case).F_C
				F_Su = SoilCodes(MyST.SoilCode_Index).S(MyST.SoilCode_Case).F_Su
			End If
			If UseSlopeSearchCode = True Then
				Fs_Cv = 1
				F_FR = SoilCodes(SL.SoilCode_Index).S(SL.SoilCode_Case).F_Fr
				F_C = SoilCodes(SL.SoilCode_Index).S(SL.SoilCode_Case).F_C
				F_Su = SoilCodes(SL.SoilCode_Index).S(SL.SoilCode_Case).F_Su
			End If
			'----------------------------------------
			'----------------------------------------
			'Check if the soil is clay
			If MySoils(MyB.Layers(ISOIL)).IsClay Then
				Select Case MyST.UndrainedAnalysis
					Case 0 'do nothing
						Fs_Cv = F_C
					Case 1 'always consider soil in undrained condition
						Fs_Cv = F_Su
					Case 2
						If MySoils(MyB.Layers(ISOIL)).IsUndrained Then
							Fs_Cv = F_Su
						Else
							Fs_Cv = F_C
						End If
				End Select
				SoilAt_XYZ_BASE.FRcv = (Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FRcv * Math.PI / 180) / F_FR)) * 180 / Math.PI
				SoilAt_XYZ_BASE.FRpeak = (Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FRpeak * Math.PI / 180) / F_FR)) * 180 / Math.PI
			Else
				Fs_Cv = F_C
				SoilAt_XYZ_BASE.FRcv = (Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FR * Math.PI / 180) / F_FR)) * 180 / Math.PI
				SoilAt_XYZ_BASE.FRpeak = (Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FR * Math.PI / 180) / F_FR)) * 180 / Math.PI
			End If
			'----AT RESIDUAL STRENGTH ---
			SoilAt_XYZ_BASE.FR = (Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FR * Math.PI / 180) / F_FR)) * 180 / Math.PI
			'-----------------------------
			SoilAt_XYZ_BASE.c = SoilAt_XYZ_BASE.c / Fs_Cv
		Else
			'------------------------------------------
			'do nothing and use the USER DEFINED CODE
			'------------------------------------------
			If SoilAt_XYZ_BASE.UseInVariation And MyST.UseMultipleCodes Then
				'use SoilCode factor
				F_C = 1
				F_Su = 1
				F_FR = 1
				Fs_Cv = 1
				F_FR = tempUserCode.S(0).F_Fr
				F_C = tempUserCode.S(0).F_C
				F_Su = tempUserCode.S(0).F_Su
				'Check if the soil is clay
				If MySoils(MyB.Layers(ISOIL)).IsClay Then
					Select Case MyST.UndrainedAnalysis
						Case 0 'do nothing
							Fs_Cv = F_C
						Case 1 'always consider soil in undrained condition
							Fs_Cv = F_Su
						Case 2
							If MySoils(MyB.Layers(ISOIL)).IsUndrained Then
								Fs_Cv = F_Su
							Else
								Fs_Cv = F_C
							End If
					End Select
					SoilAt_XYZ_BASE.FRcv = (Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FRcv * Math.PI / 180) / F_FR)) * 180 / Math.PI
					SoilAt_XYZ_BASE.FRpeak = (Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FRpeak * Math.PI / 180) / F_FR)) * 180 / Math.PI
				Else
					Fs_Cv = F_C
					SoilAt_XYZ_BASE.FRcv = (Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FR * Math.PI / 180) / F_FR)) * 180 / Math.PI
					SoilAt_XYZ_BASE.FRpeak = (Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FR * Math.PI / 180) / F_FR)) * 180 / Math.PI
				End If
				'----AT RESIDUAL STRENGTH ---
				SoilAt_XYZ_BASE.FR = (Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FR * Math.PI / 180) / F_FR)) * 180 / Math.PI
				'-----------------------------
				SoilAt_XYZ_BASE.c = SoilAt_XYZ_BASE.c / Fs_Cv
			End If
		End If



		If UseRadians = True Then
			SoilAt_XYZ_BASE.FR *= Math.PI / 180
			SoilAt_XYZ_BASE.FRcv *= Math.PI / 180
			SoilAt_XYZ_BASE.FRpeak *= Math.PI / 180
		End If

	End Function

	''' <summary>
	''' Returns the boring layer index rather than a soil, or -1 when Z is at or above the surface.
	''' Because the test is strict, a point exactly on the surface gives -1.
	''' </summary>
	Public Function LayerAt_XYZ_BASE(ByVal MyN As Integer, ByVal X As Double, ByVal Z As Double, ByRef MyST As Stage, ByRef MyB As ModBorings.Boring, ByRef MyW As Wall) As Integer
		'----------------------------------------
		'search the soil
		'----------------------------------------
		Dim ISOIL As Integer
		Dim M As Integer
		Dim ytemp As Double
		ISOIL = -1
		ytemp = Y_Surface(MyN, X, MyST, MyW)
		If Z < ytemp Then
			ISOIL = 1
			' The loop starts at 0, so Z below EL(0) but not below EL(1) gives 0. Otherwise the
			' result is the last M with Z < EL(M), falling back to 1.
			For M = 0 To MyB.Nlayers
				If Z < MyB.EL(M) Then ISOIL = M
			Next M
			LayerAt_XYZ_BASE = ISOIL
		Else
			LayerAt_XYZ_BASE = ISOIL
		End If
	End Function

	Public Function Set_WallStresses_AtRest(ByVal MyN As Integer, ByRef MyW As Wall, ByVal LeftSpr As Boolean, ByVal RightSpr As Boolean)
		Dim M As Integer
		If LeftSpr = True Then
			For M = 0 To MyW.Nd
				MyW.SpLI(M).So(MyN) = MyW.SvL(M, MyN) * MyW.SpLI(M).Ko
				MyW.SpLJ(M).So(MyN) = MyW.SvL(M, MyN) * MyW.SpLJ(M).Ko
			Next M
		End If
		If RightSpr = True Then
			For M = 0 To MyW.Nd
				MyW.SpRI(M).So(MyN) = MyW.SvR(M, MyN) * MyW.SpRI(M).Ko
				MyW.SpRJ(M).So(MyN) = MyW.SvR(M, MyN) * MyW.SpRJ(M).Ko
			Next M
		End If
	End Function

	''' <summary>
	''' Returns the angle in radians from the surface at X to the nearest vertex on the chosen side,
	''' positive when that vertex is higher. Looking left, it searches SurfaceL for X in (X_I,
	''' X_I+1] and takes vertex I, then tries SurfaceR. Looking right, it searches SurfaceR for X in
	''' [X_I, X_I+1) and takes vertex I+1, then tries SurfaceL. The strict bounds keep X1 different
	''' from X, so the divisor is never zero. Example: X=5, vertex (2, 4) and surface height 1 give
	''' atan(3/3)=0.785.
	''' </summary>
	Public Function SurfaceAngle_AtX(ByRef MyN As Integer, ByRef MyW As Wall, ByRef ST As Stage, ByRef LookLeft As Boolean, ByRef X As Double) As Double
		Dim y1, X1, X2, y2 As Double
		SurfaceAngle_AtX = 0
		Try
			y1 = Y_Surface(MyN, X, ST, MyW)
			Dim I As Integer
			If LookLeft = True Then
				For I = 0 To ST.SurfaceL.GetUpperBound(0) - 1
					If ST.SurfaceL(I).X < X And ST.SurfaceL(I + 1).X >= X Then
						X1 = ST.SurfaceL(I).X
						y2 = ST.SurfaceL(I).Y
						GoTo Fine
					End If
				Next
				For I = 0 To ST.SurfaceR.GetUpperBound(0) - 1
					If ST.SurfaceR(I).X < X And ST.SurfaceR(I + 1).X >= X Then
						X1 = ST.SurfaceR(I).X
						y2 = ST.SurfaceR(I).Y
						GoTo Fine
					End If
				Next
			Else

				For I = 0 To ST.SurfaceR.GetUpperBound(0) - 1
					If ST.SurfaceR(I).X <= X And ST.SurfaceR(I + 1).X > X Then
						X1 = ST.SurfaceR(I + 1).X
						y2 = ST.SurfaceR(I + 1).Y
						GoTo Fine
					End If
				Next
				For I = 0 To ST.SurfaceL.GetUpperBound(0) - 1
					If ST.SurfaceL(I).X <= X And ST.SurfaceL(I + 1).X > X Then
						X1 = ST.SurfaceL(I + 1).X
						y2 = ST.SurfaceL(I + 1).Y
						GoTo Fine
					End If
				Next
			End If
			' Reached only when neither polyline has a segment around X, so the result stays 0.
			Exit Function
Fine:
			SurfaceAngle_AtX = Math.Atan((y2 - y1) / Math.Abs(X1 - X))
		Catch ex As Exception
		End Try
	End Function

	''' <summary>
	''' Signed chord angle in radians between the surface heights at X1 and X2, positive when the
	''' surface rises toward X2. Floating-point division does not throw, so X1=X2 gives atan of NaN
	''' or an infinity rather than reaching the Catch.
	''' </summary>
	Public Function SurfaceAngle_X1X2(ByRef MyN As Integer, ByRef X1 As Double, ByRef X2 As Double, ByRef ST As Stage, ByRef MyW As Wall) As Double
		Dim Y1, Y2 As Double
		Try
			Y1 = Y_Surface(MyN, X1, ST, MyW)
			Y2 = Y_Surface(MyN, X2, ST, MyW)
			SurfaceAngle_X1X2 = Math.Atan((Y2 - Y1) / (X2 - X1))
		Catch ex As Exception
		End Try
	End Function


	''' <summary>
	''' AlphaRad is the chord angle from the first to the last vertex of the chosen polyline. On the
	''' left it is positive when the surface falls toward the end; on the right, when it rises
	''' toward the end. The vertices are copied for PointsBelongToLine with MyLOI=3, and its answer
	''' is returned. On False or any exception, AlphaRad is reset to 0.
	''' </summary>
	Public Function SingleStageSurfaceAlpha(ByRef AlphaRad As Double, ByRef ST As Stage, ByVal LookLeft As Boolean) As Boolean
		' iendline and i are Doubles, hence the CInt on every index.
		Dim iendline, i As Double
		Dim pathX(), pathY() As Double
		Dim MyLOI As Integer
		SingleStageSurfaceAlpha = False : MyLOI = 3
		Try
			'----------------------
			If LookLeft = True Then
				iendline = ST.SurfaceL.GetUpperBound(0)
				AlphaRad = Math.Atan((ST.SurfaceL(0).Y - ST.SurfaceL(CInt(iendline)).Y) / Math.Abs(ST.SurfaceL(CInt(iendline)).X - ST.SurfaceL(0).X))
				ReDim pathX(CInt(iendline)), pathY(CInt(iendline))
				For i = 0 To iendline
					pathX(CInt(i)) = ST.SurfaceL(CInt(i)).X
					pathY(CInt(i)) = ST.SurfaceL(CInt(i)).Y
				Next i
				SingleStageSurfaceAlpha = PointsBelongToLine(ST.SurfaceL(0).X, ST.SurfaceL(0).Y, ST.SurfaceL(CInt(iendline)).X, ST.SurfaceL(CInt(iendline)).Y, pathX, pathY, MyLOI)
			Else
				iendline = ST.SurfaceR.GetUpperBound(0)
				AlphaRad = Math.Atan((ST.SurfaceR(CInt(iendline)).Y - ST.SurfaceR(0).Y) / Math.Abs(ST.SurfaceR(CInt(iendline)).X - ST.SurfaceR(0).X))
				ReDim pathX(CInt(iendline)), pathY(CInt(iendline))
				For i = 0 To iendline
					pathX(CInt(i)) = ST.SurfaceR(CInt(i)).X
					pathY(CInt(i)) = ST.SurfaceR(CInt(i)).Y
				Next i
				SingleStageSurfaceAlpha = PointsBelongToLine(ST.SurfaceR(0).X, ST.SurfaceR(0).Y, ST.SurfaceR(CInt(iendline)).X, ST.SurfaceR(CInt(iendline)).Y, pathX, pathY, MyLOI)
			End If
		Catch ex As Exception
		End Try
		If SingleStageSurfaceAlpha = False Then AlphaRad = 0
	End Function


	''' <summary>
	''' Same as the overload above, but the chord runs between Xbase and the far end of the
	''' polyline. Find_Path_surfaceY_at_x returns yout, the surface height at Xbase, and inOut, the
	''' index where the vertex list is split.
	''' </summary>
	Public Function SingleStageSurfaceAlpha(ByRef AlphaRad As Double, ByRef ST As Stage, ByVal LookLeft As Boolean, ByRef Xbase As Double) As Boolean
		Dim pathX(), pathY() As Double
		Dim iendline As Integer
		Dim pathXout(), pathYout() As Double
		Dim inOut, i, j, k As Integer
		Dim yout As Double
		Dim MyLOI As Integer
		SingleStageSurfaceAlpha = False : MyLOI = 3
		Try
			If LookLeft = True Then
				iendline = ST.SurfaceL.GetUpperBound(0)
				ReDim pathX(iendline), pathY(iendline)
				For i = 0 To iendline
					pathX(i) = ST.SurfaceL(i).X
					pathY(i) = ST.SurfaceL(i).Y
				Next
				Call Find_Path_surfaceY_at_x(pathX, pathY, Xbase, yout, inOut)
				' Keeps vertices 0..inOut and adds (Xbase, yout) after them. Example: inOut=1
				' keeps points 0 and 1 and makes point 2 the Xbase point, so the chord runs from
				' vertex 0 to Xbase.
				ReDim Preserve pathX(inOut + 1), pathY(inOut + 1)
				pathX(inOut + 1) = Xbase
				pathY(inOut + 1) = yout
				iendline = pathX.GetUpperBound(0)
				AlphaRad = Math.Atan((pathY(0) - pathY(CInt(iendline))) / Math.Abs(pathX(CInt(iendline)) - pathX(0)))
				SingleStageSurfaceAlpha = PointsBelongToLine(ST.SurfaceL(0).X, ST.SurfaceL(0).Y, ST.SurfaceL(CInt(iendline)).X, ST.SurfaceL(CInt(iendline)).Y, pathX, pathY, MyLOI)
			Else
				iendline = ST.SurfaceR.GetUpperBound(0)
				ReDim pathX(iendline), pathY(iendline)
				For i = 0 To iendline
					pathX(i) = ST.SurfaceR(i).X
					pathY(i) = ST.SurfaceR(i).Y
				Next
				Call Find_Path_surfaceY_at_x(pathX, pathY, Xbase, yout, inOut)
				' The right path starts at (Xbase, yout) and keeps vertices inOut+1 through the
				' end. Example: iendline=4 and inOut=1 give k=3, and vertices 4, 3 and 2 go to
				' slots 3, 2 and 1.
				k = iendline - inOut
				ReDim pathXout(k), pathYout(k)
				iendline = pathX.GetUpperBound(0)
				For i = iendline To inOut + 1 Step -1
					pathXout(i - inOut) = pathX(i)
					pathYout(i - inOut) = pathY(i)
				Next i
				pathXout(0) = Xbase
				pathYout(0) = yout
				' Chord from the Xbase point to the last vertex, positive when the end is higher.
				AlphaRad = Math.Atan((pathYout(k) - pathYout(0)) / Math.Abs(pathXout(k) - pathXout(0)))
				SingleStageSurfaceAlpha = PointsBelongToLine(ST.SurfaceR(0).X, ST.SurfaceR(0).Y, ST.SurfaceR(CInt(iendline)).X, ST.SurfaceR(CInt(iendline)).Y, pathXout, pathYout, MyLOI)
			End If
		Catch ex As Exception
		End Try
		If SingleStageSurfaceAlpha = False Then AlphaRad = 0
	End Function


End Module
