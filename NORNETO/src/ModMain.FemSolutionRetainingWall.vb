' Solves one stage of a supported retaining-wall stem as a continuous beam.
' FEM_Solution_Fixed_RT_wall gathers the wall's active supports and places line loads, total and
' water pressures on the nodes. It then picks a bottom node where the net pressure changes sign
' and balances end moments between reaction points by moment distribution. The resulting reactions
' go back to the supports, and shear, moment, stiffness, slope and deflection are then placed
' along the wall. Reallign_DX then pins deflections at the reaction points span by span, and every
' result is stored in the wall's arrays at column MyN.
Partial Module ModMain
	''' <summary>
	''' Node arrays run from index 0 at the top to MyW.Nd at the bottom. Segment i lies between
	''' nodes i and i+1, with QM(i) the pressure at its top and Q(i+1) the pressure at its bottom,
	''' so a node can carry a jump in pressure.
	''' </summary>
	Public Sub FEM_Solution_Fixed_RT_wall(ByVal MyN As Integer, ByRef MyW As Wall, ByRef MyST As Stage, ByRef MySP() As Support, ByVal MyGWT As GroundWater, ByRef MyB As Boring, ByVal DR_Side As Integer, ByVal RS_Side As Integer, ByVal iStem As Integer, ByRef MyU As Integer, ByVal Windex As Integer, ByRef DS As DesignSection, ByRef TempUserCode As General_SoilCode, ByRef SoilCase1 As Integer, ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double, ByRef EchoString As String, ByRef MySpaceS As String)
		Dim i As Integer
		Dim j, k As Integer
		Dim A() As Integer
		Dim B() As Integer
		Dim iCur As Integer
		Dim L, M, K1, Y_shift As Double
		Dim FSpas As Double
		Dim FSrot As Double
		''''''''''''''''''''
		Dim RunPAS As Boolean
		Dim FSmin As Double
		''''''''''''''''''''
		Dim iMaxStem As Integer
		''''''''''''''''''''
		Dim iCount As Integer
		Dim iSP_Count As Integer
		Dim iSP_GO_Count As Integer
		''''''''''''''''''''
		Dim iTopSupport As Integer
		''''''''''''''''''''
		Dim V() As Double
		Dim Q() As Double, QM() As Double
		Dim QL() As Double
		Dim DX() As Double
		Dim R() As Double
		Dim iBOT As Integer
		Dim iTOP As Integer
		Dim FH As Double
		Dim VI() As Double
		Dim VJ() As Double
		Dim M1() As Double
		Dim M1chk As Double
		Dim M2chk As Double
		Dim dQ As Double
		Dim Z1 As Double
		Dim Z2 As Double
		Dim VI1() As Double
		Dim VJ1() As Double
		Dim CarryI() As Double
		Dim CarryJ() As Double
		Dim M2() As Double
		Dim D() As Double
		Dim F1() As Double
		Dim FAC() As Double
		Dim HL() As Double
		Dim EL() As Double
		Dim RTOP() As Double
		Dim BL() As Double
		Dim BOT() As Double
		''''''''''''''''''''
		Dim iST As Integer
		Dim QL_ORG() As Double
		Dim VI_ORG() As Double
		Dim VJ_ORG() As Double
		Dim dx_ORG() As Double
		Dim QBOT As Double


		''''''''''''''''''''
		iCount = MySP.GetUpperBound(0)
		' iSP_Count is the last filled index of A and B, so -1 means none yet. A holds each
		' support's node from Find_iAtEL and B its position in MySP.
		iSP_Count = -1
		''''''''''''''
		For i = 0 To iCount
			' Piles and tiedowns stay out of the span model; only active supports tied to this
			' wall at either end become reaction points.
			If SupportIsPile(MyN, DS.RT_Wal(Windex), Windex, MySP(i), False) Then
				'skip
			ElseIf SupportIsTiedown(MyN, DS.RT_Wal(Windex), Windex, MySP(i), False) Then
				'skip
			Else

				If MySP(i).IsActive(MyN) Then
					If MySP(i).WallIndex = Windex Or MySP(i).WallIndexEnd = Windex Then
						iSP_Count = iSP_Count + 1
						ReDim Preserve A(iSP_Count)
						ReDim Preserve B(iSP_Count)
						A(iSP_Count) = Find_iAtEL(MyW, MySP(i).Z)
						B(iSP_Count) = i
					End If
				End If
			End If
		Next i

		' Exchange sort by node index, with B swapped alongside A so each node keeps its support
		' record. Equal nodes are both kept.
		For j = 0 To iSP_Count
			For k = j To iSP_Count

				If A(j) > A(k) Then
					iCur = A(j)
					iSP_GO_Count = B(j)
					A(j) = A(k)
					B(j) = B(k)
					A(k) = iCur
					B(k) = iSP_GO_Count
				End If
			Next k
		Next j
		'list is now sorted form top to bottom
		'''''''''''''''''''''
		j = MyST.SurfaceL.GetUpperBound(0)
		' The lower of the last left surface point and the first right surface point, passed to
		' the line load placement.
		Y_shift = System.Math.Min(MyST.SurfaceL(j).Y, MyST.SurfaceR(0).Y)

		iMaxStem = MyW.Nd
		'-----------------arrays within scope of procedure------------------
		ReDim VI(iMaxStem)
		ReDim VJ(iMaxStem)
		ReDim Q(iMaxStem)
		ReDim QM(iMaxStem)
		ReDim QL(iMaxStem)
		ReDim R(iMaxStem)
		ReDim V(iMaxStem)
		ReDim QL_ORG(iMaxStem)
		ReDim DX(iMaxStem)
		ReDim dx_ORG(iMaxStem)
		'------------------------------------------------------------------

		''''''''''''''''''''
		RunPAS = False
		'Place the walls lateral line loads on the wall()
		Place_LineLoadQ(MyN, QL, MyW, MyST, MyGWT, MyB, Y_shift, DR_Side, Windex, DS, TempUserCode, SoilCase1, UseStandardFactorB, StandardFactor, EchoString, MySpaceS)

		'Place the walls lateral total pressures on the wall() also place Hydro loads
		Place_TotalPres(MyN, MyW, Q, QM, Y_shift, DR_Side, TempUserCode.S(SoilCase1).F_WaterDR, TempUserCode.S(SoilCase1).F_WaterRES, MyST.UseNetWaterForceMethod)

		'Pass water levels to TW() and RES wl
		Pass_WL_ToWall(MyW, MyN, Q, QM)

		' Scan down from the excavation node for the first node whose net pressure QM takes the
		' other sign (not positive for DR_Side -1, not negative for DR_Side 1). The bottom is that
		' node or the one above, by the smaller pressure magnitude: QM(i) = -2 against Q(i-1) = 5
		' picks i. The last node is never chosen by the scan.
		If DR_Side = -1 Then
			For i = MyW.iExc(MyN) To iMaxStem
				If QM(i) <= 0 And i < iMaxStem Then
					If System.Math.Abs(QM(i)) <= System.Math.Abs(Q(i - 1)) Then
						iBOT = i
						FH = MyW.EL(iBOT)
					Else
						iBOT = i - 1
						FH = MyW.EL(iBOT)
                    End If
                    GoTo ExitPoint
				End If
			Next i

		End If 'DR_Side=-1 (Active side is looking from outside / facing RT

		If DR_Side = 1 Then
			For i = MyW.iExc(MyN) To iMaxStem
                If QM(i) >= 0 And i < iMaxStem Then
                    If System.Math.Abs(QM(i)) <= System.Math.Abs(Q(i - 1)) Then
                        iBOT = i
                    Else
                        iBOT = i - 1
                    End If
                    GoTo ExitPoint
                End If
            Next i
        End If

        ' Reached only when the scan finds no sign change, so the bottom falls back to the last
        ' node.
        RunPAS = True
        iBOT = MyW.Nd

