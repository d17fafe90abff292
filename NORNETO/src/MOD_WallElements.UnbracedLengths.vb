' Splits a wall element into vertical segments between breakpoint elevations for one stage, and
' gives each breakpoint an unbraced length, effective-length factors and explanatory echo text.
' WallElementUnbracedLengths collects candidate elevations: the wall top, the active supports on
' this wall, the excavation surface and the wall bottom. It sorts them from top down, drops
' duplicate elevations, then fills the caller's ByRef arrays, which all share the same point
' order. Find_iAtEL maps an elevation to the nearest node of the element's descending EL list; its
' overload does the same over a Wall's EL, bounded by Nd.
Partial Module MOD_WallElements


    Partial Public Class WallElement
        '*****************************************************
        '*****   DATA/VARIABLES FOR EACH WALL ELEMENT     ****
        '*****************************************************
        'Find unbraced Lengths
        Public Sub WallElementUnbracedLengths( _
                                    ByVal MyN As Integer, _
                                    ByRef MyW As WallElement, _
                                    ByRef MyST As Stage, _
                                    ByRef MySP() As Support, _
                                    ByRef LuX() As Double, _
                                    ByRef Lb() As Double, _
                                    ByRef LuY() As Double, _
                                    ByRef LbBasic As Double, _
                                    ByRef LbSubgrade As Double, _
                                    ByRef Windex As Integer, _
                                    ByRef ELVX() As Double, _
                                    ByRef POS() As Double, _
                                    ByRef [TYPE]() As Integer, _
                                    ByRef BCODE() As String, _
                                    ByRef BETAX() As Double, _
                                    ByRef BETAY() As Double, _
                                    ByRef BETAT() As Double, _
                                    ByRef tempECHO() As String, _
                                    ByRef WSEC As Wall)

            ' TempN is the upper index of the breakpoint lists, so -1 means empty; the three Temp
            ' arrays grow together and must keep matching indices.
            Dim TempN As Integer = -1
            Dim TempIAtEls() As Integer
            Dim TempELs() As Integer
            Dim IAtTempEls() As Double
            Dim IMP As Integer
            Dim [IS], IW, IW2, IS2, IEL1, IEL2, i1, i3, NumUnbracedSegments As Integer
            Dim MyYs, MYHs, MYHw, bTest As Double
            Dim EchoString As String

            ' The last node index of the passed element, used as the node of the wall-bottom
            ' breakpoint.
            IEL1 = MyW.EL.GetUpperBound(0)
            IEL2 = IEL1
            Dim TempLuX As Double
            Dim TempString As String
            TempLuX = 0
            ' TempLuX is an extra length below excavation, equal to wall width times the user
            ' factor; it stays 0 for wall types not listed and, for the first group, when
            ' reinforcement is used.
            Select Case WSEC.WallType
                Case WallTypeEnum.Flexible, _
                     WallTypeEnum.Braced, _
                     WallTypeEnum.CantileverSCM_New, _
                     WallTypeEnum.Buttressed
                    If WSEC.UseReinforcement = False Then ' Make sure only BOTH directions both just added or no additional Lu
                        TempLuX = WSEC.W * WSEC.LxUnbraced_Subgrade
                    Else
                        ' input field is removed from wall dialog.
                    End If
                Case WallTypeEnum.Monolithic
                    TempLuX = WSEC.W * WSEC.LxUnbraced_Subgrade
            End Select
            ' TempString is built only when there is an extra length, and is appended to the echo
            ' of the segment that ends at the excavation.
            If TempLuX > 0 Then
                TempString = "* Additional unbraced length below excavation considered by user option as: " & vbCrLf
                TempString = TempString & "*      LxUnbracedAdditional= " & WSEC.LxUnbraced_Subgrade & " x Wall Width = " & WSEC.LxUnbraced_Subgrade & " x " & Math.Round(WSEC.W, 3) & _
                                          "=  " & Math.Round(TempLuX, 5) & " " & GeneralInfo.UnitL & vbCrLf
            End If

            '***ALLOCATE MEMORY
            Try
                ' The wall top is always point 0, with type code -3 and node 0. Codes -1 and -2
                ' below mark surface and bottom, and codes of 0 or more are support indices.
                TempN = TempN + 1
                ReDim Preserve TempIAtEls(TempN)
                ReDim Preserve TempELs(TempN)
                ReDim Preserve IAtTempEls(TempN)
                IAtTempEls(TempN) = MyW.Top
                TempELs(TempN) = -3
                TempIAtEls(TempN) = 0
            Catch ex As Exception

            End Try

            'INITIAL GUESS.. CREATE LIST OF ALL UNIQUE ELEVATIONS WHERE
            ' UnbraceLengths could CHANGE
            'BASED ON: 1) TOP/BOTM OF WALL OR EL OF SUPPORT
            ' OR 2) SURFACE ELEVATION 
            Try  'Find elevations of supports
                Dim ISPMAX As Integer = MySP.GetUpperBound(0)
                For [IS] = 0 To ISPMAX
                    ' Only supports active in stage MyN and attached at either end to wall Windex
                    ' count. Supports exactly at the top or bottom are skipped because those
                    ' points already exist.
                    If MySP([IS]).IsActive(MyN) = True Then
                        If (MySP([IS]).WallIndex = Windex) Or (MySP([IS]).WallIndexEnd = Windex) Then
                            If MySP([IS]).Z < MyW.Top And MySP([IS]).Z > MyW.Bottom Then
                                TempN = TempN + 1
                                ReDim Preserve TempIAtEls(TempN)
                                ReDim Preserve TempELs(TempN)
                                ReDim Preserve IAtTempEls(TempN)
                                TempIAtEls(TempN) = MyW.Find_iAtEL(MySP([IS]).Z)
                                TempELs(TempN) = [IS]
                                IAtTempEls(TempN) = MySP([IS]).Z
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception

            End Try

            Try ' Find el of surface
                Dim ISMAX As Integer = MyST.SurfaceL.GetUpperBound(0)
                ' The excavation level is the lower of the last left-surface point and the first
                ' right-surface point. MyYs is also used later to decide above versus below
                ' excavation.
                MyYs = Math.Min(MyST.SurfaceL(ISMAX).Y, MyST.SurfaceR(0).Y)
                If MyYs < MyW.Top And MyYs > MyW.Bottom Then
                    TempN = TempN + 1
                    ReDim Preserve TempIAtEls(TempN)
                    ReDim Preserve TempELs(TempN)
                    ReDim Preserve IAtTempEls(TempN)
                    IAtTempEls(TempN) = MyYs
                    TempELs(TempN) = -1
                    TempIAtEls(TempN) = MyW.Find_iAtEL(MyYs)
                End If
            Catch ex As Exception

            End Try
            'Add EL = Bottom of wall
            Try
                ' The bottom gets code -2 and the last node index, giving at least two points in
                ' the normal path.
                TempN = TempN + 1
                ReDim Preserve TempIAtEls(TempN)
                ReDim Preserve TempELs(TempN)
                ReDim Preserve IAtTempEls(TempN)
                IAtTempEls(TempN) = MyW.Bottom
                TempELs(TempN) = -2
                TempIAtEls(TempN) = IEL2
            Catch ex As Exception

            End Try
            ' Fallback when fewer than two points were collected: rebuild top and bottom, using
            ' Top - L as the bottom, so that at least one segment exists.
            If TempN < 1 Then
                If TempN < 0 Then
                    TempN = 1
                    ReDim Preserve TempIAtEls(TempN)
                    ReDim Preserve TempELs(TempN)
                    ReDim Preserve IAtTempEls(TempN)
                    TempN = 0
                    IAtTempEls(TempN) = MyW.Top
                    TempELs(TempN) = -3
                    TempIAtEls(TempN) = 0

                    TempN = 1
                    IAtTempEls(TempN) = MyW.Top - MyW.L
                    TempELs(TempN) = -2
                    TempIAtEls(TempN) = IEL2
                End If
                If TempN = 0 Then
                    If IAtTempEls(0) > MyW.Top - MyW.L Then
                        TempN = 1
                        ReDim Preserve TempIAtEls(TempN)
                        ReDim Preserve TempELs(TempN)
                        ReDim Preserve IAtTempEls(TempN)
                        IAtTempEls(TempN) = MyW.Top - MyW.L
                        TempELs(TempN) = -2
                        TempIAtEls(TempN) = IEL2
                    End If
                End If
            End If

            'SORT FROM TOP TO BOTM
            ' +++++DO A BUBBLE sort  by ELEVATION
            Dim BICOUNTER As Integer
            ' Exchange sort into descending elevation; the three arrays are swapped together so
            ' code and node stay with their elevation.
            For BICOUNTER = 0 To (TempN - 1)
                For IMP = (BICOUNTER + 1) To TempN
                    If (IAtTempEls(BICOUNTER) < IAtTempEls(IMP)) Then
                        Call SwapValues(TempIAtEls(BICOUNTER), TempIAtEls(IMP))
                        Call SwapValues(TempELs(BICOUNTER), TempELs(IMP))
                        Call SwapValues(IAtTempEls(BICOUNTER), IAtTempEls(IMP))
                    End If
                Next
            Next
            ' Removes one point of each pair with equal elevation and restarts the scan after
            ' every removal. It runs only while more than two points remain.
            While TempN > 1
                For BICOUNTER = (0) To (TempN - 1)
                    For IMP = (BICOUNTER + 1) To TempN
                        If (IAtTempEls(IMP) = IAtTempEls(BICOUNTER)) Then
                            ' Of two equal elevations, the one with the smaller type code is
                            ' removed. For example, a support (code 3) at the surface elevation
                            ' keeps the support and drops the surface point (-1), and the surface
                            ' beats the bottom (-2), which beats the top (-3).
                            If (TempELs(BICOUNTER)) < (TempELs(IMP)) Then
                                TempN = BICOUNTER
                            Else
                                TempN = IMP
                            End If
                            Try
                                Call Array_RemoveItem(TempIAtEls, TempN)
                            Catch ex As Exception

                            End Try
                            Try
                                Call Array_RemoveItem(TempELs, TempN)
                            Catch ex As Exception

                            End Try
                            Try
                                Call Array_RemoveItem(IAtTempEls, TempN)
                            Catch ex As Exception

                            End Try
                            ' TempN is reset from the shortened array before jumping to the loop
                            ' end to rescan.
                            TempN = IAtTempEls.GetUpperBound(0)
                            GoTo L999
                        End If
                    Next
                Next
                ' Reached only when a full scan finds no duplicates.
                Exit While
