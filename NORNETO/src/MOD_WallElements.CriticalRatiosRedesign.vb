' Works on wall elements that are staged along a retaining wall. It finds envelope stress ratios,
' writes stage-by-stage change text, shares a wall's bending and axial results with the elements
' attached to it in proportion to stiffness, and picks the critical left and right moments for
' redesign. It also matches stages that use the same section and repairs inconsistent element
' input. Per-stage data sits in shared member arrays: IsActive and WallProperty are indexed by
' stage, and MI, MJ, VI, VJ and P by node and stage. DistributeBaseWallMomentsToElements writes
' the MI, MJ, VI, VJ and P arrays that Redesign_WallElement_DetCritical and the Multiply_ helpers
' later read or scale.
Option Strict Off
Option Explicit On

Imports System.Math

Partial Module MOD_WallElements

    Partial Public Class WallElement



        ''' <summary>
        ''' Raises MyVAL to the largest absolute STRmaxST stress ratio found on elements of wall
        ''' side Windex, over stage MyN alone or over every stage. MyVAL is never reset, so the
        ''' caller's starting value counts as a floor. For example, a start of 0.4 and a stage ratio
        ''' of -0.7 give 0.7. Only the Show_Envelopes member decides whether the envelope value
        ''' STRmax is also compared.
        ''' </summary>
        Public Sub Return_CriticalStressRatio(ByRef MyVAL As Double,
                                              ByRef W() As WallElement,
                                              ByRef MyN As Integer,
                                              ByRef OptionAllStagesB As Boolean,
                                              ByRef Windex As Integer,
                                              ByRef OptionShow_Envelopes As Boolean,
                                              ByRef Option_ShowGlobalEnvelopes As Boolean)

            Dim i As Integer
            Dim i1 As Integer
            Dim i1a As Integer
            Dim i1b As Integer

            ' The stage range defaults to the single stage MyN. With OptionAllStagesB set it
            ' widens to 0 through the last stage index.
            i1a = MyN
            i1b = MyN
            If OptionAllStagesB Then
                i1a = 0
                ' The last stage index comes from W(0) alone, so every element in W is expected to
                ' carry IsActive arrays at least this long.
                i1b = W(0).IsActive.GetUpperBound(0)
            End If

            For i = 0 To W.GetUpperBound(0)
                If W(i).WallIndex = Windex Then
                    For i1 = i1a To i1b
                        If W(i).IsActive(i1) Then
                            ' Ratios are compared by magnitude, so a negative stage ratio can set
                            ' the result. Inactive stages are skipped entirely.
                            MyVAL = Math.Max(Math.Abs(W(i).STRmaxST(i1)), MyVAL)
                            ' The envelope value is compared without Abs. A negative envelope
                            ' therefore never raises MyVAL.
                            If Show_Envelopes Then
                                MyVAL = Math.Max(MyVAL, W(i).STRmax)
                            End If
                        End If
                    Next
                End If
            Next

        End Sub
        ''' <summary>
        ''' Same scan as Return_CriticalStressRatio, but it reads the moment ratio arrays: STRmaxMST
        ''' per stage and STRmaxM as the envelope.
        ''' </summary>
        Public Sub Return_CriticalStressRatioM(ByRef MyVAL As Double,
                                               ByRef W() As WallElement,
                                               ByRef MyN As Integer,
                                               ByRef OptionAllStagesB As Boolean,
                                               ByRef Windex As Integer,
                                               ByRef OptionShow_Envelopes As Boolean,
                                               ByRef Option_ShowGlobalEnvelopes As Boolean)

            Dim i As Integer
            Dim i1 As Integer
            Dim i1a As Integer
            Dim i1b As Integer

            i1a = MyN
            i1b = MyN
            If OptionAllStagesB Then
                i1a = 0
                i1b = W(0).IsActive.GetUpperBound(0)
            End If

            For i = 0 To W.GetUpperBound(0)
                If W(i).WallIndex = Windex Then
                    For i1 = i1a To i1b
                        If W(i).IsActive(i1) Then
                            MyVAL = Math.Max(Math.Abs(W(i).STRmaxMST(i1)), MyVAL)
                            If Show_Envelopes Then
                                MyVAL = Math.Max(MyVAL, W(i).STRmaxM)
                            End If
                        End If
                    Next
                End If
            Next

        End Sub
        ''' <summary>
        ''' Same scan as Return_CriticalStressRatio, but it reads the shear ratio arrays: STRmaxVST
        ''' per stage and STRmaxV as the envelope.
        ''' </summary>
        Public Sub Return_CriticalStressRatioV(ByRef MyVAL As Double,
                                               ByRef W() As WallElement,
                                               ByRef MyN As Integer,
                                               ByRef OptionAllStagesB As Boolean,
                                               ByRef Windex As Integer,
                                               ByRef OptionShow_Envelopes As Boolean,
                                               ByRef Option_ShowGlobalEnvelopes As Boolean)

            Dim i As Integer
            Dim i1 As Integer
            Dim i1a As Integer
            Dim i1b As Integer

            i1a = MyN
            i1b = MyN
            If OptionAllStagesB Then
                i1a = 0
                i1b = W(0).IsActive.GetUpperBound(0)
            End If

            For i = 0 To W.GetUpperBound(0)
                If W(i).WallIndex = Windex Then
                    For i1 = i1a To i1b
                        If W(i).IsActive(i1) Then
                            MyVAL = Math.Max(Math.Abs(W(i).STRmaxVST(i1)), MyVAL)
                            If Show_Envelopes Then
                                MyVAL = Math.Max(MyVAL, W(i).STRmaxV)
                            End If
                        End If
                    Next
                End If
            Next

        End Sub
        ''' <summary>
        ''' Same maximum scan over the FICmaxST values. A stage counts only when the element is
        ''' active and ServiceStressesExistB marks service stresses for that stage. FICmaxENV is the
        ''' envelope compared when Show_Envelopes is set.
        ''' </summary>
        Public Sub Return_CriticalStressRatioFIC(ByRef MyVAL As Double,
                                               ByRef W() As WallElement,
                                               ByRef MyN As Integer,
                                               ByRef OptionAllStagesB As Boolean,
                                               ByRef Windex As Integer,
                                               ByRef OptionShow_Envelopes As Boolean)

            Dim i As Integer
            Dim i1 As Integer
            Dim i1a As Integer
            Dim i1b As Integer

            i1a = MyN
            i1b = MyN
            If OptionAllStagesB Then
                i1a = 0
                i1b = W(0).IsActive.GetUpperBound(0)
            End If

            For i = 0 To W.GetUpperBound(0)
                If W(i).WallIndex = Windex Then
                    For i1 = i1a To i1b
                        If W(i).IsActive(i1) Then
                            ' Stages without service stresses are left out, so MyVAL keeps its
                            ' incoming value when no stage in range has them.
                            If W(i).ServiceStressesExistB(i1) Then
                                MyVAL = Math.Max(Math.Abs(W(i).FICmaxST(i1)), MyVAL)
                                If Show_Envelopes Then
                                    MyVAL = Math.Max(MyVAL, W(i).FICmaxENV)
                                End If
                            End If
                        End If
                    Next
                End If
            Next

        End Sub

        ''' <summary>
        ''' Counterpart of Return_CriticalStressRatioFIC that reads FISmaxST per stage and FISmaxENV
        ''' as the envelope. It has the same active-stage and service-stress filters.
        ''' </summary>
        Public Sub Return_CriticalStressRatioFIS(ByRef MyVAL As Double,
                                               ByRef W() As WallElement,
                                               ByRef MyN As Integer,
                                               ByRef OptionAllStagesB As Boolean,
                                               ByRef Windex As Integer,
                                               ByRef OptionShow_Envelopes As Boolean)

            Dim i As Integer
            Dim i1 As Integer
            Dim i1a As Integer
            Dim i1b As Integer

            i1a = MyN
            i1b = MyN
            If OptionAllStagesB Then
                i1a = 0
                i1b = W(0).IsActive.GetUpperBound(0)
            End If

            For i = 0 To W.GetUpperBound(0)
                If W(i).WallIndex = Windex Then
                    For i1 = i1a To i1b
                        If W(i).IsActive(i1) Then
                            If W(i).ServiceStressesExistB(i1) Then
                                MyVAL = Math.Max(Math.Abs(W(i).FISmaxST(i1)), MyVAL)
                                If Show_Envelopes Then
                                    MyVAL = Math.Max(MyVAL, W(i).FISmaxENV)
                                End If
                            End If
                        End If
                    Next
                End If
            Next

        End Sub


        ''' <summary>
        ''' Builds one line of stage-tree text for element i6 of design section i at stage i1. An
        ''' element that appears reads ADD, one that disappears reads REMOVE, and an active element
        ''' whose section index differs from the previous stage reads as a section change. When
        ''' nothing applies the result is Nothing.
        ''' </summary>
        Public Function Get_StageTreeText(ByRef i As Integer,
                                          ByRef i1 As Integer,
                                          ByRef i6 As Integer,
                                          ByRef DS() As DesignSection) As String

            Dim TempSTR As String

            ' Stage 0 has no previous stage to compare with, so any element active there is
            ' reported as added.
            If i1 = 0 Then
                ' At stage 0 the activity flag is read from DS(i).WallElements(i6), not from this
                ' instance. Name, WallProperty and WallIndex still come from this instance.
                If DS(i).WallElements(i6).IsActive(i1) Then
                    TempSTR = "ADD Wall element: " + CStr(i6) + ": " + Name + " , wall section: " + WallSections(WallProperty(i1)).Name
                    ' WallIndex 0 names the design section's left wall MyWall(0), and 1 names the
                    ' right wall MyWall(1). For -1 no wall is appended.
                    Select Case WallIndex
                        Case Is = -1

                        Case Is = 0
                            TempSTR = TempSTR + " to left wall : " + DS(i).MyWall(0).Name + " "
                        Case Is = 1
                            TempSTR = TempSTR + " to right wall: " + DS(i).MyWall(1).Name + " "
                    End Select
                End If
            Else
                TempSTR = ""
                ' From stage 1 on, only a change of activity against stage i1 - 1 produces ADD or
                ' REMOVE text. An unchanged flag falls through to the section-change check.
                If IsActive(i1) <> IsActive(i1 - 1) Then
                    If IsActive(i1) Then
                        TempSTR = "ADD Wall element: " + CStr(i6) + ": " + Name + " , wall section: " + WallSections(WallProperty(i1)).Name
                        Select Case WallIndex
                            Case Is = -1

                            Case Is = 0
                                TempSTR = TempSTR + " to left wall : " + DS(i).MyWall(0).Name + " "
                            Case Is = 1
                                TempSTR = TempSTR + " to right wall: " + DS(i).MyWall(1).Name + " "
                        End Select
                    Else
                        TempSTR = "REMOVE wall element: " + CStr(i6) + ": " + Name
                        Select Case WallIndex
                            Case Is = -1

                            Case Is = 0
                                TempSTR = TempSTR + "from left wall"
                            Case Is = 1
                                TempSTR = TempSTR + "from right wall"
                        End Select
                    End If
                Else
                    If IsActive(i1) Then
                        ' A section change is reported only when the element stays active across
                        ' both stages. Activation always takes the ADD branch, which already names
                        ' the new section.
                        If WallProperty(i1) <> WallProperty(i1 - 1) Then
                            TempSTR = "Wall element: " + CStr(i6) + ": " + Name + " , wall section changed to: " + WallSections(WallProperty(i1)).Name
                            Select Case WallIndex
                                Case Is = -1

                                Case Is = 0
                                    TempSTR = TempSTR + " on left wall"
                                Case Is = 1
                                    TempSTR = TempSTR + " on right wall"
                            End Select
                        End If
                    End If
                End If
            End If

            ' When TempSTR is empty or was never set, the function value is not assigned, so
            ' callers receive Nothing for stages with no change.
            If TempSTR <> "" Then
                Get_StageTreeText = TempSTR
            End If

        End Function

        ''' <summary>
        ''' Records one matching wall element: the design section index iDS, the element index iWL
        ''' within that section, and the list of that element's stages that share the reference
        ''' section.
        ''' </summary>
        Private Structure iDSwaleElements
            Dim iDS As Integer
            Dim iWL As Integer
            Dim iSTcommon() As Integer
        End Structure

        ''' <summary>
        ''' Splits the moments, shears and axial forces of wall MyW at stage MyN between the wall
        ''' and its active elements on side Windex. Each node's share is the member's bending
        ''' stiffness EI, or axial stiffness EA, divided by the total of all members present at that
        ''' node. The elements receive scaled copies of the wall results first. After that the
        ''' wall's own results are scaled in place.
        ''' </summary>
        Public Sub DistributeBaseWallMomentsToElements(ByRef MyW As Wall,
                                                       ByRef Windex As Integer,
                                                       ByRef WEL() As WallElement,
                                                       ByRef WSEC() As Wall,
                                                       ByRef MyN As Integer,
                                                       ByRef MyI As ProjectInformation,
                                                       ByRef OptionAdjustMoments As Boolean,
                                                       ByRef OptionAdjustAxial As Boolean)

            Dim MultM(,) As Double
            Dim MultP(,) As Double
            Dim ACTIVEWEL(,) As Integer
            Dim EIwtot() As Double
            Dim EAwtot() As Double
            Dim MultMwall() As Double
            Dim MultPwall() As Double
            Dim ACTIVE() As Integer

            Dim EIw As Double
            Dim EAw As Double

            Dim ERR_STR As String
            Dim tbar As Double
            Dim Iwwall As Double
            Dim tempDBL As Double
            Dim TempDBL1 As Double
            Dim Ebarw() As Double
            Dim tbarw() As Double
            Dim Ibarw() As Double
            Dim sTEMP() As String
            Dim iel As Integer
            Dim j As Integer
            Dim iw As Integer
            Dim myel As Integer
            Dim DBPATH As String
            Dim Path_to_WallSectionS_Database As String = " "

            ' myel is the last element index and iel the last wall node index. The multiplier
            ' tables are sized node by element.
            myel = WEL.GetUpperBound(0)
            iel = MyW.EL.GetUpperBound(0)

            ReDim MultM(iel, myel)
            ReDim MultP(iel, myel)
            ReDim ACTIVEWEL(iel, myel)
            ReDim EIwtot(iel)
            ReDim EAwtot(iel)
            ReDim Ebarw(myel)
            ReDim tbarw(myel)
            ReDim Ibarw(myel)
            ReDim sTEMP(myel)
            ReDim MultMwall(iel)
            ReDim MultPwall(iel)
            ReDim ACTIVE(iel)
            ' tempDBL is passed by reference and is then used as the wall's material factor.
            ' Multiplied by Iwwall it gives the wall's EI, and multiplied by tbar its EA.
            MOD_PARATIE.WINPARA_SetDefaultWallMaterial(MyW, Windex, ERR_STR, tempDBL, Concrete, Steel)
            tbar = MOD_PARATIE.PAR_GEN_WALL_TH(MyW, tempDBL, MyI.UnitSystem, MyI, DBPATH, Path_to_WallSectionS_Database)
            ' Iwwall is the per-unit-width second moment of the equivalent thickness, t^3/12. For
            ' example, t = 0.6 gives 0.018.
            Iwwall = tbar ^ 3.0# / 12.0#
            For j = 0 To myel
                ' Section data is gathered for every element active at MyN, whichever wall side it
                ' is on. The stiffness sums below keep only the elements on side Windex.
                If WEL(j).IsActive(MyN) Then
                    MOD_PARATIE.WINPARA_SetDefaultWallMaterial(WSEC(WEL(j).WallProperty(MyN)), Windex, sTEMP(j), Ebarw(j), Concrete, Steel)
                    tbarw(j) = MOD_PARATIE.PAR_GEN_WALL_TH(WSEC(WEL(j).WallProperty(MyN)), Ebarw(j), MyI.UnitSystem, MyI, DBPATH, Path_to_WallSectionS_Database)
                    Ibarw(j) = tbarw(j) ^ 3.0# / 12.0#
                End If
            Next j
            For iw = 0 To myel
                If WEL(iw).IsActive(MyN) And WEL(iw).WallIndex = Windex Then
                    EIw = Ebarw(iw) * Ibarw(iw)
                    EAw = Ebarw(iw) * tbarw(iw)
                    ' This walk assumes wall node elevations fall as j rises. Nodes from Top down
                    ' to Bottom inclusive collect the element's stiffness. The first node below
                    ' Bottom gets it added and removed again, ending at zero, and the walk stops
                    ' there. For example, with EL 10, 8, 6, 4 and an element from 8 to 6, only
                    ' nodes 1 and 2 carry its EI.
                    For j = 0 To iel
                        If (MyW.EL(j) <= WEL(iw).Top) Then
                            EIwtot(j) += EIw
                            EAwtot(j) += EAw
                            ACTIVEWEL(j, iw) = 1
                        End If
                        If (MyW.EL(j) < WEL(iw).Bottom) Then
                            EIwtot(j) += -EIw
                            EAwtot(j) += -EAw
                            ACTIVEWEL(j, iw) = 0
                            Exit For
                        End If
                    Next j
                End If
            Next iw
            ' The wall's own stiffness is added over its active span in the same way. Its bottom
            ' elevation is Top - L, held for now in EIw.
            If MyW.IsActive(MyN) Then
                EIw = MyW.Top - MyW.L
                TempDBL1 = tempDBL * Iwwall
                EAw = tempDBL * tbar
                For j = 0 To iel
                    If (MyW.EL(j) <= MyW.Top) Then
                        EIwtot(j) += TempDBL1
                        EAwtot(j) += EAw
                        ACTIVE(j) = 1
                    End If
                    If (MyW.EL(j) < EIw) Then
                        EIwtot(j) += -TempDBL1
                        EAwtot(j) += -EAw
                        ACTIVE(j) = 0
                        Exit For
                    End If
                Next j
            End If
            ' calculate multipliers of bending moments on active walls
            If MyW.IsActive(MyN) Then
                ' multipliers of bending moments on active walls
                If OptionAdjustMoments Then
                    ' A node outside the wall's span, or with zero total stiffness, keeps a
                    ' multiplier of 0. The wall's results there are later zeroed.
                    EIw = tempDBL * Iwwall
                    For j = 0 To iel
                        If (EIwtot(j) > 0 And ACTIVE(j) = 1) Then MultMwall(j) = EIw / EIwtot(j)
                    Next
                End If
                ' multipliers of axial forces on active walls
                If OptionAdjustAxial Then
                    EIw = tempDBL * tbar
                    For j = 0 To iel
                        If (EAwtot(j) > 0 And ACTIVE(j) = 1) Then MultPwall(j) = EIw / EAwtot(j)
                    Next
                End If
            End If

            ' MULTIPLIERS OF WALL ELEMENTS
            For iw = 0 To myel
                If WEL(iw).IsActive(MyN) And WEL(iw).WallIndex = Windex Then
                    ' wall moments
                    If OptionAdjustMoments Then
                        EIw = Ebarw(iw) * Ibarw(iw)
                        For j = 0 To iel
                            ' Each element's share is its own EI over the node total. For example,
                            ' a wall EI of 30 and an element EI of 10 give 0.75 and 0.25, so a
                            ' moment of 100 splits into 75 and 25 and the total is preserved.
                            If (EIwtot(j) > 0 And ACTIVEWEL(j, iw) = 1) Then MultM(j, iw) = EIw / EIwtot(j)
                        Next
                    End If
                    ' wall axial
                    If OptionAdjustAxial Then
                        EIw = Ebarw(iw) * tbarw(iw)
                        For j = 0 To iel
                            If (EAwtot(j) > 0 And ACTIVEWEL(j, iw) = 1) Then
                                MultP(j, iw) = EIw / EAwtot(j)
                            End If
                        Next
                    End If
                End If
            Next

            ' DISTRIBUTE WALL MOMENTS
            For iw = 0 To myel
                If (WEL(iw).IsActive(MyN)) And (WEL(iw).WallIndex = Windex) Then
                    Dim i1 As Integer
                    ' i1 is the wall node at the element's top.
                    i1 = Find_iAtEL(MyW, WEL(iw).Top)
                    Dim i15 As Integer
                    i15 = WEL(iw).EL.GetUpperBound(0)
                    ' Any exception while copying, such as an element array shorter than the node
                    ' span, silently ends that element's copy. The loop then moves on to the next
                    ' element.
                    Try
                        If OptionAdjustMoments Then
                            For j = i1 To Math.Min(i1 + i15, iel)
                                ' Element results are indexed by element node number j - i1. The
                                ' wall nodes start at the wall node at the element top and span as
                                ' many nodes as the element has elevations, down to the wall's last
                                ' node.
                                WEL(iw).MI(j - i1, MyN) = MyW.M(j, MyN) * MultM(j, iw)
                                ' The element's J-end moment is set equal to its I-end moment at
                                ' every node, while VI and VJ are scaled separately.
                                WEL(iw).MJ(j - i1, MyN) = WEL(iw).MI(j - i1, MyN)
                                WEL(iw).VI(j - i1, MyN) = MyW.VI(j, MyN) * MultM(j, iw)
                                WEL(iw).VJ(j - i1, MyN) = MyW.VJ(j, MyN) * MultM(j, iw)
                            Next
                        End If
                        If OptionAdjustAxial Then
                            For j = i1 To Math.Min(i1 + i15, iel)
                                WEL(iw).P(j - i1, MyN) = MyW.P(j, MyN) * MultP(j, iw)
                            Next
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Next
            ' This step must follow the element copy above, because the copy reads the unscaled
            ' wall values. ACTIVE(j) zeroes the wall's results at nodes outside its active span.
            If OptionAdjustMoments Then
                For j = 0 To iel
                    MyW.M(j, MyN) = ACTIVE(j) * MyW.M(j, MyN) * MultMwall(j)
                    MyW.VI(j, MyN) = ACTIVE(j) * MyW.VI(j, MyN) * MultMwall(j)
                    MyW.VJ(j, MyN) = ACTIVE(j) * MyW.VJ(j, MyN) * MultMwall(j)
                Next
            End If
            If OptionAdjustAxial Then
                For j = 0 To iel
                    MyW.P(j, MyN) = ACTIVE(j) * MyW.P(j, MyN) * MultPwall(j)
                Next
            End If

        End Sub

        ''' <summary>
        ''' Multiplies the I-end and J-end moments of MyW at stage MyN by FS at every node. Any
        ''' exception stops the scaling silently, leaving the nodes processed so far already scaled.
        ''' </summary>
        Public Sub Multiply_WallM(ByRef MyW As WallElement, ByRef MyN As Integer, ByRef FS As Double)

            Try
                Dim j As Integer
                For j = 0 To MyW.MI.GetUpperBound(0)
                    MyW.MI(j, MyN) *= FS
                    MyW.MJ(j, MyN) *= FS
                Next
            Catch ex As Exception

            End Try

        End Sub
        ''' <summary>
        ''' Shear counterpart of Multiply_WallM that scales VI and VJ at stage MyN by FS, with the
        ''' same silent stop on any exception.
        ''' </summary>
        Public Sub Multiply_WallV(ByRef MyW As WallElement, ByRef MyN As Integer, ByRef FS As Double)

            Try
                Dim j As Integer
                For j = 0 To MyW.VI.GetUpperBound(0)
                    MyW.VI(j, MyN) *= FS
                    MyW.VJ(j, MyN) *= FS
                Next
            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Picks this element's critical node and stage for the left face, taken from positive
        ''' moments, and for the right face, taken from negative moments. It covers active stages
        ''' and only nodes within each stage's active wall range. The moment, axial force, section
        ''' index and reinforced-concrete flag at each pick are returned through the by-reference
        ''' outputs. If nothing qualifies, indices and moments stay 0.
        ''' </summary>
        Public Sub Redesign_WallElement_DetCritical(ByRef ST() As Stage,
                                                    ByRef MmaxR As Double,
                                                    ByRef MmaxL As Double,
                                                    ByRef PmaxR As Double,
                                                    ByRef PmaxL As Double,
                                                    ByRef LuxL As Double,
                                                    ByRef LuxR As Double,
                                                    ByRef iCritL As Integer,
                                                    ByRef iCritR As Integer,
                                                    ByRef nCritL As Integer,
                                                    ByRef nCritR As Integer,
                                                    ByRef UsesConcreteL As Boolean,
                                                    ByRef UsesConcreteR As Boolean,
                                                    ByRef WPROPL As Integer,
                                                    ByRef WPROPR As Integer)

            Dim myN As Integer
            Dim myEL As Integer
            Dim ABSMML As Double = 0.0#
            Dim ABSMMR As Double = 0.0#
            Dim STRESS As Double
            Dim i As Integer
            Dim n As Integer

            Dim MmaxLSYM As Double
            Dim iCritLSYM As Integer
            Dim nCritLSYM As Integer
            Dim PmaxLSYM As Double

            Dim MmaxRSYM As Double
            Dim iCritRSYM As Integer
            Dim nCritRSYM As Integer
            Dim PmaxRSYM As Double

            myN = ST.GetUpperBound(0)
            myEL = EL.GetUpperBound(0)


            Dim MTL As Double = 0.0#
            Dim UsesConcreteTemp As Boolean

            ' First pass: where the side multiplier is nonzero, nodes are ranked by the size of
            ' moment divided by multiplier, not by raw moment. For example, MI = 120 with MultL =
            ' 1.5 gives a ratio of 80, so an MJ of 90 with MultL = 1.0 wins. The stored critical
            ' moment is still the raw value.
            For n = 0 To myN
                If IsActive(n) Then
                    For i = 0 To myEL
                        If (EL(i) <= ST(n).WallTopActive) Then
                            If (EL(i) >= ST(n).WallBottomActive) Then
                                If MultL(i, n) <> 0.0# Then
                                    ' Zero counts as a left (positive) moment, because the right
                                    ' side takes only values strictly below zero.
                                    If (MI(i, n) >= 0.0#) Then
                                        MTL = Abs(MI(i, n) / MultL(i, n))
                                        If (MTL > ABSMML) Then
                                            ABSMML = MTL
                                            iCritLSYM = i
                                            nCritLSYM = n
                                            PmaxLSYM = P(i, n)
                                            MmaxLSYM = MI(i, n)
                                        End If
                                    End If
                                End If
                                If MultL(i, n) <> 0.0# Then
                                    If (MJ(i, n) >= 0.0#) Then
                                        MTL = Abs(MJ(i, n) / MultL(i, n))
                                        If (MTL > ABSMML) Then
                                            ABSMML = MTL
                                            iCritLSYM = i
                                            nCritLSYM = n
                                            PmaxLSYM = P(i, n)
                                            MmaxLSYM = MJ(i, n)
                                        End If
                                    End If
                                End If

                                ' Right-side candidates are negative I-end or J-end moments with a
                                ' nonzero MultR, ranked by the same normalized magnitude in
                                ' ABSMMR.
                                If MultR(i, n) <> 0.0# Then
                                    If (MI(i, n) < 0.0#) Then
                                        MTL = Abs(MI(i, n) / MultR(i, n))
                                        If (MTL > ABSMMR) Then
                                            ABSMMR = MTL
                                            iCritRSYM = i
                                            nCritRSYM = n
                                            PmaxRSYM = P(i, n)
                                            MmaxRSYM = MI(i, n)
                                        End If
                                    End If
                                End If
                                If MultR(i, n) <> 0.0# Then
                                    If (MJ(i, n) < 0.0#) Then
                                        MTL = Abs(MJ(i, n) / MultR(i, n))
                                        If (MTL > ABSMMR) Then
                                            ABSMMR = MTL
                                            iCritRSYM = i
                                            nCritRSYM = n
                                            PmaxRSYM = P(i, n)
                                            MmaxRSYM = MJ(i, n)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next i
                End If
            Next

            ' Second pass: nodes whose multiplier is zero compete on raw moment against the moment
            ' picked in the first pass. They can replace it, so the result depends on this pass
            ' running second.
            For n = 0 To myN
                If IsActive(n) Then
                    For i = 0 To myEL
                        If (EL(i) <= ST(n).WallTopActive) Then
                            If (EL(i) >= ST(n).WallBottomActive) Then

                                If MultL(i, n) = 0.0# Then
                                    ' On the left a larger signed moment wins. On the right a more
                                    ' negative moment wins, as in the comparison against MmaxRSYM
                                    ' below.
                                    If MI(i, n) > MmaxLSYM Then
                                        iCritLSYM = i
                                        nCritLSYM = n
                                        PmaxLSYM = P(i, n)
                                        MmaxLSYM = MI(i, n)
                                    End If
                                End If
                                If MultR(i, n) = 0.0# Then
                                    If (MI(i, n) < MmaxRSYM) Then
                                        iCritRSYM = i
                                        nCritRSYM = n
                                        PmaxRSYM = P(i, n)
                                        MmaxRSYM = MI(i, n)
                                    End If
                                End If

                                If MultL(i, n) = 0.0# Then
                                    If MJ(i, n) > MmaxLSYM Then
                                        iCritLSYM = i
                                        nCritLSYM = n
                                        PmaxLSYM = P(i, n)
                                        MmaxLSYM = MJ(i, n)
                                    End If
                                End If
                                If MultR(i, n) = 0.0# Then
                                    If (MJ(i, n) < MmaxRSYM) Then
                                        iCritRSYM = i
                                        nCritRSYM = n
                                        PmaxRSYM = P(i, n)
                                        MmaxRSYM = MJ(i, n)
                                    End If
                                End If
                            End If
                        End If
                    Next i
                End If
            Next

            ' Only the critical moments are returned as magnitudes. PmaxL and PmaxR keep the sign
            ' of the axial force at the chosen point.
            iCritL = iCritLSYM
            nCritL = nCritLSYM
            PmaxL = PmaxLSYM
            MmaxL = Abs(MmaxLSYM)
            ' DeterminConcreteProperties 
            Dim TempObj As CaverConcrete
            TempObj = New CaverConcrete
            ' The section index, and the section passed to WallUsesRConcrete, are those of the
            ' critical stage for each side. The same MTL value is passed for both sides.
            WPROPL = WallProperty(nCritLSYM)
            UsesConcreteL = TempObj.WallUsesRConcrete(WallSections(WallProperty(nCritLSYM)),
                                                      True,
                                                      MTL,
                                                      GeneralInfo)
            iCritR = iCritRSYM
            nCritR = nCritRSYM
            PmaxR = PmaxRSYM
            MmaxR = Abs(MmaxRSYM)
            WPROPR = WallProperty(nCritRSYM)
            UsesConcreteR = TempObj.WallUsesRConcrete(WallSections(WallProperty(nCritRSYM)),
                                                      True,
                                                      MTL,
                                                      GeneralInfo)

        End Sub

        ''' <summary>
        ''' Walks every calculated design section that has wall elements. It collects each element
        ''' that is active in at least one stage with the same section index this element uses at
        ''' stage MyN, along with those stage numbers, into the local iDS list. This element itself
        ''' qualifies when it appears in DS.
        ''' </summary>
        Public Sub DetermineCriticalMomentsForStageProperty(ByRef MyN As Integer,
                                                            ByRef DS() As DesignSection,
                                                            ByRef Mleft As Double,
                                                            ByRef Mright As Double)

            Dim i As Integer
            Dim j As Integer
            Dim jSP As Integer = -1
            Dim jWL As Integer
            Dim STATUS As Boolean

            Dim iDS() As iDSwaleElements
            Dim iSTcommon() As Integer

            Dim i1 As Integer = -1

            For i = 0 To DS.GetUpperBound(0)
                If (DS(i).IsCalculated) Then
                    If (Not DS(i).WallElements Is Nothing) Then
                        For j = 0 To DS(i).WallElements.GetUpperBound(0)
                            ' iSTcommon is reused across calls and is only overwritten when a
                            ' match is found. Its contents are copied only when STATUS is True.
                            STATUS = DetermineStagesWithSameProperties(MyN,
                                                                       Me, DS(i).WallElements(j),
                                                                       iSTcommon)
                            If STATUS Then
                                i1 += 1
                                ReDim Preserve iDS(i1)
                                iDS(i1).iDS = i
                                iDS(i1).iWL = j
                                ' Each record gets its own copy of the stage list, so the next
                                ' call can rebuild iSTcommon without changing earlier records.
                                Array_Copy(iSTcommon, iDS(i1).iSTcommon, -1)
                            End If
                        Next
                    End If

                End If
            Next

        End Sub

        ''' <summary>
        ''' Lists the stages in which W2 is active and uses the same section index that W1 uses at
        ''' stage MyN, and returns True if there is at least one. For example, with W1 using section
        ''' 3 at MyN and W2 active at stages 0, 1 and 3 with sections 3, 1 and 3, iSTcommon becomes
        ''' {0, 3}.
        ''' </summary>
        Public Function DetermineStagesWithSameProperties(ByRef MyN As Integer,
                                                          ByRef W1 As WallElement,
                                                          ByRef W2 As WallElement,
                                                          ByRef iSTcommon() As Integer) As Boolean

            DetermineStagesWithSameProperties = False

            Dim PROP1 As Integer
            Dim i As Integer
            Dim N As Integer

            ' W1's activity at MyN is not checked. Only its section index at that stage is used.
            PROP1 = W1.WallProperty(MyN)

            N = W2.IsActive.GetUpperBound(0)
            Dim j As Integer = -1
            For i = 0 To N
                If W2.IsActive(i) Then
                    If W2.WallProperty(i) = PROP1 Then
                        j += 1
                        ' The first match redimensions iSTcommon to a single slot, so entries left
                        ' over from a previous call are dropped. With no match the array is left
                        ' as it was.
                        ReDim Preserve iSTcommon(j)
                        iSTcommon(j) = i
                    End If
                End If
            Next

            ' A return of False means j stayed at -1 and iSTcommon was not touched.
            If j >= 0 Then DetermineStagesWithSameProperties = True

        End Function

        ''' <summary>
        ''' Repairs this element against design section DS and appends a message to tempECHO for
        ''' each change. It aligns the stage count with DS.Stages, resets out-of-range section
        ''' indices to 0, and forces Top above Bottom. i is used only in the message text.
        ''' </summary>
        Public Sub IntegrityCheck(ByRef DS As DesignSection,
                                  ByRef tempECHO As String,
                                  ByRef i As Integer)

            Dim i1 As Integer
            Dim i2 As Integer

            i1 = DS.Stages.GetUpperBound(0)

            Dim n As Integer

            n = IsActive.GetUpperBound(0)
            ' The stage counts compared are upper bounds, so the message reports the last stage
            ' index, not the number of stages.
            If n <> i1 Then
                ResetStages(i1)
                tempECHO += "The number of stages for wall element " + CStr(i) + " changed from " + _
                    CStr(n) + " to " + CStr(i1) + vbNewLine
            End If

            Dim j As Integer

            For j = 0 To i1
                i2 = WallProperty(j)
                ' Only indices above the last WallSections index are reset. The loop covers stages
                ' 0 through the design section's last stage index.
                If (i2 > WallSections.GetUpperBound(0)) Then
                    WallProperty(j) = 0
                    tempECHO += "The wall property the wall element" + CStr(i) + _
                        " for stage " + CStr(j) + " was greater than the number of wall sections. Property reset to 0. " + vbNewLine
                End If
            Next

            ' A top at or below the bottom is repaired by putting Bottom 1 unit below Top and
            ' setting L to 1. For example, Top 5 and Bottom 7 become Bottom 4.
            If Top <= Bottom Then
                tempECHO += "The top elevation " + CStr(Top) + " for wall element " + _
                    Name + " is equal or below the bottom wall elevation " + CStr(Bottom) + vbNewLine
                Bottom = Top - 1.0#
                L = 1.0#
                tempECHO += "     Bottom elevation set to Top -1 = " + CStr(Bottom) + vbNewLine
            End If

        End Sub

    End Class

End Module
