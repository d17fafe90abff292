' Holds the per-element routines that match wall-element nodes to the base wall's node elevations,
' decide which base-wall nodes and springs take part in a stage from element and wall extents, and
' reduce per-stage forces into envelopes and demand/capacity ratios. SetElevationsAllElements
' calls SetElevationsFromBaseWall for each element of a wall, which calls ResetResultElements to
' size and zero every result array. SetEnvelopes then runs Calculate_ResultEnvelope on each
' element. SetInitialGlobalEnvelope seeds the cross-run envelopes and SetGlobalEnvelope widens
' them. Elevation arrays are read as descending from index 0, the top.
Partial Module MOD_WallElements
    Partial Public Class WallElement

        ''' <summary>
        ''' Sizes every result array to n+1 nodes and nST+1 stages. ReDim without Preserve discards
        ''' old contents, so every value restarts at zero or False and any earlier results for the
        ''' element are lost.
        ''' </summary>
        Public Sub ResetResultElements(ByRef n As Integer, ByVal nST As Integer)
            ReDim EL(n)
            ReDim P(n, nST)
            ReDim MI(n, nST)
            ReDim MJ(n, nST)
            ReDim VI(n, nST)
            ReDim VJ(n, nST)
            ReDim dx(n, nST)
            ReDim MultL(n, nST)
            ReDim MultR(n, nST)
            ReDim VultL(n, nST)
            ReDim VultR(n, nST)
            ReDim StressCheck(n, nST)
            ReDim StressCheckM(n, nST)
            ReDim StressCheckV(n, nST)
            ' One flag per stage, read by Calculate_ResultEnvelope to decide whether FIC and FIS
            ' feed the service-stress envelopes for that stage.
            ReDim ServiceStressesExistB(nST)

            ' Envelope arrays start at zero, so later Max and Min updates give positive envelopes
            ' that are never below zero and negative ones that are never above zero.
            ReDim MenvP(n)
            ReDim MenvN(n)
            ReDim VIenvP(n)
            ReDim VJenvP(n)
            ReDim VIenvN(n)
            ReDim VJenvN(n)
            ReDim MmaxST(nST)
            ReDim MminST(nST)
            ReDim MenvPglobal(n)
            ReDim MenvNglobal(n)
            ReDim VIenvGlobalP(n)
            ReDim VJenvGlobalP(n)
            ReDim VIenvGlobalN(n)
            ReDim VJenvGlobalN(n)
            ReDim STRmaxMST(nST)
            ReDim STRmaxVST(nST)
            ReDim STRmaxST(nST)
            ReDim FIC(n, nST)
            ReDim FIS(n, nST)
            ReDim FICmaxST(nST)
            ReDim FISmaxST(nST)
            ReDim PmaxST(nST)
            ReDim PminST(nST)


            'crack control
            ReDim Crack_Checked(nST)
            ' The crack and shear-reinforcement arrays below hold one value per stage, not per
            ' node.
            ReDim Crack_Width(nST)
            ReDim Crack_IsTop(nST)
            ReDim Crack_Good(nST)

            'shear reinforcement
            ReDim Shear_ReinforcementIsChecked(nST)
            ReDim Shear_MaxSpaceV(nST)
            ReDim Shear_MinSpaceV(nST)
            ReDim Shear_MeetsSpacing(nST)
            ReDim Shear_MeetsMinSize(nST)
            ReDim Shear_MinSize(nST)
            ReDim Shear_MinShearAreaCode(nST)
            ReDim Shear_ShearAreaProvided(nST)
            ReDim Shear_MeetsMinArea(nST)
            ReDim LagMcap(nST)
            ReDim LagVcap(nST)
            ReDim LagFSm(nST)
            ReDim LagFSv(nST)
            ReDim LagM(nST)
            ReDim LagV(nST)
            ReDim LagP(nST)
            ReDim LagPressure(nST)
            ReDim LagSpan(nST)
        End Sub

        ''' <summary>
        ''' nST is the upper bound of DS.Stages, so each element gets nST+1 stage columns. Only
        ''' elements whose WallIndex equals Windex are rebuilt, each against the base wall at its
        ''' own WallIndex.
        ''' </summary>
        Public Sub SetElevationsAllElements(ByRef DS As DesignSection, ByRef Windex As Integer)
            Dim nST As Integer
            Dim i As Integer

            nST = DS.Stages.GetUpperBound(0)
            For i = 0 To DS.WallElements.GetUpperBound(0)
                ' An exception for one element is caught and ignored, so the loop goes on to the
                ' next element, and that element keeps whatever arrays it had.
                Try
                    If DS.WallElements(i).WallIndex = Windex Then DS.WallElements(i).SetElevationsFromBaseWall(DS.MyWall(DS.WallElements(i).WallIndex), nST)
                Catch ex As Exception
                End Try

            Next
        End Sub

        ''' <summary>
        ''' Builds the element's node elevations from the base wall's nodes between the element's
        ''' Top and Bottom. It also clears all results, so it must run before any results are stored
        ''' for the element.
        ''' </summary>
        Public Sub SetElevationsFromBaseWall(ByRef MyW As Wall, ByRef nST As Integer)
            Dim i As Integer
            Dim n, iTop, iBottom As Integer

            n = MyW.EL.GetUpperBound(0)
            iTop = Find_iAtEL(MyW, Top)
            iBottom = Find_iAtEL(MyW, Bottom)
            ' The first value of n is overwritten here. The node count is the index span, for
            ' example iTop=3 and iBottom=7 gives n=4.
            n = iBottom - iTop
            ResetResultElements(n, nST)
            ' Both end nodes take the element's own Top and Bottom rather than the wall's node
            ' values. Interior nodes copy the wall nodes, so with iTop=3 and n=4, EL(1..3) come
            ' from MyW.EL(4..6).
            EL(0) = Top
            For i = 1 To n - 1
                EL(i) = MyW.EL(iTop + i)
            Next
            EL(n) = Bottom
        End Sub

        ''' <summary>
        ''' True only when the element belongs to wall Windex and at least one stage flag in
        ''' IsActive is set. An element that is never active counts as unused.
        ''' </summary>
        Public Function IsUsed(ByRef Windex As Integer) As Boolean
            Dim j As Integer
            IsUsed = False
            If Not Me.WallIndex = Windex Then Exit Function

            For j = 0 To IsActive.GetUpperBound(0)
                If IsActive(j) Then
                    IsUsed = True
                    Exit For
                End If
            Next

        End Function

        ''' <summary>
        ''' Starts from the wall's own top, so the result is never below MyW.Top. Only used elements
        ''' of wall Windex can raise it.
        ''' </summary>
        Public Function WallElementsTopEL(ByRef MyW As Wall, ByRef WEL() As WallElement, ByRef Windex As Integer) As Double
            Dim i As Integer

            WallElementsTopEL = MyW.Top
            For i = 0 To WEL.GetUpperBound(0)
                If WEL(i).IsUsed(Windex) Then
                    WallElementsTopEL = Math.Max(WallElementsTopEL, WEL(i).Top)
                End If
            Next
        End Function
        ''' <summary>
        ''' The base wall bottom is Top minus L, since elevations fall downward. Used elements can
        ''' only lower the result below it.
        ''' </summary>
        Public Function WallElementsBotEL(ByRef MyW As Wall, ByRef WEL() As WallElement, ByRef Windex As Integer) As Double
            Dim i As Integer
            WallElementsBotEL = MyW.Top - MyW.L
            For i = 0 To WEL.GetUpperBound(0)
                If WEL(i).IsUsed(Windex) Then WallElementsBotEL = Math.Min(WallElementsBotEL, WEL(i).Bottom)
            Next
        End Function

        ''' <summary>
        ''' Gives the highest top among elements of wall Windex that are active in stage MyN. If the
        ''' wall itself is active, its top is also a candidate. For example, a wall top of 10 with
        ''' an active element top of 12 gives 12, and an inactive wall with one element top of 8
        ''' gives 8.
        ''' </summary>
        Public Function WallElementTopCurrentStage(ByRef MyN As Integer, ByRef MyW As Wall, ByRef WEL() As WallElement, ByRef Windex As Integer) As Double
            Dim i As Integer
            Dim TopElFound As Boolean

            ' The large negative start lets the first active element set the value when the wall
            ' is inactive in this stage.
            WallElementTopCurrentStage = -10000000000.0#
            TopElFound = False
            If MyW.IsActive(MyN) Then WallElementTopCurrentStage = MyW.Top
            For i = 0 To WEL.GetUpperBound(0)
                If Not WEL(i).WallIndex = Windex Then Continue For
                If Not WEL(i).IsActive(MyN) Then Continue For
                WallElementTopCurrentStage = Math.Max(WallElementTopCurrentStage, WEL(i).Top)
                TopElFound = True
            Next
            ' With no active element, the wall top is returned whether or not the wall is active,
            ' so the sentinel never escapes.
            If Not TopElFound Then WallElementTopCurrentStage = MyW.Top
        End Function

        ''' <summary>
        ''' Mirrors WallElementTopCurrentStage for bottoms: it takes the lowest Bottom among active
        ''' elements, starts from a large positive sentinel, and falls back to the wall bottom Top
        ''' minus L.
        ''' </summary>
        Public Function WallElementBottomCurrentStage(ByRef MyN As Integer, ByRef MyW As Wall, ByRef WEL() As WallElement, ByRef Windex As Integer) As Double
            Dim i As Integer
            Dim TopElFound As Boolean

            WallElementBottomCurrentStage = 10000000000.0#
            TopElFound = False
            If MyW.IsActive(MyN) Then WallElementBottomCurrentStage = MyW.Top - MyW.L
            For i = 0 To WEL.GetUpperBound(0)
                If Not WEL(i).WallIndex = Windex Then Continue For
                If Not WEL(i).IsActive(MyN) Then Continue For
                WallElementBottomCurrentStage = Math.Min(WallElementBottomCurrentStage, WEL(i).Bottom)
                TopElFound = True
            Next
            If Not TopElFound Then WallElementBottomCurrentStage = MyW.Top - MyW.L
        End Function

        ''' <summary>
        ''' For stage MyN, all four springs are switched off at nodes above the current top found by
        ''' WallElementTopCurrentStage. At a node exactly at that top, only SpLI and SpRI are
        ''' switched off.
        ''' </summary>
        Public Sub DeactivateWallSpringsAboveCurrentWallTop(ByRef MyN As Integer, ByRef MyW As Wall, ByRef WEL() As WallElement, ByRef Windex As Integer)
            Dim i As Integer
            Dim CurrentWallElementTop As Double

            CurrentWallElementTop = WallElementTopCurrentStage(MyN, MyW, WEL, Windex)
            For i = 0 To MyW.EL.GetUpperBound(0)
                If MyW.EL(i) > CurrentWallElementTop Then
                    MyW.SpLI(i).IsActive(MyN) = False
                    MyW.SpLJ(i).IsActive(MyN) = False
                    MyW.SpRI(i).IsActive(MyN) = False
                    MyW.SpRJ(i).IsActive(MyN) = False
                ElseIf MyW.EL(i) = CurrentWallElementTop Then
                    ' The equality is exact on Double values, so it only matches a node whose
                    ' stored value equals the top, such as one added by
                    ' InsertWallElementTopPointsToWall.
                    MyW.SpLI(i).IsActive(MyN) = False
                    MyW.SpRI(i).IsActive(MyN) = False
                End If
                ' This exit depends on that descending order: once a node is below the element
                ' top, no later node can be above it.
                If MyW.EL(i) < CurrentWallElementTop Then Exit Sub
            Next
        End Sub

        ''' <summary>
        ''' Adds each used element's Top, and then WallTop, to the descending elevation list EL when
        ''' the value falls strictly between two existing nodes. The function sets no return value.
        ''' </summary>
        Public Function InsertWallElementTopPointsToWall(ByRef WEL() As WallElement, ByRef EL() As Double, ByRef Windex As Integer, ByRef WallTop As Double)
            Dim i, j, n As Integer

            For i = 0 To WEL.GetUpperBound(0)
                If Not WEL(i).IsUsed(Windex) Then Continue For
                ' A top at or above EL(0) is skipped, since EL(0) is the highest node. A top below
                ' the last node finds no bracketing pair and is not added.
                If WEL(i).Top >= EL(0) Then Continue For

                ' The bound is re-read for each element because an earlier insertion may have
                ' lengthened EL.
                n = EL.GetUpperBound(0)
                For j = 1 To n
                    If WEL(i).Top = EL(j) Then Exit For
                    ' For example, with EL = {10, 8, 5} and a top of 6, j=1 fails and j=2 brackets
                    ' 6 between 8 and 5. Array_InsertPoint is then asked to insert at index 2, the
                    ' slot of the lower bracketing node.
                    If WEL(i).Top < EL(j - 1) And WEL(i).Top > EL(j) Then
                        Array_InsertPoint(EL, WEL(i).Top, j)
                        Exit For
                    End If
                Next
            Next

            ' WallTop is handled the same way as the element tops: no insertion if it is at or
            ' above EL(0) or already equal to a node.
            If WallTop >= EL(0) Then Exit Function
            n = EL.GetUpperBound(0)
            For j = 1 To n
                If WallTop = EL(j) Then Exit For
                If WallTop < EL(j - 1) And WallTop > EL(j) Then
                    Array_InsertPoint(EL, WallTop, j)
                    Exit For
                End If
            Next
        End Function

        ''' <summary>
        ''' Marks base-wall nodes for stage MyN with DoNotUseBaseWall when they lie strictly above
        ''' the wall top or strictly below the wall bottom, Top minus L. Nodes exactly at either end
        ''' stay in use.
        ''' </summary>
        Public Sub DeactivateBaseWallSTRaboveCurrentWallTop(ByRef MyN As Integer, ByRef MyW As Wall, ByRef WEL() As WallElement, ByRef Windex As Integer)
            Dim i As Integer
            Dim CurrentWallElementTop, CurrentWallElementBottom As Double

            CurrentWallElementTop = MyW.Top
            CurrentWallElementBottom = MyW.Top - MyW.L
            ' Scanning from the top stops at the first node below the wall top, because with
            ' descending elevations no later node can be above it.
            For i = 0 To MyW.EL.GetUpperBound(0)
                If MyW.EL(i) > CurrentWallElementTop Then
                    MyW.DoNotUseBaseWall(i, MyN) = True
                End If
                If MyW.EL(i) < MyW.Top Then Exit For
            Next

            ' Scanning from the bottom stops at the first node at or above the wall bottom. Only
            ' the run of nodes below the bottom is marked.
            For i = MyW.EL.GetUpperBound(0) To 0 Step -1
                If MyW.EL(i) >= CurrentWallElementBottom Then Exit Sub
                MyW.DoNotUseBaseWall(i, MyN) = True
            Next

        End Sub

        ''' <summary>
        ''' Reduces the element's per-node, per-stage results into four things: moment and shear
        ''' envelopes, per-stage extremes, demand/capacity ratios, and the node and stage that
        ''' govern each ratio. The worst moment ratio is also folded into DS.STRmax.
        ''' </summary>
        Public Sub Calculate_ResultEnvelope(ByRef MyW As WallElement, ByRef DS As DesignSection)
            Dim j, i, n, m, nST As Integer
            Dim Mcapcrit, Vcapcrit, MultCrit, VultCrit As Double
            Dim MICrit, MJCrit, MuLCrit, MuRCrit, MCritFSI, MCritFSJ, BummerM As Double
            Dim VICrit, VJCrit, VuLCrit, VuRCrit, VCritFSI, VCritFSJ, BummerV As Double
            Dim iST_SR_aux, iST_SR As Integer 'i-st of the most critical element that defines SR of wall
            Dim iELM_SR_aux, iELM_SR As Integer 'index of most critical element that dfes MSR of wall
            Dim iSTVcap_aux, iSTVcap As Integer 'istage of most critical element that defines VSR of wall
            Dim iELVcap_aux, iELVcap As Integer 'index of most critical element that dfes VSR of wall
            Dim SILag, SJLag, SR_aux, SR_aux_M, SR_aux_V, SIjk, SJjk, MdiffI, MdiffJ, VdiffI, VdiffJ As Double
            Dim ShowErrorMessages As Boolean = True

            n = MyW.EL.GetUpperBound(0)
            nST = DS.Stages.GetUpperBound(0)
            ' All extremes and governing indices restart at zero, so every maximum found is at
            ' least zero, every minimum at most zero, and index 0 is reported when nothing exceeds
            ' zero.
            MyW.iMaxN = 0
            MyW.iMaxP = 0
            MyW.MmaxP = 0
            MyW.MmaxN = 0
            MyW.iST_MMaxN = 0
            MyW.iST_MMaxP = 0
            MyW.McapCritL = 0
            MyW.McapCritR = 0
            MyW.VcapCritL = 0
            MyW.VcapCritR = 0
            MyW.VmaxN = 0
            MyW.VmaxP = 0

            MyW.STRmax = 0
            MyW.STRmaxM = 0
            MyW.STRmaxV = 0
            MyW.iST_STRmax = 0
            MyW.iST_STRmaxM = 0
            MyW.iST_STRmaxV = 0
            MyW.i_STRmax = 0
            MyW.i_STRmaxM = 0
            MyW.i_STRmaxV = 0

            MyW.Pmin = 0
            MyW.Pmax = 0
            MyW.FICmaxENV = 0
            MyW.FISmaxENV = 0

            n = MyW.EL.GetUpperBound(0)
            ' Fresh arrays make each call rebuild the envelopes from zero rather than adding onto
            ' a previous call's values.
            ReDim MyW.MenvP(n)
            ReDim MyW.MenvN(n)
            ReDim MyW.VIenvP(n)
            ReDim MyW.VJenvP(n)
            ReDim MyW.VIenvN(n)
            ReDim MyW.VJenvN(n)
            ReDim MyW.MmaxST(nST)
            ReDim MyW.MminST(nST)
            ReDim MyW.VmaxST(nST)
            ReDim MyW.VminST(nST)
            ReDim MyW.PmaxST(nST)
            ReDim MyW.PminST(nST)
            ReDim MyW.FICmaxST(nST)
            ReDim MyW.FISmaxST(nST)
            ReDim MyW.STRmaxST(nST)
            ReDim MyW.STRmaxMST(nST)
            ReDim MyW.STRmaxVST(nST)

            'get m and v envelopes
            For i = 0 To nST
                ' When statistics are used, stage 0 uses springs and stage i has failed, the node
                ' loop is skipped. That stage then adds only its just-zeroed stage extremes to the
                ' overall values.
                If DS.STAT_Use Then
                    If DS.Stages(0).UseSprings And DS.Stages(i).HasFailed Then GoTo CopyStageEnvelopes
                    If Not DS.Stages(i).HasFailed AndAlso DS.Stages(0).UseSprings Then m = m
                End If

                ' The bound is the smaller of the two arrays' node counts, so a size mismatch
                ' cannot index past either array.
                For m = 0 To Math.Min(MyW.MI.GetUpperBound(0), MyW.MenvP.GetUpperBound(0))
                    Try 'envelope forces
                        MyW.MenvP(m) = Math.Max(MyW.MenvP(m), MyW.MI(m, i))
                        ' Moments are stored with the sign flipped: a positive internal moment
                        ' widens MenvP but is reported as a negative MmaxN. For example, MI=+50
                        ' gives MenvP=50 and MmaxN=-50. A strict comparison keeps the first node
                        ' and stage on ties.
                        If MyW.MenvP(m) > Math.Abs(MyW.MmaxN) Then
                            MyW.iMaxN = m
                            MyW.MmaxN = -MyW.MenvP(m)
                            MyW.iST_MMaxN = i
                        End If

                        MyW.MenvN(m) = Math.Min(MyW.MenvN(m), MyW.MI(m, i))
                        If MyW.MenvN(m) < -MyW.MmaxP Then
                            MyW.MmaxP = -MyW.MenvN(m)
                            MyW.iMaxP = m
                            MyW.iST_MMaxP = i
                        End If

                        ' Stage extremes use the same flipped sign. With MI=+50, MmaxST stays 0
                        ' and MminST becomes -50.
                        If MyW.MmaxST(i) < -MyW.MI(m, i) Then MyW.MmaxST(i) = -MyW.MI(m, i)
                        If MyW.MminST(i) > -MyW.MI(m, i) Then MyW.MminST(i) = -MyW.MI(m, i)

                        MyW.MenvP(m) = Math.Max(MyW.MenvP(m), MyW.MJ(m, i))
                        If MyW.MenvP(m) > Math.Abs(MyW.MmaxN) Then
                            MyW.iMaxN = m
                            MyW.MmaxN = -MyW.MenvP(m)
                            MyW.iST_MMaxN = i
                        End If

                        MyW.MenvN(m) = Math.Min(MyW.MenvN(m), MyW.MJ(m, i))
                        If MyW.MenvN(m) < -MyW.MmaxP Then
                            MyW.MmaxP = -MyW.MenvN(m)
                            MyW.iMaxP = m
                            MyW.iST_MMaxP = i
                        End If
                        If MyW.MmaxST(i) < -MyW.MJ(m, i) Then MyW.MmaxST(i) = -MyW.MJ(m, i)
                        If MyW.MminST(i) > -MyW.MJ(m, i) Then MyW.MminST(i) = -MyW.MJ(m, i)

                        ' The shear extremes VmaxP and VmaxN take the largest positive and most
                        ' negative end shears of any node across all stages processed so far.
                        MyW.VIenvP(m) = Math.Max(MyW.VIenvP(m), MyW.VI(m, i))
                        MyW.VJenvP(m) = Math.Max(MyW.VJenvP(m), MyW.VJ(m, i))
                        If MyW.VmaxP < MyW.VIenvP(m) Or MyW.VmaxP < MyW.VJenvP(m) Then
                            MyW.VmaxP = Math.Max(MyW.VmaxP, MyW.VJenvP(m))
                            MyW.VmaxP = Math.Max(MyW.VmaxP, MyW.VIenvP(m))
                        End If

                        MyW.VIenvN(m) = Math.Min(MyW.VIenvN(m), MyW.VI(m, i))
                        MyW.VJenvN(m) = Math.Min(MyW.VJenvN(m), MyW.VJ(m, i))
                        If (MyW.VmaxN > MyW.VIenvN(m)) Or (MyW.VmaxN > MyW.VJenvN(m)) Then
                            MyW.VmaxN = Math.Min(MyW.VmaxN, MyW.VJenvN(m))
                            MyW.VmaxN = Math.Min(MyW.VmaxN, MyW.VIenvN(m))
                        End If

                        ' Stage shear extremes keep the sign as stored, with no flip.
                        MyW.VmaxST(i) = Math.Max(MyW.VI(m, i), MyW.VmaxST(i))
                        MyW.VmaxST(i) = Math.Max(MyW.VJ(m, i), MyW.VmaxST(i))
                        MyW.VminST(i) = Math.Min(MyW.VI(m, i), MyW.VminST(i))
                        MyW.VminST(i) = Math.Min(MyW.VJ(m, i), MyW.VminST(i))
                    Catch ex As Exception
                        ' A failure at one node shows a message box and the loop carries on with
                        ' the next node.
                        If ShowErrorMessages Then MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "ERROR: Error in Menvelope calculations for wall element")
                    End Try

                    Try  'envelope stresses
                        ' FIC and FIS enter the stage envelope only for stages flagged in
                        ' ServiceStressesExistB.
                        MyW.PmaxST(i) = Math.Max(MyW.P(m, i), MyW.PmaxST(i))
                        MyW.PminST(i) = Math.Min(MyW.P(m, i), MyW.PminST(i))
                        If MyW.ServiceStressesExistB(i) Then
                            MyW.FICmaxST(i) = Math.Max(MyW.FICmaxST(i), MyW.FIC(m, i))
                            MyW.FISmaxST(i) = Math.Max(MyW.FISmaxST(i), MyW.FIS(m, i))
                        End If
                    Catch exc As Exception
                        If ShowErrorMessages Then MsgBox(exc.ToString, MsgBoxStyle.OkOnly, "ERROR: Error in Menvelope calculations for wall element")
                    End Try
                Next

' Both the normal path and the skipped-stage path reach this point, so every stage merges its
' stage extremes into Pmax, Pmin and the service envelopes.
CopyStageEnvelopes:
                'copy data from stage envelopes to overall envelopes
                MyW.Pmax = Math.Max(MyW.Pmax, MyW.PmaxST(i))
                MyW.Pmin = Math.Min(MyW.Pmin, MyW.PminST(i))
                If MyW.ServiceStressesExistB(i) Then
                    MyW.FICmaxENV = Math.Max(MyW.FICmaxST(i), MyW.FICmaxENV)
                    MyW.FISmaxENV = Math.Max(MyW.FISmaxST(i), MyW.FISmaxENV)
                End If
            Next

            m = m
            'loop thru moment diagrams to calculate stress
            For i = 0 To nST
                ' For each node, SIjk is the larger positive end moment and SJjk is the larger
                ' negative end moment as a magnitude. They are checked against MultL and MultR
                ' respectively.
                For j = 0 To MyW.MI.GetUpperBound(0)
                    SIjk = Math.Max(MyW.MI(j, i), 0.0#)
                    SJjk = Math.Max(-MyW.MI(j, i), 0.0#)

                    SIjk = Math.Max(MyW.MJ(j, i), SIjk)
                    SJjk = Math.Max(-MyW.MJ(j, i), SJjk)

                    'find mult at same yi level as applied bending at ext of wall elmeent
                    SILag = (MyW.MultL(j, i))
                    SJLag = (MyW.MultR(j, i))

                    'calculate M strength check for element j
                    If SIjk <> 0 Then
                        ' A nonzero demand against a capacity of zero or less gets a ratio of 100,
                        ' and zero demand gives 0. For example, MI=30, MJ=-20, MultL=60 and
                        ' MultR=40 give ratios of 0.5 on each side.
                        If SILag > 0 Then
                            MdiffI = (SIjk / SILag)
                        Else
                            MdiffI = 100.0#
                        End If
                    Else
                        MdiffI = 0
                    End If

                    'save most severe structural element responsible for wall SR
                    If MdiffI > BummerM Then
                        ' BummerM tracks the worst left-side ratio, with its capacity and its node
                        ' and stage. The right side is tracked separately in SR_aux_M.
                        MCritFSI = SILag
                        BummerM = MdiffI
                        iELM_SR = j
                        iST_SR = i
                    End If

                    'calculate M strength check for element j
                    If SJjk <> 0 Then
                        If SJLag > 0 Then
                            MdiffJ = (SJjk / SJLag)
                        Else
                            MdiffJ = 100.0#
                        End If
                    Else
                        MdiffJ = 0
                    End If

                    'save most severe structural element responsible for wall SR
                    If MdiffJ > SR_aux_M Then
                        MCritFSJ = SJLag
                        SR_aux_M = MdiffJ
                        iELM_SR_aux = j
                        iST_SR_aux = i
                    End If

                    ' StressCheckM keeps the worse of the two side ratios for each node and stage.
                    Try
                        MyW.StressCheckM(j, i) = Math.Max(Math.Abs(MdiffI), Math.Abs(MdiffJ))
                    Catch ex As Exception
                    End Try
                    Try
                        MyW.STRmaxMST(i) = Math.Max(MyW.STRmaxMST(i), MyW.StressCheckM(j, i))
                    Catch ex As Exception
                    End Try

                    ' STRmaxST and STRmax are taken from StressCheck as already stored, not from
                    ' the moment ratio computed just above.
                    Try
                        MyW.STRmaxST(i) = Math.Max(MyW.STRmaxST(i), MyW.StressCheck(j, i))
                    Catch ex As Exception
                    End Try

                    Try
                        MyW.STRmax = Math.Max(MyW.StressCheck(j, i), MyW.STRmax)

                    Catch ex As Exception
                        i = i
                    End Try
                Next
            Next

            ' Ties between the two sides go to the right-side node and stage, because the
            ' comparison below is strict.
            MyW.STRmaxM = Math.Max(Math.Abs(SR_aux_M), Math.Abs(BummerM))
            If Math.Abs(SR_aux_M) < Math.Abs(BummerM) Then
                MyW.iST_STRmaxM = iST_SR
                MyW.i_STRmaxM = iELM_SR
            Else
                MyW.iST_STRmaxM = iST_SR_aux
                MyW.i_STRmaxM = iELM_SR_aux
            End If
            ' A side that never saw demand takes the capacity from the last node and stage
            ' visited.
            If SR_aux_M = 0.0# Then MCritFSJ = SJLag
            If BummerM = 0.0# Then MCritFSI = SILag

            MyW.McapCritL = MCritFSI
            MyW.McapCritR = MCritFSJ

            'get v and v envelopes
            For i = 0 To nST
                ' VICrit is the most negative end shear and VJCrit the most positive, each clipped
                ' so that zero is the limit. Math.Min and Math.Max return NaN if either input is
                ' NaN, so a NaN is replaced by 0 here and in the stored result.
                For j = 0 To MyW.MI.GetUpperBound(0)
                    VICrit = Math.Min(MyW.VI(j, i), MyW.VJ(j, i))
                    VJCrit = Math.Max(MyW.VI(j, i), MyW.VJ(j, i))
                    VICrit = Math.Min(0.0#, VICrit)
                    VJCrit = Math.Max(0.0#, VJCrit)
                    If Double.IsNaN(VICrit) Then
                        VICrit = 0
                        MyW.VI(j, i) = 0
                    End If
                    If Double.IsNaN(VJCrit) Then
                        VJCrit = 0
                        MyW.VJ(j, i) = 0
                    End If

                    VuLCrit = (MyW.VultL(j, i))
                    VuRCrit = (MyW.VultR(j, i))
                    ' Only a capacity of exactly zero triggers the ratio of 100. For example,
                    ' VI=-12, VJ=8, VultL=40 and VultR=16 give 0.3 and 0.5, so StressCheckV is
                    ' 0.5.
                    If VICrit <> 0 Then
                        If Not VuLCrit = 0 Then
                            VdiffI = Math.Abs(VICrit / VuLCrit)
                        Else
                            VdiffI = 100.0#
                        End If
                    Else
                        VdiffI = 0
                    End If

                    ' BummerV and SR_aux_V follow the worst left and right shear ratios in the
                    ' same way as BummerM and SR_aux_M do for moment.
                    If VdiffI > BummerV Then
                        VCritFSI = VuLCrit
                        BummerV = VdiffI
                        iELVcap = j
                        iSTVcap = i
                    End If

                    If VJCrit <> 0 Then
                        If Not VuRCrit = 0 Then
                            VdiffJ = Math.Abs(VJCrit / VuRCrit)
                        Else
                            VdiffJ = 100.0#
                        End If
                    Else
                        VdiffJ = 0
                    End If

                    If VdiffJ > SR_aux_V Then
                        VCritFSJ = VuRCrit
                        SR_aux_V = VdiffJ
                        iELVcap_aux = j
                        iSTVcap_aux = i
                    End If

                    ' If storing the ratio fails, the catch tries to store 100 in the same cell.
                    Try
                        MyW.StressCheckV(j, i) = Math.Max(VdiffI, VdiffJ)
                    Catch ex As Exception
                        MyW.StressCheckV(j, i) = 100.0#
                    End Try

                    Try
                        MyW.STRmaxVST(i) = Math.Max(MyW.STRmaxVST(i), MyW.StressCheckV(j, i))
                    Catch ex As Exception
                    End Try

                Next
            Next
            ' As for moment, ties go to the right-side node and stage because the comparison is
            ' strict.
            MyW.STRmaxV = Math.Max(Math.Abs(BummerV), Math.Abs(SR_aux_V))
            If Math.Abs(SR_aux_V) < Math.Abs(BummerV) Then
                MyW.iST_STRmaxV = iSTVcap
                MyW.i_STRmaxV = iELVcap
            Else
                MyW.iST_STRmaxV = iSTVcap_aux
                MyW.i_STRmaxV = iELVcap_aux
            End If

            ' These fall back to the capacities of the last element and stage checked when that
            ' side never had demand.
            If SR_aux_V = 0.0# Then VCritFSJ = VuRCrit
            If BummerV = 0.0# Then VCritFSI = VuLCrit

            MyW.VcapCritL = VCritFSI
            MyW.VcapCritR = VCritFSJ

            ' Only the moment ratio feeds the section-wide maximum. DS.STRmax is not reset here,
            ' so it accumulates across elements and calls.
            DS.STRmax = Math.Max(DS.STRmax, MyW.STRmaxM)

        End Sub

        ''' <summary>
        ''' If MyW is Nothing, the bound lookup throws and the routine returns without doing
        ''' anything.
        ''' </summary>
        Public Sub SetEnvelopes(ByRef MyW() As WallElement, ByRef DS As DesignSection)
            Dim j, eMax As Integer

            Try
                eMax = MyW.GetUpperBound(0)
            Catch ex As Exception
                Exit Sub
            End Try

            For j = 0 To eMax
                Calculate_ResultEnvelope(MyW(j), DS)
            Next
        End Sub

        ''' <summary>
        ''' Pairs elements by index. The Try surrounds the whole loop, so one exception, such as
        ''' WEL2 being shorter than WEL1, silently stops the remaining merges.
        ''' </summary>
        Public Sub SetGlobalEnvelope(ByRef WEL1() As WallElement, ByRef WEL2() As WallElement)
            Try
                Dim i As Integer
                For i = 0 To WEL1.GetUpperBound(0)
                    WEL1(i).SetGlobalEnvelope(WEL1(i), WEL2(i))
                Next
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Widens WEL1's global envelopes with WEL2's current ones, node by node. Positive values
        ''' take the Max and negative values take the Min.
        ''' </summary>
        Public Sub SetGlobalEnvelope(ByRef WEL1 As WallElement, ByRef WEL2 As WallElement)
            Try
                Dim j As Integer

                j = WEL1.EL.GetUpperBound(0)
                Dim k = WEL2.EL.GetUpperBound(0)
                ' Only the node count the two elements share is merged.
                j = Math.Min(j, k)
                For k = 0 To j
                    WEL1.MenvPglobal(k) = Math.Max(WEL1.MenvPglobal(k), WEL2.MenvP(k))
                    WEL1.MenvNglobal(k) = Math.Min(WEL1.MenvNglobal(k), WEL2.MenvN(k))
                    WEL1.VIenvGlobalP(k) = Math.Max(WEL1.VIenvGlobalP(k), WEL2.VIenvP(k))
                    WEL1.VIenvGlobalN(k) = Math.Min(WEL1.VIenvGlobalN(k), WEL2.VIenvN(k))
                    WEL1.VJenvGlobalP(k) = Math.Max(WEL1.VJenvGlobalP(k), WEL2.VJenvP(k))
                    WEL1.VJenvGlobalN(k) = Math.Min(WEL1.VJenvGlobalN(k), WEL2.VJenvN(k))
                Next
                ' MmaxN holds sign-flipped moments, so the global negative moment takes the Min
                ' and the global positive moment takes the Max. VminGlobal is taken from VmaxN.
                WEL1.MmaxNglobal = Math.Min(WEL1.MmaxNglobal, WEL2.MmaxN)
                WEL1.MmaxPglobal = Math.Max(WEL1.MmaxPglobal, WEL2.MmaxP)
                WEL1.VmaxGlobal = Math.Max(WEL1.VmaxGlobal, WEL2.VmaxP)
                WEL1.VminGlobal = Math.Min(WEL1.VminGlobal, WEL2.VmaxN)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Seeds every element's global envelope from its own current envelope. An exception stops
        ''' the remaining elements, because the Try surrounds the loop.
        ''' </summary>
        Public Sub SetInitialGlobalEnvelope(ByRef WEL() As WallElement)
            Try
                Dim i As Integer
                For i = 0 To WEL.GetUpperBound(0)
                    WEL(i).SetInitialGlobalEnvelope(WEL(i))
                Next
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Run before SetGlobalEnvelope, so the global values start from a real envelope and can
        ''' only be widened afterwards.
        ''' </summary>
        Public Sub SetInitialGlobalEnvelope(ByRef WEL As WallElement)
            Dim j As Integer
            j = WEL.EL.GetUpperBound(0)
            ' The upper bound is evaluated once when the loop starts, so reusing j as the counter
            ' still covers nodes 0 to the original bound.
            For j = 0 To j
                WEL.MenvPglobal(j) = WEL.MenvP(j)
                WEL.MenvNglobal(j) = WEL.MenvN(j)
                WEL.VIenvGlobalP(j) = WEL.VIenvP(j)
                WEL.VIenvGlobalN(j) = WEL.VIenvN(j)
                WEL.VJenvGlobalP(j) = WEL.VJenvP(j)
                WEL.VJenvGlobalN(j) = WEL.VJenvN(j)
            Next
            WEL.MmaxNglobal = WEL.MmaxN
            WEL.MmaxPglobal = WEL.MmaxP
            WEL.VmaxGlobal = WEL.VmaxP
            WEL.VminGlobal = WEL.VmaxN
        End Sub

        ''' <summary>
        ''' Scales only the element's geometry by U.L, so each call scales again. Rounding uses U.rL
        ''' decimal places.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversion, ByRef DoRound As Boolean)
            X *= U.L
            Top *= U.L
            Bottom *= U.L
            L *= U.L
            Xoff *= U.L

            If DoRound Then
                X = Math.Round(X, U.rL)
                Top = Math.Round(Top, U.rL)
                Bottom = Math.Round(Bottom, U.rL)
                L = Math.Round(L, U.rL)
                Xoff = Math.Round(Xoff, U.rL)
            End If
        End Sub

        ''' <summary>
        ''' Adds one stage by copying the last stage's active flag and wall property. At least one
        ''' stage must already exist, and WallProperty must be as long as IsActive. Result arrays
        ''' are not grown here.
        ''' </summary>
        Public Sub AddStage()
            Dim nS As Integer

            nS = IsActive.GetUpperBound(0)
            nS += 1

            ReDim Preserve IsActive(nS)
            ReDim Preserve WallProperty(nS)
            IsActive(nS) = IsActive(nS - 1)
            WallProperty(nS) = WallProperty(nS - 1)
        End Sub

    End Class

End Module