L999:
            End While

            'TEMPN IS THE INDEX OF LAST POINT
            ReDim LuX(TempN)
            ' Each output array is replaced with a new zero-filled array of TempN+1 entries, one
            ' per breakpoint. Entry IW describes the segment from point IW down to point IW+1.
            ReDim LuY(TempN)
            ReDim Lb(TempN)
            ReDim POS(TempN)
            ReDim [TYPE](TempN)
            '
            ReDim ELVX(TempN)
            ReDim BCODE(TempN)
            '**********************************************
            'Modularize wall into segments of length Lb(ie LuX LuY)
            '**********************************************'
            ' Lx from each top of wall or support or bottom
            ' or el wherever support occures...
            ReDim BETAX(TempN)
            ReDim BETAY(TempN)
            ReDim BETAT(TempN)

            ReDim tempECHO(TempN)
            For IW = 0 To TempN  ' EACH SPACE HAS A TOP AND BOTM 
                ELVX(IW) = IAtTempEls(IW)
                ' POS is depth below the wall top, e.g. Top 10 and point 6.5 gives 3.5.
                POS(IW) = MyW.Top - IAtTempEls(IW)
                [TYPE](IW) = TempELs(IW)
            Next IW
            For IW = 0 To TempN - 1
                ' LuX is the segment length to the next point down; BETAX defaults to 1 for a
                ' segment braced at both ends.
                LuX(IW) = Math.Abs(IAtTempEls(IW) - IAtTempEls(IW + 1))
                BETAX(IW) = 1   'equivalent of Propped 
            Next IW
            LuX(TempN) = 0

            ' With only two points, a single segment is used and its values are copied to index 1,
            ' so both entries describe the same span.
            If TempN = 1 Then
                'user an added element to make a fake 2-segment wall (actually the same element used twice
                IW = 0
                ' The choice between LbBasic and LbSubgrade depends only on whether the top point
                ' lies above the excavation level MyYs.
                If IAtTempEls(IW) > MyYs Then
                    LuX(IW) = LbBasic
                    LuY(IW) = LbBasic
                    Lb(IW) = LbBasic
                    BCODE(IW) = "SUPP"
                Else
                    LuX(IW) = LbSubgrade
                    LuY(IW) = LbSubgrade
                    Lb(IW) = LbSubgrade
                    BCODE(IW) = "SUPP"
                End If
                LuX(1) = LuX(0)
                LuY(1) = LuY(0)
                Lb(1) = Lb(0)
                BCODE(1) = "SUPP"
            End If
            If TempN > 1 Then
                For IW = 0 To (TempN - 1)
                    ' A segment counts as above excavation only if its top is strictly above MyYs
                    ' and its bottom is at or above it. A segment straddling the surface takes
                    ' LbSubgrade.
                    If IAtTempEls(IW) > MyYs And IAtTempEls(IW + 1) >= MyYs Then
                        LuY(IW) = LbBasic
                        Lb(IW) = LbBasic
                    Else
                        LuY(IW) = LbSubgrade
                        Lb(IW) = LbSubgrade
                    End If
                    BCODE(IW) = "SUPP"
                Next IW
                IW = TempN
                BCODE(IW) = "SUPP"
                ' The last point's LuX becomes its distance above Top - L. This is 0 when the
                ' bottom point sits at Top - L, replacing the earlier 0.
                LuX(IW) = IAtTempEls(TempN) - (MyW.Top - MyW.L)
                If IAtTempEls(IW) > MyYs Then
                    LuY(IW) = LbBasic
                    Lb(IW) = LbBasic
                Else
                    LuY(IW) = LbSubgrade
                    Lb(IW) = LbSubgrade
                End If
                IW = 0 'fist segment is cantilever if exists
                ' When point 0 is the wall top, the first segment has a free upper end, so it is
                ' marked FREE with BETAX 2.
                If TempELs(IW) = -3 Then
                    BCODE(IW) = "FREE"
                    BETAX(IW) = 2 'equivqlent of Cant
                    Try
                        If TempELs.GetUpperBound(0) > 0 Then
                            If TempELs(IW + 1) = -1 And LuX(IW) <> 0 Then
                                ' If the cantilever ends at the excavation, the extra length below
                                ' grade is added. For example, LuX 4 and TempLuX 1 give BETAX =
                                ' 2*(4+1)/4 = 2.5.
                                BETAX(IW) = (2 * (LuX(IW) + TempLuX)) / LuX(IW)
                                tempECHO(IW) &= TempString
                                tempECHO(IW) &= "* From top of wall to excavation with cantilever portion with BetaX= 2 x (Lux+ LxBelowExcavation)/Lux= " & vbCrLf
                                tempECHO(IW) &= "* BetaX= 2 x (" & Math.Round(LuX(IW), 3) & " + " & Math.Round(TempLuX, 3) & ")/" & Math.Round(LuX(IW), 3) & " = " & Math.Round(BETAX(IW), 3) & vbCrLf
                            Else
                                tempECHO(IW) &= "* From top of wall to next support cantilever portion with BetaX= 2" & vbCrLf
                            End If
                        End If
                    Catch ex As Exception
                        tempECHO(IW) &= "* From top of wall to next support cantilever portion with BetaX= 2" & vbCrLf
                    End Try
                End If
                ' Index 0 and index TempN are handled separately, so this loop covers only the
                ' inner segments.
                For IW = 1 To (TempN - 1)

                    ' A segment starting at or below excavation gets BETAX = LbSubgrade / segment
                    ' length. For example, LbSubgrade 3 over a segment of 6 gives 0.5.
                    If IAtTempEls(IW) <= MyYs Then  'in unexcavated
                        Try
                            bTest = IAtTempEls(IW) - IAtTempEls(IW + 1)
                            If bTest <> 0 Then
                                BETAX(IW) = LbSubgrade / bTest
                                tempECHO(IW) = tempECHO(IW) & "* Segment is below excavation grade, BetaX= LbSubgrade/Lsegment = " & Math.Round(LbSubgrade, 3) & "/" & Math.Round(bTest, 3) & " = " & BETAX(IW) & vbCrLf
                            Else
                                ' A zero-length segment gets a small BETAX instead of a division
                                ' by zero.
                                BETAX(IW) = 0.005
                                tempECHO(IW) &= "* actual LuX=0, set small BetaX=" & Math.Round(BETAX(IW), 3) & vbCrLf
                            End If
                        Catch ex As Exception
                        End Try
                    Else
                        ' The segment from a support down to the excavation surface is lengthened
                        ' by TempLuX. For example, LuX 3 and TempLuX 1 give (3+1)/3 ≈ 1.333.
                        ' Otherwise BETAX stays 1.
                        If TempELs(IW) >= 0 And TempELs(IW + 1) = -1 Then
                            If LuX(IW) <> 0 And TempLuX > 0 Then
                                BETAX(IW) = (LuX(IW) + TempLuX) / LuX(IW)
                                tempECHO(IW) &= TempString
                                tempECHO(IW) &= "* From lowest support to excavation with with BetaX= (Lux+ LxBelowExcavation)/Lux= " & vbCrLf
                                tempECHO(IW) &= "* BetaX= (" & Math.Round(LuX(IW), 3) & " + " & Math.Round(TempLuX, 3) & ")/" & Math.Round(LuX(IW), 3) & " = " & Math.Round(BETAX(IW), 3) & vbCrLf
                            Else
                            End If
                        End If
                    End If
                Next
                IW = TempN
                ' The last point starts no segment below it, so it gets a near-zero factor.
                BETAX(TempN) = 0.005 'equivqlent of free
                tempECHO(IW) &= "* LuX= 0, set small BetaX=" & Math.Round(BETAX(IW), 3) & vbCrLf
            End If 'TempN > 1

            ' Runs for both the two-point and multi-point cases and sets BETAY and BETAT for every
            ' point.
            For IW = 0 To TempN   'overwriting some data
                Try
                    ' The label is chosen by comparing LuY with LbSubgrade, so when LbBasic equals
                    ' LbSubgrade every segment is labelled below excavation.
                    If LuY(IW) = LbSubgrade Then
                        tempECHO(IW) &= "* Segment below excavation use unbraced LbSubgrade= "
                    Else
                        tempECHO(IW) &= "* Segment above excavation, below wall top use unbaced Lb= "
                    End If
                    tempECHO(IW) &= " LuY = Lt = " & Math.Round(LuY(IW), 3)
                    If LuX(IW) <> 0 Then
                        ' BETAY relates the lateral unbraced length to the segment length. For
                        ' example, LuY 3 over LuX 6 gives 0.5.
                        BETAY(IW) = LuY(IW) / LuX(IW)
                        BETAT(IW) = BETAY(IW) 'assume this is OK, default assume normal pointload, 
                        'but this is an problem where loads are greated near bases of wall.
                        tempECHO(IW) &= ", BetaY = LuY/LuX =  " & Math.Round(LuY(IW), 3) & "/" & Math.Round(LuX(IW), 3) & "= " & Math.Round(BETAY(IW), 3) & vbCrLf
                    Else
                        ' A zero LuX, such as at a last point at Top - L, gets the same small
                        ' value used for BETAX.
                        BETAY(IW) = 0.005
                        BETAT(IW) = BETAY(IW)
                        tempECHO(IW) &= " LuX=0, set small BetaY= " & Math.Round(BETAY(IW), 3) & vbCrLf
                    End If
                    tempECHO(IW) &= "* Initial BetaT = BetaY however min. code requirements may apply. " & vbCrLf
                Catch ex As Exception

                End Try
            Next
        End Sub

        Public Function Find_iAtEL(ByVal ELtemp As Double) As Integer
            Dim NowI As Integer
            Dim tempLT, tempLB As Double 'distance to top and bottom node from curr
            Find_iAtEL = -1
            ' EL is taken in descending order. The first interval [EL(i+1), EL(i)] containing the
            ' elevation decides the result, and -1 is returned when the elevation is outside all
            ' intervals.
            For NowI = 0 To EL.GetUpperBound(0) - 1
                If ELtemp <= EL(NowI) And ELtemp >= EL(NowI + 1) Then
                    'we are in a segment that contains an actual modal wall node
                    'returns the node with elev closest
                    tempLT = EL(NowI) - ELtemp
                    tempLB = ELtemp - EL(NowI + 1)
                    ' The node nearer to the elevation is returned, and a tie goes to the upper
                    ' node. For example, with EL 10 and 8, elevation 9 returns index 0 and 8.5
                    ' returns index 1.
                    If tempLT <= tempLB Then
                        'return top node of segment
                        Find_iAtEL = NowI
                    Else
                        'return botmnode of segment
                        Find_iAtEL = NowI + 1
                    End If
                    GoTo L999
                End If
            Next
L999:
        End Function
        Public Function Find_iAtEL(ByRef MyW As Wall, ByVal ELtemp As Double) As Integer
            Dim NowI As Integer
            Dim tempLT, tempLB As Double 'distance to top and bottom node from curr
            Find_iAtEL = -1
            ' Same search as the overload above, but over the given Wall's EL with Nd as the last
            ' interval start, so it needs at least Nd+1 entries in MyW.EL.
            For NowI = 0 To MyW.Nd - 1  'wall.nd is number of dsc divisions, 
                'wallel.el.getupperbound(0) is number of actual modal divisions as defined by I3
                If ELtemp <= MyW.EL(NowI) And ELtemp >= MyW.EL(NowI + 1) Then
                    'we are in a segment that contains an actual modal wall node
                    'returns the node with elev closest
                    tempLT = MyW.EL(NowI) - ELtemp
                    tempLB = ELtemp - MyW.EL(NowI + 1)
                    If tempLT <= tempLB Then
                        'return top node of segment
                        Find_iAtEL = NowI
                    Else
                        'return botmnode of segment
                        Find_iAtEL = NowI + 1
                    End If
                    GoTo L999
                End If
            Next
L999:
        End Function
    End Class

End Module
