' Solves one construction stage of a braced wall as a chain of spans between support nodes. Active
' supports on the wall are snapped to nodes, merged where they share a node, and sorted. Loads and
' net pressures are then placed, and end moments are found by moment distribution started from the
' cantilever above the top support. Span reactions from statics, plus end-moment corrections,
' become nodal point loads, from which shear, moment, slope and deflection are built and stored
' per stage. Toe safety factors follow, and supports sharing a node split its reaction. FX_M1 and
' FX_M2 supply the near-end and far-end fixed-end moments of each span.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math
Partial Module ModMain
	''' <summary>
	''' Results are written to MyW.VI, VJ, M and dx at column MyN, to the supports via
	''' Place_SupportReaction, and to MyST's toe factors, ReqToe and HasFailed. It exits early when
	''' no qualifying support lies at or above the excavation node.
	''' </summary>
	Public Sub FEM_Solution_Fixed_SimpleSpan(ByVal MyN As Integer, ByRef MyW As Wall, ByRef MyST As Stage, ByRef MySP() As Support, ByVal MyGWT As GroundWater, ByRef MyB As Boring, ByVal DR_Side As Integer, ByVal RS_Side As Integer, ByRef MyU As Integer, ByVal Windex As Integer, ByRef DS As DesignSection, ByRef TempUserCode As General_SoilCode, ByRef SoilCase1 As Integer, ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double, ByRef EchoString As String, ByRef MySpaceS As String)
		
		Dim i As Integer
		Dim j As Integer
		Dim k As Integer
		Dim m As Integer
		Dim SN() As Integer
		Dim iSI() As Integer
		Dim DupCount() As Integer
		Dim isXS As Integer
		Dim XS(,) As Double
		
		Dim MyXString As String
		
		Dim ii As Integer
		
		Dim zS As Double
		Dim Ptop As Double
		Dim Pbot As Double
		
		Dim Tmp As Double
		Dim M1Val As Double
		Dim M2Val As Double
		
		Dim Ibot As Integer
		
		Dim iCount As Integer
		' Starts at -1 so the first kept support lands at index 0; a value still at -1 means no
		' support was kept.
		iCount = - 1
		
		' A check that is not run keeps 1000 and so never governs the minimum taken later; with
		' neither check enabled the stage is not marked failed.
		MyST.ToeFSpas = 1000
		MyST.ToeFSrot = 1000
		MyST.ToeFSembed = 1000
		MyST.ToeFS = 1000
		
		For k = 0 To MySP.GetUpperBound(0)
			' Supports inclined between 80 and 100 degrees inclusive are skipped; the rest are
			' kept only if active in stage MyN and attached at either end to wall Windex.
			If MySP(k).Angle >= 80 And MySP(k).Angle <= 100 Then
			ElseIf MySP(k).IsActive(MyN) Then
				If MySP(k).WallIndex = Windex Or MySP(k).WallIndexEnd = Windex Then
					'- find index
					iCount = iCount + 1
					ReDim Preserve SN(iCount)
					ReDim Preserve iSI(iCount)
					' SN holds the wall node of each kept support and iSI its index in MySP,
					' paired by position.
					SN(iCount) = Find_iAtEL(MyW, MySP(k).Z)
					
					'- define el
					zS = MyW.EL(SN(iCount))
					
					'- pass it to the unload index
					iSI(iCount) = k
					
					MyXString = MyXString + CStr(k) + " ," + CStr(SN(iCount)) + vbCrLf
				End If
			End If
		Next k
		
		'-
		'- find SNs which are duplicates and remove them
		Dim SN2() As Integer
		' The copy is deduplicated so that SN, still holding repeats, can be used to count how
		' many supports share each node.
		ReDim SN2(iCount)
		For k = 0 To iCount
			SN2(k) = SN(k)
		Next k
		Dim IB As Integer
' After each removal the scan restarts from the top; e.g. SN {5, 8, 5} becomes SN2 {5, 8}.
Check:
		IB = SN2.GetUpperBound(0)
		For k = 0 To IB - 1
			For j = k + 1 To IB
				If SN2(k) = SN2(j) Then
					For i = j To IB - 1
						SN2(i) = SN2(i + 1)
					Next i
					ReDim Preserve SN2(IB - 1)
					GoTo Check
				End If
			Next j
		Next k
		'-
		IB = SN2.GetUpperBound(0)
		' Starts at -1 so that after counting it holds the number of extra supports on a node: for
		' {5, 8, 5} it ends as {1, 0}.
		ReDim DupCount(IB)
		For k = 0 To IB
			DupCount(k) = -1
		Next k
		
		If IB < iCount Then
			For k = 0 To IB
				For j = 0 To iCount
					If SN2(k) = SN(j) Then
						DupCount(k) += 1
					End If
				Next j
			Next k
			
			isXS = 0
			
			For k = 0 To IB
				If DupCount(k) > isXS Then isXS = DupCount(k)
			Next k
			
			' Row k of XS lists the MySP indices of every support on node SN2(k), up to isXS+1
			' columns.
			ReDim XS(IB, isXS)
			
			For k = 0 To IB
				ii = 0
				For j = 0 To iCount
					If SN2(k) = SN(j) Then
						XS(k, ii) = iSI(j)
						ii += 1
					End If
				Next j
			Next k
			
			' Each node keeps only its first support in iSI; the others are reached through XS
			' when reactions are shared out.
			ReDim SN(IB)
			ReDim iSI(IB)
			
			For k = 0 To IB
				SN(k) = SN2(k)
				iSI(k) = XS(k, 0)
			Next k
			
			iCount = IB
			
		End If
		'-
		
		For k = 0 To iCount
			' Exchange sort into ascending node index, moving iSI with SN so each pair stays
			' matched.
			For j = k To iCount
				If SN(k) > SN(j) Then
					i = SN(k)
					m = iSI(k)
					SN(k) = SN(j)
					iSI(k) = iSI(j)
					SN(j) = i
					iSI(j) = m
				End If
			Next j
		Next k
		
		k = MyST.SurfaceL.GetUpperBound(0)
		Dim Y0 As Double
		' The lower of the last left surface point and the first right surface point, used as the
		' reference level when placing loads and pressures.
		Y0 = Min(MyST.SurfaceL(k).Y, MyST.SurfaceR(0).Y)
		
		Dim Atop As Integer
		Atop = 0
		Dim Iw As Integer
		Iw = MyW.Nd
		
		'geometry arrays
		Dim Vi(), Vj(), pStaticDR(), pStaticRES(), QL(), PJ() As Double
		Dim MG() As Double
		Dim Slope() As Double
		Dim DX() As Double
		Dim CantDeflect() As Double
		
		ReDim Vi(Iw)
		ReDim Vj(Iw)
		ReDim pStaticDR(Iw)
		ReDim pStaticRES(Iw)
		ReDim QL(Iw)
		ReDim PJ(Iw)
		
		'************************************************
		Dim MyM As Double
		Dim MyQ As Double
		Dim MyL As Double
		Dim MyFb As Double
		Dim MyFb_Emb As Double
		Dim MyG As Double
		Dim MyW1 As Double
		'************************************************
		
		ReDim MG(Iw)
		ReDim Slope(Iw)
		ReDim DX(Iw)
		ReDim CantDeflect(Iw)
		
		Dim ReSolve_Ptop As Boolean
		ReSolve_Ptop = False
		
		Place_LineLoadQ(MyN, QL, MyW, MyST, MyGWT, MyB, Y0, DR_Side, Windex, DS, TempUserCode, SoilCase1, UseStandardFactorB, StandardFactor, EchoString, MySpaceS)
		
		Place_TotalPres(MyN, MyW, pStaticDR, pStaticRES, Y0, DR_Side, TempUserCode.S(SoilCase1).F_WaterDR, TempUserCode.S(SoilCase1).F_WaterRES, MyST.UseNetWaterForceMethod)
		
		Pass_WL_ToWall(MyW, MyN, pStaticDR, pStaticRES)
		
		For k = 0 To MyW.Nd
			' Pressures are rounded to 4 decimals before they feed moments and reactions.
			pStaticDR(k) = System.Math.Round(pStaticDR(k), 4) 'Check Resolutions Fix Grie nad MINUS Issue Changed
			pStaticRES(k) = System.Math.Round(pStaticRES(k), 4)
		Next k
		
		Dim IexcUs As Integer
		IexcUs = MyW.iExc(MyN)
		zS = MyW.EL(IexcUs)
		
		' Supports below the excavation node are dropped for this stage.
		For k = 0 To iCount
			If SN(k) > IexcUs Then
				iCount = k - 1
				ReDim Preserve SN(iCount)
				ReDim Preserve iSI(iCount)
				Exit For
			End If
		Next k
		If iCount < 0 Then Exit Sub 'MIGHT LEAD TO VALIDATION PROBLEM
		
		' If the lowest support sits on the excavation node it becomes the bottom node (Atop = 1).
		' If it lies above, the excavation node is appended as an extra bottom node with no
		' support (iSI = -1).
		If SN(iCount) = IexcUs Then
			If Not ReSolve_Ptop Then
				If IexcUs < MyW.Nd Then 'changed from iw to foucs on current depth and fixes braced wall case
					Ibot = iCount
					Atop = 1
				End If
			Else
				Ibot = iCount
			End If
		ElseIf SN(iCount) < IexcUs And Not ReSolve_Ptop Then
			Ibot = iCount + 1
			ReDim Preserve SN(iCount + 1)
			ReDim Preserve iSI(iCount + 1)
			SN(iCount + 1) = IexcUs
			iSI(iCount + 1) = -1
		End If
		
		If ReSolve_Ptop Then Ibot = iCount
		
		'loading arrays
		Dim SpanL() As Double
		ReDim SpanL(iCount)
		
		Dim DFa() As Double
		Dim DFb() As Double
		Dim Ma() As Double
		Dim Mb() As Double
		Dim ElS() As Double
		Dim Yam1() As Double
		Dim BalA() As Double
		Dim BalB() As Double
		Dim COa() As Double
		Dim COb() As Double
		Dim RA() As Double
		Dim RB() As Double
		Dim RC() As Double
		Dim RD() As Double
		Dim RTot() As Double
		ReDim DFa(Ibot)
		ReDim DFb(Ibot)
		ReDim Ma(Ibot)
		ReDim Mb(Ibot)
		ReDim ElS(Ibot)
		ReDim Yam1(Ibot)
		ReDim BalA(Ibot)
		ReDim BalB(Ibot)
		ReDim COa(Ibot)
		ReDim COb(Ibot)
		ReDim RA(Ibot)
		ReDim RB(Ibot)
		ReDim RC(Ibot)
		ReDim RD(Ibot)
		ReDim RTot(Ibot)
		
		For k = 0 To Ibot
			ElS(k) = MyW.EL(SN(k))
		Next k
		
		' Span k runs from node SN(k) to SN(k+1); its length is the top elevation minus the bottom
		' elevation.
		For k = 1 To Ibot
			SpanL(k - 1) = ElS(k - 1) - ElS(k)
		Next k
		
		' Only the top support distributes moment, all of it into the span below, since the
		' cantilever above takes none. Interior and bottom nodes have zero factors and act as
		' fixed.
		DFa(0) = 0
		DFb(0) = 1
		For k = 1 To iCount
			DFa(k) = 0
			DFb(k) = 0
		Next k
		
		If ReSolve_Ptop Then
			DFa(iCount) = 1
			DFb(iCount) = 0
		Else
			DFa(Ibot) = 0
			DFb(Ibot) = 0
		End If
		
		Try
			' Moment of the loads above the top support, i.e. the cantilever end moment; any
			' failure sets it to zero.
			Ma(0) = Mtop_about_i(SN(0), 0, MyW, QL, pStaticDR, pStaticRES, 0, DR_Side)
		Catch ex As Exception
			Ma(0) = 0
		End Try
		
		If Not ReSolve_Ptop Then
			Try
				' Mb(k) is the near-end fixed-end moment of the span below node k. The FX_M1N
				' value is replaced by FX_M1, so only FX_M1 is kept. If indexing fails, the loop
				' is redone over one fewer span.
				For k = 0 To iCount - Atop
					Tmp = MyW.EL(SN(k))
					zS = MyW.EL(SN(k + 1))
					Ptop = pStaticRES(SN(k))
					Pbot = pStaticDR(SN(k + 1))
					Mb(k) = FX_M1N(MyN, pStaticDR, pStaticRES, QL, SN(k), SN(k + 1), MyW)
					M1Val = FX_M1(MyN, pStaticDR, pStaticRES, QL, SN(k), SN(k + 1), MyW)
					Mb(k) = M1Val
				Next k
			Catch ex As Exception
				For k = 0 To iCount - 1
					Tmp = MyW.EL(SN(k))
					zS = MyW.EL(SN(k + 1))
					Ptop = pStaticRES(SN(k))
					Pbot = pStaticDR(SN(k + 1))
					Mb(k) = FX_M1N(MyN, pStaticDR, pStaticRES, QL, SN(k), SN(k + 1), MyW)
					M1Val = FX_M1(MyN, pStaticDR, pStaticRES, QL, SN(k), SN(k + 1), MyW)
					Mb(k) = M1Val
				Next k
			End Try
		Else
			For k = 0 To iCount - 1
				Mb(k) = FX_M1N(MyN, pStaticDR, pStaticRES, QL, SN(k), SN(k + 1), MyW)
				M1Val = FX_M1(MyN, pStaticDR, pStaticRES, QL, SN(k), SN(k + 1), MyW)
				Mb(k) = M1Val
			Next k
		End If
		
		If Not ReSolve_Ptop Then
			' The bottom node has no span below it, so it carries no near-end moment.
			Mb(Ibot) = 0
		Else
			Try
				Mb(Ibot) = Mbot_about_i(SN(Ibot), MyW.Nd, MyW, QL, pStaticDR, pStaticRES, 0, DR_Side)
				M1Val = Mbot_about_i(SN(Ibot), MyW.Nd, MyW, QL, pStaticDR, pStaticRES, 0, DR_Side)
			Catch ex As Exception
			End Try
		End If
		
		For k = 1 To Ibot
			' Ma(k) is the far-end fixed-end moment at node k from the span above it.
			Ma(k) = FX_M2N(MyN, pStaticDR, pStaticRES, QL, SN(k - 1), SN(k), MyW)
			M2Val = FX_M2(MyN, pStaticDR, pStaticRES, QL, SN(k - 1), SN(k), MyW)
			Ma(k) = M2Val
		Next k
		If Ibot >= 1 Then Ma(1) = 0
		
		' Balancing adds minus DF times the node's unbalance. E.g. Ma(0)=10 and Mb(0)=-30 give
		' Tmp=-20 and BalB(0)=20, so Mb(0) becomes -10 and the top node sums to zero.
		For k = 0 To Ibot
			Tmp = Ma(k) + Mb(k)
			BalA(k) = -DFa(k) * Tmp
			BalB(k) = -DFb(k) * Tmp
			Ma(k) = Ma(k) + BalA(k)
			Mb(k) = Mb(k) + BalB(k)
		Next k
		
		If Not ReSolve_Ptop Then
			' Fixed count of rounds: half of each balancing moment is carried to the far end of
			' its span, then the carried moments are rebalanced at each node.
			For j = 1 To 150
				For k = 0 To iCount - Atop
					COa(k + 1) = BalB(k) / 2
					COb(k) = BalA(k + 1) / 2
					Ma(k + 1) = Ma(k + 1) + COa(k + 1)
					Mb(k) = Mb(k) + COb(k)
				Next k
				For k = 0 To Ibot
					Tmp = COa(k) + COb(k)
					BalA(k) = -DFa(k) * Tmp
					BalB(k) = -DFb(k) * Tmp
					Ma(k) = Ma(k) + BalA(k)
					Mb(k) = Mb(k) + BalB(k)
				Next k
			Next j
		End If
		
		If ReSolve_Ptop Then
			For j = 1 To 50
				For k = 0 To iCount - 1
					COa(k + 1) = BalB(k) / 2
					COb(k) = BalA(k + 1) / 2
					Ma(k + 1) = Ma(k + 1) + COa(k + 1)
					Mb(k) = Mb(k) + COb(k)
				Next k
				For k = 0 To iCount
					Tmp = COa(k) + COb(k)
					BalA(k) = -DFa(k) * Tmp
					BalB(k) = -DFb(k) * Tmp
					Ma(k) = Ma(k) + BalA(k)
					Mb(k) = Mb(k) + BalB(k)
				Next k
			Next j
		End If
		
		Try
			' RA(0) totals the loads down to the top support: per segment the top RES pressure and
			' bottom DR pressure are averaged times its length, plus line loads.
			For k = 0 To SN(0) - 1
				RA(0) = RA(0) + (pStaticRES(k) + pStaticDR(k + 1)) * (MyW.EL(k) - MyW.EL(k + 1)) / 2 + QL(k)
			Next k
			RA(0) = RA(0) + QL(SN(0))
		Catch ex As Exception
			RA(0) = 0
		End Try
		
		If ReSolve_Ptop Then
			Try
				For k = SN(iCount) To MyW.Nd - 1
					RB(iCount) = RB(iCount) + (pStaticRES(k) + pStaticDR(k + 1)) * (MyW.EL(k) - MyW.EL(k + 1)) / 2 + QL(k)
				Next k
				RB(0) = RB(0) + QL(SN(iCount))
			Catch ex As Exception
			End Try
		End If
		
		' For each span, zS is the total span load and Tmp its moment about the lower support. RB
		' of the upper node is Tmp/SpanL, and the remainder zS-RB goes to the lower node.
		For Iw = 1 To Ibot
			Tmp = 0
			zS = 0
			For k = SN(Iw - 1) To SN(Iw) - 1
				zS = zS + (pStaticRES(k) + pStaticDR(k + 1)) * (MyW.EL(k) - MyW.EL(k + 1)) / 2 + QL(k)
			Next k
			Tmp = Mtop_about_i(SN(Iw), SN(Iw - 1), MyW, QL, pStaticDR, pStaticRES, 0, DR_Side)
			RB(Iw - 1) = Tmp / SpanL(Iw - 1)
			RA(Iw) = zS - RB(Iw - 1)
		Next Iw
		
		If Not ReSolve_Ptop Then
			Try
				' End moments add an equal and opposite pair of reactions, (Mb+Ma)/L. When Ibot
				' equals iCount the last index overruns, and the exception path recomputes over
				' one span fewer.
				For k = 0 To iCount
					Tmp = Mb(k) + Ma(k + 1)
					RD(k) = -Tmp / SpanL(k)
					RC(k + 1) = Tmp / SpanL(k)
				Next k
			Catch ex As Exception
				For k = 0 To iCount - 1
					Tmp = Mb(k) + Ma(k + 1)
					RD(k) = -Tmp / SpanL(k)
					RC(k + 1) = Tmp / SpanL(k)
				Next k
			End Try
		Else
			For k = 0 To iCount - 1
				Tmp = Mb(k) + Ma(k + 1)
				RD(k) = -Tmp / SpanL(k)
				RC(k + 1) = Tmp / SpanL(k)
			Next k
		End If
		
		For k = 0 To Ibot
			RTot(k) = RA(k) + RB(k) + RD(k) + RC(k)
		Next k
		
		For k = 0 To Ibot
			' Reactions act on the wall as point loads of opposite sign at the support nodes,
			' which Place_Shear uses.
			PJ(SN(k)) = -RTot(k)
		Next k
		
		For k = 0 To iCount
			' Runs only to iCount, so an appended excavation node (iSI = -1) gets no support
			' reaction.
			Place_SupportReaction(MyN, MySP(iSI(k)), MyW.S, RTot(k), DR_Side, Windex)
		Next k
		
		Place_Shear(MyN, MyW, Vi, Vj, pStaticDR, pStaticRES, QL, PJ)
		
		' Each span's moment is built from its top node. The value at the lower node is then
		' zeroed, except the top support's moment, which is saved and restored.
		Place_MomentFromNodeToNode(MyN, MyW, MG, Vi, Vj, pStaticDR, pStaticRES, QL, 0, SN(0))
		Tmp = MG(SN(0))
		k = 1
		Place_MomentFromNodeToNode(MyN, MyW, MG, Vi, Vj, pStaticDR, pStaticRES, QL, SN(0), SN(1))
		MG(SN(1)) = 0
		MG(SN(0)) = Tmp
		
		If SN.GetUpperBound(0) > 1 Then
			For k = 1 To SN.GetUpperBound(0) - 1
				Place_MomentFromNodeToNode(MyN, MyW, MG, Vi, Vj, pStaticDR, pStaticRES, QL, SN(k), SN(k + 1))
				MG(SN(k + 1)) = 0
			Next k
		End If
		
		For k = 0 To MyW.EL.GetUpperBound(0)
			' The whole moment diagram is negated before wall stiffness is set from it.
			MG(k) = MG(k) * -1
		Next k
		
		SetUpWallEI(MyW, MyN, MG, MyU, DS)
		
		M1Val = MG(IexcUs)
		If IexcUs < MyW.Nd Then M1Val = MG(IexcUs + 1)
		
		If Not ReSolve_Ptop Then
			' Below the excavation node all pressures, shears, line loads and moments are cleared,
			' so slope and deflection integrate only the loaded wall above.
			If IexcUs + 1 < MyW.Nd Then
				pStaticRES(IexcUs) = 0
				Vj(IexcUs) = 0
				For k = IexcUs + 1 To MyW.Nd
					pStaticDR(k) = 0
					pStaticRES(k) = 0
					Vi(k) = 0
					Vj(k) = 0
					QL(k) = 0
					MG(k) = 0
				Next k
			End If
			
			Place_CantSlope(MyN, MyW, Slope, MG, Vi, Vj, pStaticDR, pStaticRES, QL, DS.ProjectInfo)
			Place_CantDeflections(MyN, MyW, DX, CantDeflect, Slope, MG, Vi, Vj, pStaticDR, pStaticRES, QL, DS.ProjectInfo)
			
			' Deflections are passed to Reallign_DX for node pairs: excavation node to top
			' support, excavation node to lowest support, then each span from the bottom up.
			Reallign_DX(MyN, MyW, IexcUs, SN(0), DX, 0, 0, False, True, False)
			Reallign_DX(MyN, MyW, IexcUs, SN(iCount), DX, 0, 0, False, True, False)
			For k = iCount To 1 Step -1
				Reallign_DX(MyN, MyW, SN(k), SN(k - 1), DX, 0, 0, False, True, False)
			Next k
		Else
			Place_CantSlope(MyN, MyW, Slope, MG, Vi, Vj, pStaticDR, pStaticRES, QL, DS.ProjectInfo)
			Place_CantDeflections(MyN, MyW, DX, CantDeflect, Slope, MG, Vi, Vj, pStaticDR, pStaticRES, QL, DS.ProjectInfo)
			
			Reallign_DX(MyN, MyW, SN(Ibot), SN(iCount - 1), DX, 0, 0, False, True, True)
			If iCount - 1 > 1 Then
				For k = iCount - 1 To 1 Step -1
					Try
						Reallign_DX(MyN, MyW, SN(k), SN(k - 1), DX, 0, 0, False, True, False)
					Catch ex As Exception
						MsgBox(ex.ToString)
					End Try
				Next k
			End If
		End If
		
		Try
			' Each enabled check sets its factor; ReqToe then takes zS and Tmp as they stand after
			' the toe calls.
			If MyST.Use_FS_ROT Then
				MyST.ToeFSrot = FS_Toe_MULTI(MyN, MyW, MyST, DR_Side, SN(iCount), QL, MyW.EL(MyW.iExc(MyN)), zS, TempUserCode.S(SoilCase1).F_WaterDR, TempUserCode.S(SoilCase1).F_WaterRES, MyST.UseNetWaterForceMethod, MyST.ToeFSrot_Mdr, MyST.ToeFSrot_Mres, 0, EchoString, MySpaceS)
			End If
			
			If Not ReSolve_Ptop Then
				If MyST.Use_FS_PAS And Not (RTot(Ibot) = 0) Then
					MyST.ToeFSpas = FS_Toe_MULTI_PAS(MyN, MyW, MyST, DR_Side, SN(iCount), QL, MyW.EL(MyW.iExc(MyN)), RTot(Ibot), SN(Ibot), Tmp, TempUserCode.S(SoilCase1).F_WaterDR, TempUserCode.S(SoilCase1).F_WaterRES, MyST.UseNetWaterForceMethod, MyST.ToeFSpas_Fdr, MyST.ToeFSpas_Fres, EchoString, MySpaceS)
				Else
					Tmp = 0
				End If
			Else
				If MyST.Use_FS_PAS Then
					k = CInt(Int(SN(iCount) + MyW.iExc(MyN)) / 2)
					MyST.ToeFSpas = FS_Toe_MULTI_PAS_TOTAL(MyN, MyW, MyST, DR_Side, SN(iCount), QL, MyW.EL(MyW.iExc(MyN)), k, Tmp, TempUserCode.S(SoilCase1).F_WaterDR, TempUserCode.S(SoilCase1).F_WaterRES, MyST.UseNetWaterForceMethod, MyST.ToeFSpas_Fdr, MyST.ToeFSpas_Fres, EchoString, MySpaceS)
				End If
			End If
			
			If MyST.Use_FS_PAS And MyST.Use_FS_ROT Then
				MyST.ToeFS = Min(MyST.ToeFSpas, MyST.ToeFSrot)
				MyST.ReqToe = Max(Tmp, zS)
			End If
			If MyST.Use_FS_PAS And Not MyST.Use_FS_ROT Then
				MyST.ToeFS = MyST.ToeFSpas
				MyST.ReqToe = Tmp
			End If
			If Not MyST.Use_FS_PAS And MyST.Use_FS_ROT Then
				MyST.ToeFS = MyST.ToeFSrot
				MyST.ReqToe = zS
			End If
			
			' A governing toe factor below 1 marks the stage failed.
			If MyST.ToeFS < 1 Then
				MyST.HasFailed = True
			Else
				MyST.HasFailed = False
			End If
		Catch ex As Exception
			' Any error in the toe checks records a factor of 1 and marks the stage failed.
			MyST.ToeFS = 1
			MyST.HasFailed = True
		End Try
		
		If Not ReSolve_Ptop Then
			' Set_Value gets zero and the range from the bottom support node to the last wall node
			' for the moment and shear arrays.
			Set_Value(0, SN(Ibot), MyW.Nd, MG)
			Set_Value(0, SN(Ibot), MyW.Nd, Vj)
			Try
				Set_Value(0, SN(Ibot) + 1, MyW.Nd, Vi)
			Catch ex As Exception
			End Try
		End If
		
		For k = 0 To MyW.Nd
			' Results are stored in column MyN of the wall's per-stage arrays.
			MyW.VI(k, MyN) = Vi(k)
			MyW.VJ(k, MyN) = Vj(k)
			MyW.M(k, MyN) = MG(k)
			MyW.dx(k, MyN) = DX(k)
		Next k
		
		IB = SN2.GetUpperBound(0)
		iCount = -1
		' Counts every support active in stage MyN, with no wall or angle filter.
		For k = 0 To MySP.GetUpperBound(0)
			If MySP(k).IsActive(MyN) Then iCount = iCount + 1
		Next k
		
		' When supports outnumber distinct nodes, each node's reaction is split equally among its
		' supports via XS. E.g. RTot 40 with DupCount 1 gives each support 20.
		If iCount > IB Then
			For k = 0 To Ibot
				zS = MyW.EL(SN(k))
				For m = 0 To IB
					If SN2(m) = SN(k) Then
						For j = 0 To DupCount(m)
							Tmp = RTot(k) / (DupCount(m) + 1)
							Place_SupportReaction(MyN, MySP(CInt(XS(m, j))), MyW.S, Tmp, DR_Side, Windex)
						Next j
					End If
				Next m
			Next k
		End If
		
	End Sub
	''' <summary>
	''' Near-end (top) fixed-end moment of the span nStart to nFinish, returned negated. The
	''' pressure part comes from FX_M_TRAPEZOID_RIGHT per segment, using wj at the segment top and
	''' wi at its bottom.
	''' </summary>
	Public Function FX_M1(ByVal MyN As Integer, ByVal wi() As Double, ByVal wj() As Double, ByVal QL() As Double, ByVal nStart As Integer, ByVal nFinish As Integer, ByRef MyW As Wall) As Double
		Dim i As Integer
		Dim MySum As Double = 0
		FX_M1 = 0
		
		Dim MyD As Double
		Dim L As Double
		Dim z As Double
		Dim z1 As Double
		Dim z2 As Double
		Dim dL As Double
		Dim dD As Double
		Dim dB As Double
		Dim e As Double
		Dim f As Double
		Dim a As Double
		Dim b As Double
		Dim A1 As Double
		
		L = MyW.EL(nStart) - MyW.EL(nFinish)
		
		''Integrate the part under line load
		For i = nStart To nFinish - 1
			
			a = MyW.EL(i)
			b = MyW.EL(i + 1)
			dL = wj(i)
			dD = wi(i + 1)
			
			Try
				' Segments of zero length, or whose integration throws, add nothing.
				If b = a Then
					A1 = 0 'zero length pipe do not make contribution
				Else
					A1 = FX_M_TRAPEZOID_RIGHT(dL, dD, a, b, MyW.EL(nFinish), MyW.EL(nStart))
				End If
			Catch ex As Exception
				A1 = 0
			End Try
			
			MyD += A1
		Next i
		
		FX_M1 = 0
		MySum = 0
		' Point loads use P·f·(L-f)²/L² with f measured from nStart. E.g. L=10 and P=6 at f=4 give
		' 8.64. QL(nStart) is excluded and QL(nFinish) adds zero.
		For i = nStart To nFinish - 1 'This starts with highest pile node
			f = MyW.EL(nStart) - MyW.EL(i + 1)
			dB = L - f
			MySum = MySum + QL(i + 1) * dB * dB * f / (L ^ 2)
		Next i
		
		MyD = MyD + MySum
		
		FX_M1 = -MyD
		
	End Function
	''' <summary>
	''' Far-end (bottom) fixed-end moment of the span nStart to nFinish, returned with positive
	''' sign.
	''' </summary>
	Public Function FX_M2(ByVal MyN As Integer, ByVal wi() As Double, ByVal wj() As Double, ByVal QL() As Double, ByVal nStart As Integer, ByVal nFinish As Integer, ByRef MyW As Wall) As Double
		Dim i As Integer
		Dim MySum As Double = 0
		FX_M2 = 0
		
		Dim MyD As Double
		Dim L As Double
		Dim dL As Double
		Dim dD As Double
		Dim dB As Double
		Dim z As Double
		Dim z1 As Double
		Dim z2 As Double
		Dim A1 As Double
		Dim e As Double
		Dim f As Double
		Dim a As Double
		Dim B As Double
		Dim m As Double
		Dim r2 As Double
		Dim R1 As Double
		
		L = MyW.EL(nStart) - MyW.EL(nFinish)
		
		''Integrate the part under line load
		For i = nStart To nFinish - 1
			
			f = MyW.EL(nStart) - MyW.EL(i)
			z1 = MyW.EL(nStart) - MyW.EL(i + 1)
			dL = wj(i)
			dD = wi(i + 1)
			
			Try
				If z1 = f Then
					A1 = 0 'zero length pipe do not make contribution
				Else
					' The load is linear over the segment, w(z)=dL+m(z-f). r2, R1 and A are the
					' coefficients of its exact integral of w(z)·z²(L-z)/L² from f to z1.
					m = (dD - dL) / (z1 - f)
					r2 = -m / 5
					R1 = (L * m + m * f - dL) / 4
					A = (dL * L - L * m * f) / 3
					A1 = r2 * ((z1 ^ 5) - (f ^ 5)) + R1 * ((z1 ^ 4) - (f ^ 4)) + A * ((z1 ^ 3) - (f ^ 3))
					A1 /= (L ^ 2)
				End If
			Catch ex As Exception
				A1 = 0
			End Try
			
			MyD += A1
			
		Next i
		
		MySum = 0
		FX_M2 = 0
		' Point loads use P·(L-z)·z²/L². E.g. L=10 and P=6 at z=4 give 5.76.
		For i = nStart To nFinish - 1
			z = MyW.EL(nStart) - MyW.EL(i + 1)
			dB = L - z
			MySum = MySum + QL(i + 1) * dB * z * z / (L ^ 2)
		Next i
		
		MyD = MyD + MySum
		
		FX_M2 = MyD
		
	End Function
	''' <summary>
	''' Converts DX from inches to feet and EI by 1/144, then returns -6·EI·DX/L². E.g. EI=144000,
	''' DX=12 and L=10 give -60.
	''' </summary>
	Public Function FM_DX(ByVal EI As Double, ByVal L As Double, ByVal DX As Double, ByVal Top As Boolean)
		Dim ModneVin As Integer
		ModneVin = 1
		
		DX /= 12 'Now converted to feet
		EI /= 144 'Ported to wall ei as ksf-ft2
		
		If Top Then
			ModneVin = -1
		Else
			ModneVin = -1
		End If
		
		FM_DX = (ModneVin * 6) * EI * DX / ((L ^ 2))
		
	End Function
End Module
