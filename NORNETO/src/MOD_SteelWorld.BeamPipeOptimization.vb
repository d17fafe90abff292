' Both routines pick a steel section for one member by building many candidate sections, running
' them through a single batch design check, and letting the user choose among the passing ones.
' Optimize_Steel_Pipe builds tube candidates from a grid of diameters and thicknesses, or from
' thicknesses alone when the diameter is kept. Optimize_Steel_Beam loads candidates from the steel
' member database and drops those whose flange is too thin for the bending moment. In both,
' parallel arrays share one candidate index: section, load copy, check settings, weight and
' designation. A candidate passes when its StressCheck lies in (0, 1], and the chosen candidate is
' written back into the ByRef MyS and MyB.
Imports System.Math
Imports System.Data.OleDb
Imports NORNETO.MODprojectInfo
Imports NORNETO.MOD_SteelBeams
Imports NORNETO.MOD_SteelCodes
Imports NORNETO.MODmbrOPT
Imports NORNETO.MOD_STAADpro
Imports NORNETO.MOD_RC_DESIGN_COMMANDS
Imports NORNETO.Mod_Math
Imports NORNETO.MOD_Materials
Imports NORNETO.MOD_RC_DESIGN
Imports NORNETO.MOD_WoodWorld

Partial Module MOD_SteelWorld

	Partial Public Class SteelWorld
		''' <summary>
		''' Selects the most economic size of a Pipe
		''' </summary>
		''' <param name="KeepSameRadius">If True, the original tube diameter is kept and only the tube thickness is modified.</param>
		''' <param name="Dmax">Maximum diameter allowed.</param>
		''' <param name="Dmin">Minimum diameter allowed.</param>
		''' <param name="DR">Increment in diameters to be used between Dmin and Dmax.</param>
		''' <param name="Tmin">Minimum tube thickness allowed</param>
		''' <param name="Tmax">Maximum tube thickness allowed</param>
		''' <param name="DT">Increment of tube thickness to be used between Tmin and Tmax.</param>
		Public Function Optimize_Steel_Pipe(ByRef MyS As SteelBeam, ByRef MyL As BeamLoad, ByRef MyB As Beam_Check, ByRef MyResult As String, _
		 ByRef MyC As Steel_Code, ByVal KeepSameRadius As Boolean, ByVal KeepWithinLimits As Boolean, ByVal Dmax As Double, ByVal Dmin As Double, _
		 ByVal DR As Double, ByVal Tmin As Double, ByVal Tmax As Double, ByVal DT As Double, ByRef MyU As Integer, ByRef MyI As ProjectInformation, _
		 ByRef SteelMatIndex As Integer, ByRef FS_DL As Double, ByVal tempDir As String, ByVal JobName As String) As Boolean

			Dim j As Integer
			Dim L As Integer
			Dim m As Integer
			Dim n As Integer
			Dim K As Integer
			Dim N2 As Integer
			Dim MYDES As String()
			Dim Myt As Double()
			Dim Myd As Double()
			Dim WX As Double()
			Dim TF As Double()
			Dim k1 As Boolean()
			Dim MyLoad As BeamLoad()
			Dim MyName As String
			Dim ok As Boolean = False
			Dim WFT As Double
			Dim Md As Double
			Dim Mt As Double
			' WFT turns a cross-sectional area into the weight W = A * WFT. When MyU >= 2 it is
			' rebuilt from ConvLD and the ratio of UnitConvert weights between index 1 and the
			' project's unit system.
			WFT = 3.4027777777777777
			Dim TheUnit As UnitConversion
			If MyU >= 2 Then
				WFT = 222.46
				WFT /= 0.028316846592000004
				WFT /= MyI.ConvLD ^ 2
				WFT *= 0.00980665 * UnitConvert(1).W / UnitConvert(MyI.UnitSystem - 1).W
			End If
			' TheUnit is assigned only when MyU >= 2, and the step defaults below read it only
			' when MyU > 2.
			If MyU >= 2 Then TheUnit = DetermineUnitConvertor(UnitConvert(0), UnitConvert(MyU - 1))
			' qcount ends as the upper bound of every candidate array, which is the candidate
			' count minus one. If Tmin > Tmax, or Dmin > Dmax in grid mode, it stays -1 and the
			' arrays are created empty.
			Dim qcount As Integer = -1
			' A zero step would keep the thickness or diameter loops from advancing. The thickness
			' default is 0.125 for MyU = 1, and 0.25 otherwise, the diameter default 2, both scaled
			' by TheUnit.Dx when MyU > 2.
			If DT = 0 Then
				If MyU = 1 Then
					DT = 0.125
				Else
					DT = 0.25
					If MyU > 2 Then DT *= TheUnit.Dx
				End If
			End If
			If DR = 0 Then
				DR = 2.0
				If MyU > 2 Then DR *= TheUnit.Dx
			End If
			Dim SteelPipes As SteelBeam()
			Dim BeamChecks As Beam_Check()
			Dim TheIndex0 As Integer()
			Dim TheIndex1 As Integer()
			Dim MYSect As String()
			Dim MYRES As String()
			Dim MyFlags As Boolean()
			Dim TX As Integer()
			Dim TAB As Double()
			Dim TLABEL As String()
			' This counting pass repeats the exact Double loops of the fill pass, so the count
			' matches even when step rounding drops an endpoint. Example: D 4..8 step 2 and t
			' 0.25..0.5 step 0.125 give 3 x 3 = 9 candidates, so qcount = 8.
			If KeepSameRadius = False Then
				For Md = Dmin To Dmax Step DR
					For Mt = Tmin To Tmax Step DT
						qcount += 1
					Next
				Next
			Else
				For Mt = Tmin To Tmax Step DT
					qcount += 1
				Next
			End If
			ReDim SteelPipes(qcount)
			ReDim BeamChecks(qcount)
			ReDim TheIndex0(qcount)
			ReDim TheIndex1(qcount)
			ReDim MYSect(qcount)
			ReDim Preserve MYDES(qcount)
			ReDim Preserve Myd(qcount)
			ReDim Preserve WX(qcount)
			ReDim Preserve Myt(qcount)
			ReDim Preserve k1(qcount)
			ReDim Preserve TF(qcount)
			ReDim Preserve MyLoad(qcount)
			Dim f As Integer
			f = -1
			If KeepSameRadius = False Then
				For Md = Dmin To Dmax Step DR
					For Mt = Tmin To Tmax Step DT
						f += 1
						' TheIndex0 gives each candidate the material index, and TheIndex1 gives
						' its own position. Both are handed to the batch analysis.
						TheIndex0(f) = SteelMatIndex
						TheIndex1(f) = f
						MYSect(f) = CStr(f + 1)
						SteelPipes(f).IsPipe = True
						SteelPipes(f).tP = Mt
						SteelPipes(f).D = Md
						' The y-axis values are set equal to the x-axis values, so both axes share
						' one property set. The radius of gyration is sqrt(I / A), and it is also
						' used for rt.
						SteelPipes(f).Sxx = PipeSxx(Md, Mt, GeneralInfo.RoundSX)
						SteelPipes(f).Syy = SteelPipes(f).Sxx
						SteelPipes(f).Zxx = PipeZ(Md, Mt, GeneralInfo.RoundSX)
						SteelPipes(f).Zyy = SteelPipes(f).Zxx
						SteelPipes(f).A = PipeA(Md, Mt, GeneralInfo.RoundA)
						SteelPipes(f).J = PipeJ(Md, Mt, GeneralInfo.RoundIX)
						SteelPipes(f).Ixx = PipeI(Md, Mt, GeneralInfo.RoundIX)
						SteelPipes(f).Iyy = SteelPipes(f).Ixx
						SteelPipes(f).rX = Sqrt(SteelPipes(f).Ixx / SteelPipes(f).A)
						SteelPipes(f).rY = SteelPipes(f).rX
						SteelPipes(f).rt = SteelPipes(f).rX
						SteelPipes(f).W = SteelPipes(f).A * WFT
						' Each candidate gets its own copy of the loads, so that the dead-load
						' moments written into MxDL and MyDL stay separate per section.
						MyLoad(f).Mx = MyL.Mx
						MyLoad(f).My = MyL.My
						MyLoad(f).P = MyL.P
						MyLoad(f).Vx = MyL.Vx
						MyLoad(f).Vy = MyL.Vy
						MyLoad(f).P = MyL.P
						BeamChecks(f).Ltotal = MyB.Ltotal
						BeamChecks(f).Ly = MyB.Ly
						BeamChecks(f).Lx = MyB.Lx
						BeamChecks(f).Lb = MyB.Lb
						BeamChecks(f).Kx = MyB.Kx
						BeamChecks(f).Ky = MyB.Ky
						BeamChecks(f).IncludeWeight = MyB.IncludeWeight
						BeamChecks(f).SteelCode = MyB.SteelCode
						BeamChecks(f).SteelIndex = MyB.SteelIndex
						BeamChecks(f).UseAngleA = MyB.UseAngleA
						BeamChecks(f).AnA = MyB.AnA
						BeamChecks(f).AnB = MyB.AnB
						BeamChecks(f).Cb = MyB.Cb
						BeamChecks(f).CmX = MyB.CmX
						BeamChecks(f).CmY = MyB.CmY
						' When self-weight is included, W is converted with ConvWLtoF and scaled
						' by FS_DL before DL_Moments fills this candidate's MxDL and MyDL. A
						' heavier tube therefore carries larger dead-load moments.
						If MyB.IncludeWeight = True Then DL_Moments(BeamChecks(f), SteelPipes(f).W * MyI.ConvWLtoF * FS_DL, MyLoad(f).MxDL, MyLoad(f).MyDL)
						Try
							SteelPipes(f).DES = CStr(f + 1)
							SteelPipes(f).Name = CStr(f + 1)
							' The designation is "PP" plus D and t rounded to 3 decimals, for
							' example Md 4.5 and Mt 0.25 give "PP4.5x0.25". When UnitSystem >= 2,
							' both values are multiplied by 10 under "PM", so 10 and 0.5 give
							' "PM100x5".
							MYDES(f) = "PP" & Round(Md, 3) & "x" & Round(Mt, 3)
							If MyI.UnitSystem >= 2 Then MYDES(f) = "PM" & Round(Md * 10, 3) & "x" & Round(Mt * 10, 3)
							WX(f) = SteelPipes(f).W
							Myd(f) = SteelPipes(f).D
							Myt(f) = SteelPipes(f).tP
						Catch ex As Exception

						End Try
					Next
				Next
			Else
				' The diameter is fixed to the current member's D, and only the thickness varies.
				Md = MyS.D
				For Mt = Tmin To Tmax Step DT
					f += 1
					TheIndex0(f) = SteelMatIndex
					TheIndex1(f) = f
					MYSect(f) = CStr(f + 1)
					SteelPipes(f).IsPipe = True
					SteelPipes(f).tP = Mt
					SteelPipes(f).D = Md
					SteelPipes(f).Sxx = PipeSxx(Md, Mt, GeneralInfo.RoundDX)
					SteelPipes(f).Syy = SteelPipes(f).Sxx
					SteelPipes(f).Zxx = PipeZ(Md, Mt, GeneralInfo.RoundDX)
					SteelPipes(f).Zyy = SteelPipes(f).Zxx
					SteelPipes(f).A = PipeA(Md, Mt, GeneralInfo.RoundDX)
					SteelPipes(f).J = PipeJ(Md, Mt, GeneralInfo.RoundDX)
					SteelPipes(f).Ixx = PipeI(Md, Mt, GeneralInfo.RoundDX)
					SteelPipes(f).Iyy = SteelPipes(f).Ixx
					SteelPipes(f).rX = Sqrt(SteelPipes(f).Ixx / SteelPipes(f).A)
					SteelPipes(f).rY = SteelPipes(f).rX
					SteelPipes(f).rt = SteelPipes(f).rX
					SteelPipes(f).W = SteelPipes(f).A * WFT
					MyLoad(f).Mx = MyL.Mx
					MyLoad(f).My = MyL.My
					MyLoad(f).P = MyL.P
					MyLoad(f).Vx = MyL.Vx
					MyLoad(f).Vy = MyL.Vy
					MyLoad(f).P = MyL.P
					BeamChecks(f).Ltotal = MyB.Ltotal
					BeamChecks(f).Ly = MyB.Ly
					BeamChecks(f).Lx = MyB.Lx
					BeamChecks(f).Lb = MyB.Lb
					BeamChecks(f).Kx = MyB.Kx
					BeamChecks(f).Ky = MyB.Ky
					BeamChecks(f).IncludeWeight = MyB.IncludeWeight
					BeamChecks(f).SteelCode = MyB.SteelCode
					BeamChecks(f).SteelIndex = MyB.SteelIndex
					BeamChecks(f).UseAngleA = MyB.UseAngleA
					BeamChecks(f).AnA = MyB.AnA
					BeamChecks(f).AnB = MyB.AnB
					BeamChecks(f).Cb = MyB.Cb
					BeamChecks(f).CmX = MyB.CmX
					BeamChecks(f).CmY = MyB.CmY
					If MyB.IncludeWeight = True Then DL_Moments(BeamChecks(f), SteelPipes(f).W * MyI.ConvWLtoF * FS_DL, MyLoad(f).MxDL, MyLoad(f).MyDL)
					Try
						SteelPipes(f).DES = CStr(f + 1)
						SteelPipes(f).Name = CStr(f + 1)
						MYDES(f) = "PP" & Round(Md, 3) & "x" & Round(Mt, 3)
						If MyI.UnitSystem >= 2 Then MYDES(f) = "PM" & Round(Md * 10, 3) & "x" & Round(Mt * 10, 3)
						WX(f) = SteelPipes(f).W
						Myd(f) = SteelPipes(f).D
						Myt(f) = SteelPipes(f).tP
					Catch ex As Exception

					End Try
				Next
			End If

			' One batch call evaluates every candidate. The selection loop below reads the
			' StressCheck it leaves in each BeamChecks element. MyC.UsesSteelWorld chooses between
			' GenerateFiles_MultipleBeams, which receives tempDir and JobName, and
			' Analyze_SteelBeamsMultiple.
			If MyC.UsesSteelWorld = True Then
				GenerateFiles_MultipleBeams(MyC.Index, MyLoad, SteelPipes, Steel, MyI, tempDir, MYSect, JobName, BeamChecks, "Steel pipe optimization", TheIndex0, TheIndex1, False)
			Else
				Analyze_SteelBeamsMultiple(SteelPipes, MyLoad, BeamChecks, MYRES, MyC, MyI.UnitSystem, TheIndex0, False, MyFlags)
			End If

			' minwx starts at 1e10 so that the first passing candidate replaces it. MyMin stays -1
			' when nothing passes, and the function then returns False.
			Dim minwx As Double = 10 ^ 10, MyMin As Integer = -1, TCount As Integer = -1

			Dim UB As Integer = BeamChecks.GetUpperBound(0)
			For j = 0 To UB
				' A ratio of exactly 0 is excluded, so a check left at zero never counts as
				' passing.
				If BeamChecks(j).StressCheck <= 1.0# And BeamChecks(j).StressCheck > 0.0# Then
					TCount += 1
					' TX, TAB and TLABEL grow together. TX maps a list position to a candidate
					' index, TAB holds the area, and TLABEL holds the designation with its rounded
					' stress ratio.
					ReDim Preserve TX(TCount)
					ReDim Preserve TAB(TCount)
					ReDim Preserve TLABEL(TCount)
					TX(TCount) = j
					TAB(TCount) = SteelPipes(j).A
					TLABEL(TCount) = MYDES(j) & ", Stress check= " & Round(BeamChecks(j).StressCheck, 3)
					Try
						' Because the test is <=, a later candidate of equal weight replaces an
						' earlier one.
						If WX(j) <= minwx Then
							minwx = WX(j)
							MyMin = j
						End If


					Catch ex As Exception

					End Try
				End If
			Next
			Dim TMYRES As String()
			If MyMin >= 0 Then
				Dim frmOptSelect As FRM_OptimizeSlabsSelect
				' MyMin from the weight loop only decides whether the list is shown. The final
				' index is taken from TX at the position returned by the form's MyVAL, so the
				' user's pick, not the lightest pipe, becomes the result.
				Call SortListRedesignList(TAB, TX, TLABEL, 10, MyI, TMYRES)
				frmOptSelect = New FRM_OptimizeSlabsSelect(TX, TAB, TMYRES)
				MyMin = TX(frmOptSelect.MyVAL)
				If MyMin >= 0 Then
					' The chosen pipe's properties are recomputed from its stored D and t using
					' the RoundDX setting. Its designation replaces the numeric name, and then MyB
					' and MyS are overwritten for the caller.
					Mt = Myt(MyMin)
					Md = Myd(MyMin)
					SteelPipes(MyMin).tP = Mt
					SteelPipes(MyMin).D = Md
					SteelPipes(MyMin).DES = MYDES(MyMin)
					SteelPipes(MyMin).Sxx = PipeSxx(Md, Mt, GeneralInfo.RoundDX)
					SteelPipes(MyMin).Syy = SteelPipes(MyMin).Sxx
					SteelPipes(MyMin).Zxx = PipeZ(Md, Mt, GeneralInfo.RoundDX)
					SteelPipes(MyMin).Zyy = SteelPipes(MyMin).Zxx
					SteelPipes(MyMin).A = PipeA(Md, Mt, GeneralInfo.RoundDX)
					SteelPipes(MyMin).J = PipeJ(Md, Mt, GeneralInfo.RoundDX)
					SteelPipes(MyMin).Ixx = PipeI(Md, Mt, GeneralInfo.RoundDX)
					SteelPipes(MyMin).Iyy = SteelPipes(MyMin).Ixx
					SteelPipes(MyMin).rX = Sqrt(SteelPipes(MyMin).Ixx / SteelPipes(MyMin).A)
					SteelPipes(MyMin).rY = SteelPipes(MyMin).rX
					SteelPipes(MyMin).rt = SteelPipes(MyMin).rX
					SteelPipes(MyMin).W = SteelPipes(MyMin).A * WFT
					MyB = BeamChecks(MyMin)
					MyName = SteelPipes(MyMin).DES
					MyS = SteelPipes(MyMin)
					MyS.Section = MyName
					MyS.DES = MyName
					MyS.Name = MyName
					ok = True
				End If
			End If

			Return ok
		End Function

		''' <summary>
		''' Selects the most economical steel beam for the specified loads
		''' </summary>
		''' <returns>Returns True if an economic beam has been found. Otherwise, returns false.</returns>
		Public Function Optimize_Steel_Beam(ByRef MyS As SteelBeam, ByRef MyL As BeamLoad, ByRef MyB As Beam_Check, ByRef MyResult As String, _
		 ByRef MyC As Steel_Code, ByVal KeepSameBeamDepth As Boolean, ByVal KeepWithinLimits As Boolean, ByVal Dplus As Double, _
		 ByVal Dminus As Double, ByVal MyU As Integer, ByRef MyI As ProjectInformation, ByRef MyStandard As Integer, ByRef SteelMatIndex As Integer, ByRef FS_DL As Double, ByVal tempDir As String, ByVal JobName As String) As Boolean


			Dim j As Integer
			Dim L As Integer
			Dim m As Integer
			Dim n As Integer
			Dim K As Integer
			Dim N2 As Integer
			Dim MYSect As String()
			Dim MYDES As String()
			Dim Myd As Double()
			Dim WX As Double()
			Dim TF As Double()
			Dim MyParent As Integer()
			Dim MyName As String
			Dim ok As Boolean = False
			Dim D2 As Double
			Dim MyStringVAL As String
			Dim d1 As Double
			Dim theUnitA As Integer = 1
			Dim theUnitB As Integer
			Dim myconvD As Double = 1.0# 'from SI to US in terms of D (for catalogs only)
			Dim myconvT As Double = 12.0#
			Dim myconvA As Double = 1.0#
			' The converter starts as the identity. It is rebuilt only when MyU differs from the
			' database's own unit: index 1 is the source for the metric database and index 0 for
			' the other. For example, MyU = 1 with the non-metric database keeps the identity.
			Dim TheUnit As UnitConversion = DetermineUnitConvertor(UnitConvert(0), UnitConvert(0))
			If ReadMetricSteelMemberDatabase = False Then
				If MyU <> 1 Then TheUnit = DetermineUnitConvertor(UnitConvert(0), UnitConvert(MyU - 1))
			Else
				If MyU <> 2 Then TheUnit = DetermineUnitConvertor(UnitConvert(1), UnitConvert(MyU - 1))
			End If
			Dim MySizeStandard As Integer = DesignSections(nDesignSection).SizeStandard
			' MyStandard is overwritten from the design section's SteelCodeIndex, whatever the
			' caller passed in. It becomes 1 for indexes up to 4 or equal to 6, and 2 otherwise.
			If DesignSections(nDesignSection).SteelCodeIndex <= 4 Or DesignSections(nDesignSection).SteelCodeIndex = 6 Then
				MyStandard = 1
			Else
				MyStandard = 2
			End If
			' The database query receives -1 for channels and 1 for other shapes.
			Dim theIsChannel As Integer = 1
			If MyS.IsChannel = True Then theIsChannel = -1
			Call UpdateBeamListFromDataBase_ARRAY(MYSect, Myd, WX, TF, MyParent, MyStandard, ReadMetricSteelMemberDatabase, theIsChannel)
			Dim qcount As Integer = MYSect.GetUpperBound(0)
			If MYSect(0) = "" Then ' there is a database string missing.  Delete it
				' The empty first entry is overwritten by the last entry, and all five parallel
				' arrays shrink together. The catalog order is therefore not preserved.
				MYSect(0) = MYSect(qcount) : Myd(0) = Myd(qcount) : WX(0) = WX(qcount) : TF(0) = TF(qcount) : MyParent(0) = MyParent(qcount) : qcount -= 1
				ReDim Preserve MYSect(qcount) : ReDim Preserve Myd(qcount) : ReDim Preserve WX(qcount) : ReDim Preserve TF(qcount) : ReDim Preserve MyParent(qcount)
			End If
			Dim SteelMember As SteelBeam()
			Dim BeamChecks As Beam_Check()
			Dim FY As Double()
			Dim MyLoad As BeamLoad()
			Dim TheIndex0 As Integer()
			Dim TheIndex1 As Integer()
			Dim MYRES As String()
			Dim MyFlags As Boolean()
			Dim TX As Integer()
			Dim TAB As Double()
			Dim TLABEL As String()
			'10/31/2012 Before checking with whopper of a beam, check for ability of smallest beam to take min load. Will not get anything smaller than that.
			If MyL.Mx <> 0.0# Then
				Dim MinReq As Double
				' MinReq is 0.5 * Mx / (Ft(0) * ConvE * ConvAE), divided by ConvDX. Sections whose
				' TF is below it are removed.
				MinReq = 0.5 * MyL.Mx / (Steel(SteelMatIndex).Ft(0) * MyI.ConvE * MyI.ConvAE)
				MinReq *= 1.0# / MyI.ConvDX
				' Walking from the top down means each removal shifts only entries already
				' visited, so TF(L) still lines up with MYSect(L) for the indexes left to check.
				' Only MYSect is shortened; Myd and WX are refilled by index in the loop below.
				For L = qcount To 0 Step -1
					If TF(L) < MinReq Then Array_RemoveItem(MYSect, L)
				Next
			End If
			' All per-candidate arrays are sized to the pruned list.
			qcount = MYSect.GetUpperBound(0)
			ReDim TheIndex0(qcount)
			ReDim TheIndex1(qcount)
			ReDim MYDES(qcount)
			ReDim FY(qcount)
			ReDim SteelMember(qcount)
			ReDim BeamChecks(qcount)
			ReDim MyLoad(qcount)
			Dim k1(qcount) As Boolean

			For L = 0 To qcount
				TheIndex1(L) = L
				TheIndex0(L) = SteelMatIndex
				' Each candidate is loaded by designation from the database, and TheUnit converts
				' it to the working units.
				Call GetSteelBeamFromDataBaseNew(MYSect(L), SteelMember(L), ReadMetricSteelMemberDatabase, MyU, TheUnit, False)
				If SteelMember(L).IsChannel = False Then ' CORRECT DATABASE ERROR
					' The minimum area is 2 * tf * bf + (D - 2 * tf) * tw. Example: tf 0.5, bf 8,
					' D 12 and tw 0.3 give 8 + 11 * 0.3 = 11.3, so a stored A below 0.8 * 11.3 =
					' 9.04 is replaced.
					Dim minA As Double = 2.0# * SteelMember(L).tf * SteelMember(L).bf + (SteelMember(L).D - 2.0# * SteelMember(L).tf) * SteelMember(L).tw
					If minA * 0.8 > SteelMember(L).A Then SteelMember(L).A = minA
				End If
				MYDES(L) = MYSect(L)
				MyLoad(L).Mx = MyL.Mx
				MyLoad(L).My = MyL.My
				MyLoad(L).P = MyL.P
				MyLoad(L).Vx = MyL.Vx
				MyLoad(L).Vy = MyL.Vy
				MyLoad(L).P = MyL.P
				BeamChecks(L).Ltotal = MyB.Ltotal
				BeamChecks(L).Ly = MyB.Ly
				BeamChecks(L).Lx = MyB.Lx
				BeamChecks(L).Lb = MyB.Lb
				BeamChecks(L).Kx = MyB.Kx
				BeamChecks(L).Ky = MyB.Ky
				BeamChecks(L).IncludeWeight = MyB.IncludeWeight
				BeamChecks(L).SteelCode = MyB.SteelCode
				BeamChecks(L).SteelIndex = MyB.SteelIndex
				BeamChecks(L).UseAngleA = MyB.UseAngleA
				BeamChecks(L).AnA = MyB.AnA
				BeamChecks(L).AnB = MyB.AnB
				BeamChecks(L).Cb = MyB.Cb
				BeamChecks(L).CmX = MyB.CmX
				BeamChecks(L).CmY = MyB.CmY
				' Rotation and IsFlat are copied from the member being optimized, so every
				' candidate is checked in the same orientation.
				SteelMember(L).Rotation = MyS.Rotation
				' Self-weight moments use each catalog section's own W, converted with ConvWLtoF
				' and scaled by FS_DL.
				If MyB.IncludeWeight = True Then DL_Moments(BeamChecks(L), SteelMember(L).W * MyI.ConvWLtoF * FS_DL, MyLoad(L).MxDL, MyLoad(L).MyDL)
				WX(L) = SteelMember(L).W
				Myd(L) = SteelMember(L).D
				' Substring(0, 2) needs a designation of at least two characters. MYSect is then
				' reset to CStr(L + 1), so the analysis sees labels 1..n while MYDES keeps the
				' catalog designation for the display and the result.
				SteelMember(L).Name = CStr(L) & MYDES(L).Substring(0, 2)
				MYSect(L) = SteelMember(L).Name
				SteelMember(L).DES = SteelMember(L).Name
				SteelMember(L).IsFlat = MyS.IsFlat
				MYSect(L) = CStr(L + 1)
			Next

			If MyC.UsesSteelWorld = True Then
				GenerateFiles_MultipleBeams(MyC.Index, MyLoad, SteelMember, Steel, MyI, tempDir, MYSect, JobName, BeamChecks, "Steel beam optimization for " & MyS.DES, TheIndex0, TheIndex1, False)
			Else
				Analyze_SteelBeamsMultiple(SteelMember, MyLoad, BeamChecks, MYRES, MyC, MyI.UnitSystem, TheIndex0, False, MyFlags)
			End If

			Dim minwx As Double = 10 ^ 10, MyMin As Integer = -1
			Dim UB As Integer = BeamChecks.GetUpperBound(0)
			Dim TCount As Integer = -1
			' All three filters require the same IsChannel value as MyS. The first has no depth
			' limit. The other two accept depths from D - Dminus to D + Dplus; for example, D 18,
			' Dminus 2 and Dplus 3 accept 16 through 21.
			If KeepSameBeamDepth = False Then
				If KeepWithinLimits = False Then
					For j = 0 To UB
						If BeamChecks(j).StressCheck <= 1.0# And BeamChecks(j).StressCheck > 0.0# And (SteelMember(j).IsChannel = MyS.IsChannel) Then
							TCount += 1
							ReDim Preserve TX(TCount)
							ReDim Preserve TAB(TCount)
							ReDim Preserve TLABEL(TCount)
							TX(TCount) = j
							TAB(TCount) = SteelMember(j).A
							TLABEL(TCount) = MYDES(j) & ", Stress check= " & Round(BeamChecks(j).StressCheck, 3)
							Try
								If WX(j) <= minwx Then
									minwx = WX(j)
									MyMin = j
								End If
							Catch ex As Exception
							End Try
						End If
					Next
				Else
					D2 = MyS.D - Dminus
					d1 = MyS.D + Dplus
					For j = 0 To UB
						If Myd(j) >= D2 And Myd(j) <= d1 And (SteelMember(j).IsChannel = MyS.IsChannel) Then
							If BeamChecks(j).StressCheck <= 1.0# And BeamChecks(j).StressCheck > 0.0# Then
								TCount += 1
								ReDim Preserve TX(TCount)
								ReDim Preserve TAB(TCount)
								ReDim Preserve TLABEL(TCount)
								TX(TCount) = j
								TAB(TCount) = SteelMember(j).A
								TLABEL(TCount) = MYDES(j) & ", Stress check= " & Round(BeamChecks(j).StressCheck, 3)
								Try
									If WX(j) <= minwx Then
										minwx = WX(j)
										MyMin = j
									End If
								Catch ex As Exception
								End Try
							End If
						End If
					Next
				End If


			Else
				' KeepSameBeamDepth forces the depth window. KeepWithinLimits is ByVal, so this
				' assignment does not reach the caller.
				KeepWithinLimits = True
				D2 = MyS.D - Dminus
				d1 = MyS.D + Dplus
				For j = 0 To UB
					If Myd(j) >= D2 And Myd(j) <= d1 And (SteelMember(j).IsChannel = MyS.IsChannel) Then
						If Myd(j) >= D2 And Myd(j) <= d1 Then ' BEAMS WITH VERY CLOSED DEPTHS MUST BE CONSIDEREDRED AS POTENTIAL CANDIDATES
							If BeamChecks(j).StressCheck <= 1.0# And BeamChecks(j).StressCheck > 0.0# Then
								TCount += 1
								ReDim Preserve TX(TCount)
								ReDim Preserve TAB(TCount)
								ReDim Preserve TLABEL(TCount)
								TX(TCount) = j
								TAB(TCount) = SteelMember(j).A
								TLABEL(TCount) = MYDES(j) & ", Stress check= " & Round(BeamChecks(j).StressCheck, 3)
								Try
									If WX(j) <= minwx Then
										minwx = WX(j)
										MyMin = j
									End If
								Catch ex As Exception
								End Try
							End If
						End If
					End If
				Next
			End If
			Dim TMYRES As String()
			If MyMin >= 0 Then
				Dim frmOptSelect As FRM_OptimizeSlabsSelect
				Call SortListRedesignList(TAB, TX, TLABEL, 10, MyI, TMYRES)
				frmOptSelect = New FRM_OptimizeSlabsSelect(TX, TAB, TMYRES)
				' As in the pipe routine, the user's choice in the form sets the final candidate
				' through TX.
				MyMin = TX(frmOptSelect.MyVAL)
				If MyMin >= 0 Then
					' IsBeam and MyColor are copied from the original member before MyS is
					' replaced, so those attributes carry over to the new section.
					MyB = BeamChecks(MyMin)
					MyStringVAL = MYDES(MyMin)
					SteelMember(MyMin).IsBeam = MyS.IsBeam
					SteelMember(MyMin).Section = MyStringVAL
					SteelMember(MyMin).MyColor = MyS.MyColor
					MyS = SteelMember(MyMin)
					MyS.Section = MyStringVAL
					MyS.DES = MyStringVAL
					MyS.Name = MyStringVAL
					ok = True
				End If
			Else
				' When nothing passes, only a message box is shown, MyS and MyB keep their
				' incoming values, and False is returned.
				MyStringVAL = "Optimization failed to find a proper steel section."
				MsgBox(MyStringVAL, , "Optimization: Routine failed to find proper reinforcement")
			End If
			Return ok
		End Function


	End Class

End Module