ExitPoint:

        ' The bottom never goes below iStem. From here on RunPAS is False, so each later test of
        ' it takes the Not RunPAS path.
        iBOT = System.Math.Min(iStem, iBOT)
        RunPAS = False

		'check if any supports are below the bottom
		For i = 0 To iSP_Count
			If A(i) > iBOT Then
				iSP_Count = i - 1
				ReDim Preserve A(iSP_Count)
				ReDim Preserve B(iSP_Count)
				Exit For
			End If
		Next i

		'add ibo to the list of spaces
		If iSP_Count >= 0 AndAlso A(iSP_Count) = iBOT Then
			'the last support is the bottom entry, so the span count drops by one
            iTopSupport = iSP_Count
            iSP_Count = iSP_Count - 1
		ElseIf (iSP_Count < 0 OrElse A(iSP_Count) < iBOT) And Not RunPAS Then
			' The bottom becomes an extra reaction point, with B = -1 as it has no support record;
			' with every support below the bottom it is the only one, and the stem a cantilever.
			' The reaction loop skips it by its B of -1. When the bottom falls on
			' the last support, that support takes the bottom reaction.
			iTopSupport = iSP_Count + 1
			ReDim Preserve A(iSP_Count + 1)
			ReDim Preserve B(iSP_Count + 1)
			A(iSP_Count + 1) = iBOT
			B(iSP_Count + 1) = -1
		End If

		'if shear checks use iBot = iStem the reaction below stem points up
		If RunPAS Then
			'adjust count
			iTopSupport = iSP_Count
		End If
		'-------------------------------arrays with in scope of a procedure
		ReDim HL(iSP_Count)
		ReDim F1(iTopSupport)
		ReDim FAC(iTopSupport)
		ReDim M2(iTopSupport)
		ReDim M1(iTopSupport)
		ReDim EL(iTopSupport)
		ReDim BOT(iTopSupport)
		ReDim VI1(iTopSupport)
		ReDim VJ1(iTopSupport)
		ReDim CarryI(iTopSupport)
		ReDim CarryJ(iTopSupport)
		ReDim BL(iTopSupport)
		ReDim D(iTopSupport)
		ReDim VI_ORG(iTopSupport)
		ReDim VJ_ORG(iTopSupport)
		ReDim RTOP(iTopSupport)
        '------------------------------------------------------------------
		For i = 0 To iTopSupport
			' Elevations are kept unrounded. Two points at the same elevation give a zero span HL.
			EL(i) = MyW.EL(A(i))
		Next i

		For i = 1 To iTopSupport
			' HL(i-1) is MyW.EL at reaction i-1 minus MyW.EL at reaction i.
			HL(i - 1) = EL(i - 1) - EL(i)
		Next i

		' Distribution factors by span stiffness 1/HL: F1 is a joint's share to the span above,
		' FAC to the span below. Spans of 10 above and 5 below give F1 = 0.1/0.3 = 1/3 and FAC =
		' 2/3. The top joint sends its whole unbalance down, acting as a pin that holds the
		' cantilever moment; the bottom has both factors zero, acting as a fixed end.
		F1(0) = 0
		FAC(0) = 1
		For i = 0 To iSP_Count
			If i > 0 Then
				F1(i) = 1 / HL(i - 1) / (1 / HL(i - 1) + 1 / HL(i))
				FAC(i) = 1 / HL(i) / (1 / HL(i - 1) + 1 / HL(i))
			End If
		Next i

		If RunPAS Then
			F1(iSP_Count) = 0
			FAC(iSP_Count) = 0
		Else
			F1(iTopSupport) = 0
			FAC(iTopSupport) = 0
		End If

		Try
            ' M2 holds the moment at each joint's upper side and M1 at its lower side. M2(0) comes
            ' from Mtop_about_i and is zero if that call throws.
            M2(0) = Mtop_about_i(A(0), 0, MyW, QL, Q, QM, 0, DR_Side)
        Catch ex As Exception
            M2(0) = 0
        End Try


        If RunPAS = False Then
            ' M1(i) is the starting end moment at the top of span i, from FX_M1N for the span's
            ' end nodes.
            For i = 0 To iSP_Count
                L = MyW.EL(A(i))
                FH = MyW.EL(A(i + 1))
                M = QM(A(i))
                K1 = Q(A(i + 1))

                '-------------
                M1(i) = FX_M1N(MyN, Q, QM, QL, A(i), A(i + 1), MyW)
                M1chk = FX_M1(MyN, Q, QM, QL, A(i), A(i + 1), MyW)
            Next i

        Else
            For i = 0 To iSP_Count - 1
                M1(i) = FX_M1N(MyN, Q, QM, QL, A(i), A(i + 1), MyW)
                M1chk = FX_M1(MyN, Q, QM, QL, A(i), A(i + 1), MyW)

            Next i

        End If
        If Not RunPAS Then
            ' No span lies below the bottom reaction, so its lower-side moment starts at zero.
            M1(iTopSupport) = 0
        Else
            Try
                M1(iTopSupport) = Mbot_about_i(A(iTopSupport), MyW.Nd, MyW, QL, Q, QM, 0, DR_Side)

                M1chk = Mbot_about_i(A(iTopSupport), MyW.Nd, MyW, QL, Q, QM, 0, DR_Side)


            Catch ex As Exception

            End Try

        End If

        For i = 1 To iTopSupport
            ' M2(i) is the starting end moment at the bottom of span i-1, the upper side of joint
            ' i.
            M2(i) = FX_M2N(MyN, Q, QM, QL, A(i - 1), A(i), MyW)

            M2chk = FX_M2(MyN, Q, QM, QL, A(i - 1), A(i), MyW)


        Next i

        'By this methods reactions simply balance the moments
        For i = 0 To iTopSupport
            ' First balancing pass: each joint's unbalance M2 + M1 is split by F1 and FAC with the
            ' opposite sign, so every joint except the bottom one sums to zero.
            L = M2(i) + M1(i)
            VI1(i) = -F1(i) * L
            VJ1(i) = -FAC(i) * L

            M2(i) = M2(i) + VI1(i)
            M1(i) = M1(i) + VJ1(i)
        Next i
        If RunPAS = False Then
            ' Eighty fixed cycles with no convergence test. Half of each balancing moment sent
            ' into a span carries to its far end: VJ1(i) from the top of span i to joint i+1,
            ' VI1(i+1) from its bottom to joint i. The carried moments are then balanced again at
            ' each joint.
            For j = 1 To 80

                For i = 0 To iSP_Count
                    CarryI(i + 1) = VJ1(i) / 2
                    CarryJ(i) = VI1(i + 1) / 2

                    M2(i + 1) = M2(i + 1) + CarryI(i + 1)
                    M1(i) = M1(i) + CarryJ(i)


                Next i

                For i = 0 To iTopSupport
                    L = CarryI(i) + CarryJ(i)
                    VI1(i) = -F1(i) * L
                    VJ1(i) = -FAC(i) * L

                    M2(i) = M2(i) + VI1(i)
                    M1(i) = M1(i) + VJ1(i)
                Next i
            Next j
        End If
        If RunPAS Then
            For j = 1 To 50

                For i = 0 To iSP_Count - 1
                    CarryI(i + 1) = VJ1(i) / 2
                    CarryJ(i) = VI1(i + 1) / 2

                    M2(i + 1) = M2(i + 1) + CarryI(i + 1)
                    M1(i) = M1(i) + CarryJ(i)
                Next i

                For i = 0 To iSP_Count
                    L = CarryI(i) + CarryJ(i)
                    VI1(i) = -F1(i) * L
                    VJ1(i) = -FAC(i) * L

                    M2(i) = M2(i) + VI1(i)
                    M1(i) = M1(i) + VJ1(i)
                Next i
            Next j
        End If
        '-------------------------------------
        Try
            ' BL(0) sums the load above the top reaction: each segment's trapezoid resultant,
            ' (QM(i) + Q(i+1)) times height over two, plus its line load. The line load at the
            ' reaction node is added last, and an exception leaves BL(0) zero.
            For i = 0 To A(0) - 1
                BL(0) = BL(0) + ((QM(i) + Q(i + 1)) * (MyW.EL(i) - MyW.EL(i + 1))) / 2 + QL(i)
            Next i
            BL(0) = BL(0) + QL(A(0))
        Catch ex As Exception
            BL(0) = 0
        End Try
        If RunPAS Then
            Try
                For i = A(iSP_Count) To MyW.Nd - 1
                    D(iSP_Count) = D(iSP_Count) + ((QM(i) + Q(i + 1)) * (MyW.EL(i) - MyW.EL(i + 1))) / 2 + QL(i)
                Next i
                D(0) = D(0) + QL(A(iSP_Count))
            Catch ex As Exception

            End Try

        End If
        ' iMaxStem is reused as the span counter. For each span, FH is the total load and L its
        ' moment about the lower reaction. Statics give D = L / HL at the upper reaction and BL =
        ' FH - D at the lower one.
        For iMaxStem = 1 To iTopSupport
            L = 0
            FH = 0
            For i = A(iMaxStem - 1) To A(iMaxStem) - 1
                FH = FH + ((QM(i) + Q(i + 1)) * (MyW.EL(i) - MyW.EL(i + 1))) / 2 + QL(i)

                ' dQ is the pressure gradient over the segment; Z1 and Z2 are its top and bottom
                ' heights above the lower reaction.
                dQ = (QM(i) - Q(i + 1)) / (MyW.EL(i) - MyW.EL(i + 1))
                Z1 = MyW.EL(i) - MyW.EL(A(iMaxStem))
                Z2 = MyW.EL(i + 1) - MyW.EL(A(iMaxStem))

                ' Integral of q(z)·z from Z2 to Z1 with q = Q(i+1) + dQ·(z - Z2). A uniform
                ' pressure of 3 with Z1 = 2 and Z2 = 0 has dQ = 0 and adds 3·2 = 6, the resultant
                ' 6 at lever arm 1.
                L = L + Q(i + 1) * ((Z1 ^ 2) / 2 - (Z2 ^ 2) / 2) + dQ * (
                         (Z1 ^ 3) / 3 - (Z2 ^ 3) / 3) -
                                  dQ * (Z2 * (Z1 ^ 2) / 2 - Z2 * (Z2 ^ 2) / 2)

                ' A line load at the segment's top node acts at height Z1 above the lower
                ' reaction.
                L += QL(i) * Z1

            Next i
            D(iMaxStem - 1) = L / HL(iMaxStem - 1)
            BL(iMaxStem) = FH - D(iMaxStem - 1)
        Next iMaxStem


        If Not RunPAS Then
            ' Final end moments add a couple to each span, -L/HL at its upper reaction and +L/HL
            ' at its lower one, leaving the span's total reaction unchanged.
            For i = 0 To iSP_Count
                L = M1(i) + M2(i + 1)
                VJ_ORG(i) = -L / HL(i)
                VI_ORG(i + 1) = L / HL(i)
            Next i
        Else
            For i = 0 To iSP_Count - 1
                L = M1(i) + M2(i + 1)
                VJ_ORG(i) = -L / HL(i)
                VI_ORG(i + 1) = L / HL(i)
            Next i
        End If
        For i = 0 To iTopSupport
            ' Each total reaction is the cantilever or simple-span share plus the end-moment
            ' shear. It goes into R at its node with the sign reversed.
            RTOP(i) = BL(i) + D(i) + VJ_ORG(i) + VI_ORG(i)
        Next i

        For i = 0 To iTopSupport
            R(A(i)) = -RTOP(i)
        Next i
        ' iSP_Count becomes the last reaction when the bottom is a real support or there are no
        ' spans, so A(iSP_Count) below is the lowest point the deflection pass uses.
        If B(iTopSupport) >= 0 Or iSP_Count < 0 Then iSP_Count = iTopSupport

        For i = 0 To iTopSupport
            If B(i) >= 0 Then Place_SupportReaction(MyN, MySP(B(i)), MyW.S, RTOP(i), DR_Side, Windex)


        Next i

        Place_Shear(MyN, MyW, VI, VJ, Q, QM, QL, R)


        Place_Moment(MyN, MyW, V, VI, VJ, Q, QM, QL)


        SetUpWallEI(MyW, MyN, V, MyU, DS)

        If Not RunPAS Then

            'Forced Cantilever above support 01 is going to be zero!!!!
            If iBOT + 1 < MyW.Nd Then
                ' Loads, shears and moments below the bottom node are cleared, so that part of the
                ' stem has no effect on the slopes and deflections placed next.
                QM(iBOT) = 0
                VJ(iBOT) = 0
                For i = iBOT + 1 To MyW.Nd
                    Q(i) = 0
                    QM(i) = 0
                    VI(i) = 0
                    VJ(i) = 0
                    QL(i) = 0
                    V(i) = 0
                Next i


            End If
            Place_CantSlope(MyN, MyW, QL_ORG, V, VI, VJ, Q, QM, QL, DS.ProjectInfo)

            Place_CantDeflections(MyN, MyW, DX, dx_ORG, QL_ORG, V, VI, VJ, Q, QM, QL, DS.ProjectInfo)

            ' Deflections are first placed as for a cantilever, then each span is pinned to zero
            ' at both reaction points, bottom span first. Each call also moves the nodes above its
            ' upper point but not those below, so spans already set stay at zero while those above
            ' are carried along.
            Reallign_DX(MyN, MyW, iBOT, A(iSP_Count), DX, 0, 0, False, True, False)


            For i = iSP_Count To 1 Step -1
                Reallign_DX(MyN, MyW, A(i), A(i - 1), DX, 0, 0, False, True, False)

            Next i

        Else  'run FEM PAS
            Place_CantSlope(MyN, MyW, QL_ORG, V, VI, VJ, Q, QM, QL, DS.ProjectInfo)

            Place_CantDeflections(MyN, MyW, DX, dx_ORG, QL_ORG, V, VI, VJ, Q, QM, QL, DS.ProjectInfo)

            Reallign_DX(MyN, MyW, A(iTopSupport), A(iSP_Count - 1), DX, 0, 0, False, True, True)


            If iSP_Count - 1 > 1 Then
                For i = iSP_Count - 1 To 1 Step -1
                    Try
                        Reallign_DX(MyN, MyW, A(i), A(i - 1), DX, 0, 0, False, True, False)

                    Catch ex As Exception
                        MsgBox(ex.ToString)
                    End Try
                Next i

            End If


        End If

        'Run Methods after the reactions are known
        Try
            ' Toe safety factors are run only now, because the passive check takes the lowest
            ' reaction RTOP(iTopSupport) and its node.
            If MyST.Use_FS_ROT Then MyST.ToeFSrot = FS_Toe_MULTI(MyN, MyW, MyST, DR_Side, A(iSP_Count), QL, MyW.EL(MyW.iExc(MyN)), FH, TempUserCode.S(SoilCase1).F_WaterDR, TempUserCode.S(SoilCase1).F_WaterRES, MyST.UseNetWaterForceMethod, MyST.ToeFSrot_Mdr, MyST.ToeFSrot_Mres, 0, EchoString, MySpaceS)
            If RunPAS = False Then
                If MyST.Use_FS_PAS Then MyST.ToeFSpas = FS_Toe_MULTI_PAS(MyN, MyW, MyST, DR_Side, A(iSP_Count), QL, MyW.EL(MyW.iExc(MyN)), RTOP(iTopSupport), A(iTopSupport), L, TempUserCode.S(SoilCase1).F_WaterDR, TempUserCode.S(SoilCase1).F_WaterRES, MyST.UseNetWaterForceMethod, MyST.ToeFSpas_Fdr, MyST.ToeFSpas_Fres, EchoString, MySpaceS)

            Else 'when shear check use iStem
                If MyST.Use_FS_PAS Then
                    i = CInt(Int(A(iSP_Count) + MyW.iExc(MyN)) / 2)

                    MyST.ToeFSpas = FS_Toe_MULTI_PAS(MyN, MyW, MyST, DR_Side, A(iSP_Count), QL, MyW.EL(MyW.iExc(MyN)), 0, i, L, TempUserCode.S(SoilCase1).F_WaterDR, TempUserCode.S(SoilCase1).F_WaterRES, MyST.UseNetWaterForceMethod, MyST.ToeFSpas_Fdr, MyST.ToeFSpas_Fres, EchoString, MySpaceS)


                End If

            End If

            ' ToeFS is the smaller of the enabled checks, and ReqToe takes L, FH or their larger
            ' value to match. With neither check enabled, ToeFS keeps its earlier value.
            If MyST.Use_FS_PAS And MyST.Use_FS_ROT Then
                MyST.ToeFS = System.Math.Min(MyST.ToeFSpas, MyST.ToeFSrot)
                MyST.ReqToe = System.Math.Max(L, FH)
            End If

            If MyST.Use_FS_PAS And Not MyST.Use_FS_ROT Then
                MyST.ToeFS = MyST.ToeFSpas
                MyST.ReqToe = L
            End If

            If Not MyST.Use_FS_PAS And MyST.Use_FS_ROT Then
                MyST.ToeFS = MyST.ToeFSrot
                MyST.ReqToe = FH
            End If

            ' A factor below 1 marks the stage failed; an exception sets ToeFS to 1 and also marks
            ' it failed.
            If MyST.ToeFS < 1 Then
                MyST.HasFailed = True
            Else

                MyST.HasFailed = False

            End If
        Catch ex As Exception
            MyST.ToeFS = 1
            MyST.HasFailed = True

        End Try


        If Not RunPAS Then
            Set_Value(0, A(iTopSupport), MyW.Nd, V)

            Set_Value(0, A(iTopSupport), MyW.Nd, VJ)
            Try
                Set_Value(0, A(iTopSupport) + 1, MyW.Nd, VI)

            Catch ex As Exception

            End Try


        End If
        ' Results for this stage go into column MyN of the wall's arrays.
        For i = 0 To MyW.Nd
            MyW.VI(i, MyN) = VI(i)
            MyW.VJ(i, MyN) = VJ(i)
            MyW.M(i, MyN) = V(i)
            MyW.dx(i, MyN) = DX(i)

        Next i

	End Sub
	''' <summary>
	''' Builds DX upward from node iST, starting from the DX(iST) passed in. Along each segment the
	''' moment is a polynomial in height z above its bottom: load wb, load slope swp, shear -VJ(J)
	''' and a constant term. Integrating it twice over the height and dividing by MyW.EI(J, MyN)/144
	''' gives the increment added to the node below's value.
	''' </summary>
	Sub CALC_WallDX(ByVal MyN As Integer, ByRef MyW As Wall, ByRef wt() As Double, ByRef wb() As Double, ByRef QL() As Double, ByRef VI() As Double, ByRef VJ() As Double, ByRef M1() As Double, ByVal BaseD As Double, ByRef DX() As Double, ByVal iST As Integer)
		Dim J As Integer
		Dim FX_M1 As Double
		Dim FX_VI1 As Double
		Dim VT1 As Double
		Dim VB1 As Double
		Dim H1 As Double
		Dim wt1 As Double
		Dim wb1 As Double
		Dim swp As Double
        Dim fx_dd1 As Object
        Dim fx_dd2 As Object
        Dim fx_d1 As Object
        Dim fx_d2 As Object
        For J = iST To 1 Step -1

			H1 = MyW.EL(J - 1) - MyW.EL(J)
			wt1 = wt(J)
			wb1 = wb(J - 1)
			swp = (wt1 - wb1) / H1


			fx_d1 = -VJ(J)
			' fx_d2 makes the polynomial's value at z = H1 equal MyW.M(J-1, MyN) - MyW.M(J, MyN);
			' VT1 on the next line recomputes that same difference.
			fx_d2 = MyW.M(J - 1, MyN) - MyW.M(J, MyN) - ((wb1 * H1 ^ 2) / 2 + (swp * H1 ^ 3) / 6 + fx_d1 * H1)

			fx_dd1 = 0
			fx_dd2 = 0


			VT1 = fx_d2 + ((wb1 * H1 ^ 2) / 2 + (swp * H1 ^ 3) / 6 + fx_d1 * H1)

			FX_VI1 = M1(J - 1)

			VB1 = MyW.EI(J, MyN) / 144

            ' Double integral of the moment polynomial from 0 to H1, with both constants fx_dd1
            ' and fx_dd2 zero, so each segment starts with zero slope at its bottom node.
            FX_M1 = (((((((wb1 * H1 ^ 4) / 24) + (swp * H1 ^ 5) / 120) + ((fx_d1 * H1 ^ 3) / 6) + ((fx_d2 * H1 ^ 2) / 2)) + (fx_dd1 * H1)) + fx_dd2) / VB1)

			FX_VI1 = (M1(J - 1) - M1(J)) / H1

			VT1 = ((M1(J) * H1 ^ 2) / 2 + (FX_VI1 * H1 ^ 3) / 6) / VB1

			DX(J - 1) = DX(J) + FX_M1

		Next J

		' Nodes from the top through iST are multiplied by 12, and every node below iST is then
		' set to zero.
		For J = iST To 0 Step -1
			DX(J) = DX(J) * 12
		Next J


		For J = iST + 1 To MyW.Nd
			Try
				DX(J) = 0
			Catch ex As Exception

			End Try

		Next J

	End Sub
	''' <summary>
	''' Shifts and tilts DX by a straight line in MyW.EL, so node iBOT ends at DxB and node iTOP at
	''' DxB + DxT; flags extend the same line above iTOP and below iBOT. iBOT must be the higher
	''' index, as the loops step down from it. With DX 0.3 at iBOT and 0.8 at iTOP, targets 0, and
	''' MyW.EL 0 and 10: the shift leaves 0 and 0.5, Slope is 0.05, and a node at 4 holding 0.6 ends
	''' at 0.6 - 0.3 - 0.2 = 0.1.
	''' </summary>
	Public Sub Reallign_DX(ByVal MyN As Integer, ByRef MyW As Wall, ByVal iBOT As Integer, ByVal iTOP As Integer, ByRef DX() As Double, ByVal DxB As Double, ByVal DxT As Double, ByVal UseCons_DXbelowIst As Boolean, ByVal IncludeAboveItop As Boolean, ByVal IncludeBelowBot As Boolean)
		'Used to make the wall same at and below support reactions and the base of the stem
		'At supports above Ist the reactions above Ist produce a slope to the support
		'Deflection of the wall at and below IST is constant
		Dim J As Integer

		Dim D1 As Double
		Dim Slope As Double

		' Equal end nodes leave DX untouched, which also avoids dividing by a zero height.
		If iBOT = iTOP Then GoTo ExitPoint

		D1 = DX(iBOT) - DxB

		If IncludeAboveItop And iTOP > 0 Then
            For J = iTOP - 1 To 0 Step -1
                DX(J) = DX(J) - D1
            Next J
        End If
		If IncludeBelowBot And iBOT < MyW.Nd Then
            For J = iBOT + 1 To MyW.Nd
                DX(J) = DX(J) - D1
            Next J
        End If

        For J = iBOT To iTOP Step -1
            DX(J) = DX(J) - D1
        Next J

		' DX(iBOT) already equals DxB here, so removing this slope brings DX(iTOP) to DxB + DxT.
		Slope = (DX(iTOP) - DxT - DX(iBOT)) / (MyW.EL(iTOP) - MyW.EL(iBOT))

		For J = iBOT To iTOP Step -1
			DX(J) = DX(J) - Slope * (MyW.EL(J) - MyW.EL(iBOT))
		Next J

		If IncludeAboveItop And iTOP > 0 Then
            For J = iTOP - 1 To 0 Step -1
                DX(J) = DX(J) - Slope * (MyW.EL(J) - MyW.EL(iBOT))
            Next J
        End If

		If IncludeBelowBot And iBOT < MyW.Nd Then
            For J = iBOT + 1 To MyW.Nd
                DX(J) = DX(J) - Slope * (MyW.EL(J) - MyW.EL(iBOT))
            Next J
        End If

		' When set, every node from iBOT down is made flat at DxB, overriding the tilt there.
		If UseCons_DXbelowIst Then
            For J = iBOT To MyW.Nd
                DX(J) = DxB
            Next J
        End If
ExitPoint:

    End Sub

End Module
