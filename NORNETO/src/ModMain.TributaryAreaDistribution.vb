' Splits the horizontal load on one wall among its supports for stage MyN using the tributary area
' method, and optionally checks the toe below the lowest support. Multi_DistributeF finds the
' active supports on the wall above excavation level and maps them to wall nodes. It merges
' supports that share a node, sorts them by ascending node index, and sets band boundaries at the
' midpoints between neighbouring supports. Nodal pressures are integrated over each band and line
' loads are added. The totals are scaled by MyW.S, signed by DR_Side and passed to
' Place_SupportReaction, with a log appended to EchoString. GetActiveSupportsOnWall is a separate
' helper that lists the active support indices on a wall.
Option Strict Off
Option Explicit On

Partial Module ModMain
    ''' <summary>
    ''' DR_Side picks the side of the wall: -1 uses the left springs and left-minus-right water
    ''' pressure, and 1 uses the right. It also flips the sign of the surcharge and line-load terms
    ''' through the factor (0 - DR_Side).
    ''' </summary>
    Public Sub Multi_DistributeF(ByRef MyN As Integer, ByRef MyST As Stage, ByRef MySP() As Support, ByRef MyW As Wall, ByRef MyGWT As GroundWater, ByVal DR_Side As Integer, ByRef MyL() As LineLoad, ByVal Windex As Integer, ByRef DS As DesignSection, ByRef MyB As Boring, ByRef TempUserCode As General_SoilCode, ByRef SoilCase1 As Integer, ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double, ByRef EchoString As String, ByRef MySpaceS As String)
        'Multi support Distribute with tributary arrea method
        EchoString = EchoString & vbCrLf & MySpaceS & "* Support reactions calculated with tributary area method." & vbCrLf
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim msize As Integer
        Dim A_TOP As Double 'upper limit of the tributary ares of the support
        Dim Q_Below As Double
        Dim Temp_Q As Double 'temmporary parameter to store the part of vertical load on each tributary area

        Dim jsup_start As Integer
        Dim jsup_end As Integer

        Dim EL_top_index() As Integer 'on wall Geometry
        Dim EL_Sup_Index() As Integer 'on supports index
        Dim temp_EL_top_index() As Integer 'on support Index

        Dim Nmax_Sup As Integer
        Dim temp_vN_sa As Integer
        Dim temp As Integer

        Dim index_geometry() As Integer
        Dim Index_T_m_temp(,) As Double
        Dim TempString As String

        'Single Support Elevation Case

        Dim t_N_sa As Integer


        ' t_N_sa holds the last used index of the paired arrays, so -1 means no qualifying support
        ' has been found yet.
        t_N_sa = -1
        For j = 0 To MySP.GetUpperBound(0)
            If MySP(j).IsActive(MyN) = True Then
                If MySP(j).WallIndex = Windex Or MySP(j).WallIndexEnd = Windex Then
                    ' Only supports strictly above the excavation elevation of this stage take
                    ' part, so a support at or below the base gets no share.
                    If MySP(j).Z > MyW.EL(MyW.iExc(MyN)) Then
                        t_N_sa = t_N_sa + 1
                        ReDim Preserve EL_top_index(t_N_sa)
                        ReDim Preserve EL_Sup_Index(t_N_sa)
                        ' EL_top_index holds the wall node for each support elevation, and
                        ' EL_Sup_Index keeps that support's position in MySP at the same array
                        ' index.
                        EL_top_index(t_N_sa) = Find_iAtEL(MyW, MySP(j).Z)
                        A_TOP = MyW.EL(EL_top_index(t_N_sa))
                        EL_Sup_Index(t_N_sa) = j
                        TempString = TempString & CStr(j) & " ," & CStr(EL_top_index(t_N_sa)) & vbCrLf
                    End If
                End If
            End If
        Next j

        ' The node list is copied so the duplicate removal below leaves EL_top_index intact.
        ' Supports per node are counted later by comparing against the original list.
        ReDim temp_EL_top_index(t_N_sa)
        For i = 0 To t_N_sa
            temp_EL_top_index(i) = EL_top_index(i)
        Next i

' Removes repeated node indices, restarting the scan after each removal. For example, [5, 8, 5]
' becomes [5, 8].
test_elevation:
        msize = temp_EL_top_index.GetUpperBound(0)
        For i = 0 To msize - 1
            For j = i + 1 To msize
                If temp_EL_top_index(i) = temp_EL_top_index(j) Then
                    For k = j To msize - 1
                        temp_EL_top_index(k) = temp_EL_top_index(k + 1)
                    Next k
                    ReDim Preserve temp_EL_top_index(msize - 1)
                    GoTo test_elevation
                End If
            Next j
        Next i

        Dim N_SP_tc() As Integer
        'Max supports per wall occurence
        msize = temp_EL_top_index.GetUpperBound(0)
        ' Each N_SP_tc entry counts the supports at a unique node minus one. It starts at -1, so a
        ' node with two supports ends at 1.
        ReDim N_SP_tc(msize)

        For i = 0 To msize
            N_SP_tc(i) = -1
        Next i


        ' SharedNodes is true only when duplicate removal dropped entries, meaning at least two
        ' supports sit on the same node.
        Dim SharedNodes As Boolean = msize < t_N_sa
        If SharedNodes Then
            For i = 0 To msize
                For j = 0 To t_N_sa
                    If temp_EL_top_index(i) = EL_top_index(j) Then
                        N_SP_tc(i) = N_SP_tc(i) + 1
                    End If
                Next j
            Next i

            Dim kmax As Integer
            kmax = 0
            For i = 0 To msize
                If N_SP_tc(i) > kmax Then kmax = N_SP_tc(i)
            Next i

            'Set number of sup.s
            ReDim Index_T_m_temp(msize, kmax)

            'init
            For i = 0 To msize
                k = 0
                For j = 0 To t_N_sa
                    If temp_EL_top_index(i) = EL_top_index(j) Then
                        ' Row i of Index_T_m_temp lists the MySP indices of every support at
                        ' unique node i. For example, supports 2 and 6 at one node fill (i,0)=2
                        ' and (i,1)=6.
                        Index_T_m_temp(i, k) = EL_Sup_Index(j)
                        k = k + 1
                    End If
                Next j
            Next i

            ' The paired arrays are collapsed to one entry per node, and the first support found
            ' there represents the node in the distribution below.
            ReDim EL_top_index(msize)
            ReDim EL_Sup_Index(msize)
            For i = 0 To msize
                EL_top_index(i) = temp_EL_top_index(i)
                EL_Sup_Index(i) = CInt(Index_T_m_temp(i, 0))
            Next i
            t_N_sa = msize


        End If 'number of suports equal from geometry
        'Sort array with temp_EL_top_index
        For i = 0 To t_N_sa
            ' This exchange sort orders the pairs by ascending node index and swaps support
            ' indices in step, so entry 0 is the support nearest node 0.
            For j = i To t_N_sa
                If EL_top_index(i) > EL_top_index(j) Then
                    temp = EL_top_index(i)
                    temp_vN_sa = EL_Sup_Index(i)
                    EL_top_index(i) = EL_top_index(j)
                    EL_Sup_Index(i) = EL_Sup_Index(j)
                    EL_top_index(j) = temp
                    EL_Sup_Index(j) = temp_vN_sa
                End If
            Next j
        Next i

        ' index_geometry holds t_N_sa+2 band boundaries. Support i takes nodes from
        ' index_geometry(i) up to, but not including, index_geometry(i+1).
        ReDim index_geometry(t_N_sa + 1)
        index_geometry(0) = 0
        For i = 0 To t_N_sa - 1
            ' The Double midpoint is stored into an Integer with banker's rounding. Nodes 4 and 9
            ' give 6.5, stored as 6; nodes 3 and 8 give 5.5, stored as 6.
            index_geometry(i + 1) = (EL_top_index(i) + EL_top_index(i + 1)) / 2
            EchoString = EchoString & MySpaceS & "* support " & CStr(i) & " tributary elevations and area taken from El.top= " & CStr(Math.Round(MyW.EL(index_geometry(i)), 3)) & " to El.bot= " & Math.Round(MyW.EL(index_geometry(i + 1)), 3) & vbCrLf
        Next i

        ' The lowest band ends halfway between the lowest support node and the excavation node.
        index_geometry(t_N_sa + 1) = (EL_top_index(t_N_sa) + MyW.iExc(MyN)) / 2

        ' The lowest support's band is echoed here only when there is more than one support; the
        ' loop above already covered the others.
        If t_N_sa > 0 Then
            i = t_N_sa
            EchoString = EchoString & MySpaceS & "* support " & CStr(i) & " tributary elevations and area taken from El.top= " & CStr(Math.Round(MyW.EL(index_geometry(i)), 3)) & " to El.bot= " & Math.Round(MyW.EL(index_geometry(i + 1)), 3) & vbCrLf
        End If

        EchoString = EchoString & MySpaceS & "* For load below lowest support to excavation base El.top= " & CStr(Math.Round(MyW.EL(index_geometry(t_N_sa + 1)), 3)) & " to El.excavation = " & CStr(Math.Round(MyW.EL(MyW.iExc(MyN)), 3)) & vbCrLf

        For i = 0 To t_N_sa + 1
            Temp_Q = MyW.EL(index_geometry(i))
        Next i

        Dim temp_Qtotal() As Double
        ReDim temp_Qtotal(t_N_sa)

        For i = 0 To t_N_sa
            jsup_start = index_geometry(i)
            jsup_end = index_geometry(i + 1) - 1

            For j = jsup_start To jsup_end
                If DR_Side = -1 Then
                    ' Trapezoid rule over segment j to j+1: half the elevation drop times the sum
                    ' of the two end pressures. For a drop of 1 with end sums of 20 and 30, the
                    ' result is 0.5*1*50 = 25.
                    Temp_Q = 0.5 * (MyW.EL(j) - MyW.EL(j + 1)) * (MyW.EQI(j + 1, MyN) + MyW.EQJ(j, MyN) + MyW.SpLJ(j).R(MyN) + MyW.WpresL(j, MyN) - MyW.WpresR(j, MyN) + MyW.QpresJ(j, MyN) * (0 - DR_Side) + MyW.SpLI(j + 1).R(MyN) + MyW.WpresL(j + 1, MyN) - MyW.WpresR(j + 1, MyN) + MyW.QpresI(j + 1, MyN) * (0 - DR_Side))
                End If
                If DR_Side = 1 Then
                    Temp_Q = 0.5 * (MyW.EL(j) - MyW.EL(j + 1)) * (MyW.EQI(j + 1, MyN) + MyW.EQJ(j, MyN) + MyW.SpRJ(j).R(MyN) + MyW.WpresR(j, MyN) - MyW.WpresL(j, MyN) + MyW.QpresJ(j, MyN) * (0 - DR_Side) + MyW.SpRI(j + 1).R(MyN) + MyW.WpresR(j + 1, MyN) - MyW.WpresL(j + 1, MyN) + MyW.QpresI(j + 1, MyN) * (0 - DR_Side))
                End If
                temp_Qtotal(i) += Temp_Q
            Next j
        Next i

        ' Q_Below starts with the pressure integrated from the lowest support's upper band
        ' boundary down to that support's node, using the same trapezoid terms as above.
        For j = index_geometry(t_N_sa) To EL_top_index(t_N_sa) - 1 'EL_top excluded
            If DR_Side = -1 Then
                Temp_Q = 0.5 * (MyW.EL(j) - MyW.EL(j + 1)) * (MyW.EQI(j + 1, MyN) + MyW.EQJ(j, MyN) + MyW.SpLJ(j).R(MyN) + MyW.WpresL(j, MyN) - MyW.WpresR(j, MyN) + MyW.QpresJ(j, MyN) * (0 - DR_Side) + MyW.SpLI(j + 1).R(MyN) + MyW.WpresL(j + 1, MyN) - MyW.WpresR(j + 1, MyN) + MyW.QpresI(j + 1, MyN) * (0 - DR_Side))
            End If
            If DR_Side = 1 Then
                Temp_Q = 0.5 * (MyW.EL(j) - MyW.EL(j + 1)) * (MyW.EQI(j + 1, MyN) + MyW.EQJ(j, MyN) + MyW.SpRJ(j).R(MyN) + MyW.WpresR(j, MyN) - MyW.WpresL(j, MyN) + MyW.QpresJ(j, MyN) * (0 - DR_Side) + MyW.SpRI(j + 1).R(MyN) + MyW.WpresR(j + 1, MyN) - MyW.WpresL(j + 1, MyN) + MyW.QpresI(j + 1, MyN) * (0 - DR_Side))
            End If
            Q_Below += Temp_Q

        Next j

        ' If MyL is Nothing or any call inside throws, the Catch stops adding line loads without a
        ' message, and the totals keep whatever was added so far.
        Try
            Nmax_Sup = MyL.GetUpperBound(0)
            For i = 0 To t_N_sa
                For j = 0 To Nmax_Sup
                    If MyL(j).IsActive(MyN) = True And MyL(j).IsOnWall Then
                        If MyL(j).WallIndex = Windex Then
                            ' Strict inequalities leave out loads lying exactly on a band
                            ' boundary; those are handled in the second pass.
                            If MyL(j).Z(MyN) < MyW.EL(index_geometry(i)) And MyL(j).Z(MyN) > MyW.EL(index_geometry(i + 1)) Then
                                Dim tempFQ1 As Double = LoadFactor_LineLoad(MyN, MyL(j), j, DS, MyST, TempUserCode, SoilCase1, EchoString, DR_Side, UseStandardFactorB, StandardFactor, MySpaceS)
                                temp_Qtotal(i) += MyL(j).Px(MyN) * (0 - DR_Side) * tempFQ1
                            End If
                        End If
                    End If
                Next j
            Next i


            'Second Part after Adding Loads To first and last Support


            'Determe load step-by-step

            For i = 0 To t_N_sa
                For j = 0 To Nmax_Sup
                    If MyL(j).IsActive(MyN) = True And MyL(j).IsOnWall Then
                        If MyL(j).WallIndex = Windex Then
                            'check first support EL_Top
                            If i = 0 Then
                                ' A load at the top boundary, node 0's elevation, goes entirely to
                                ' the first support.
                                If MyL(j).Z(MyN) = MyW.EL(index_geometry(0)) Then
                                    Dim tempFQ1 As Double = LoadFactor_LineLoad(MyN, MyL(j), j, DS, MyST, TempUserCode, SoilCase1, EchoString, DR_Side, UseStandardFactorB, StandardFactor, MySpaceS)
                                    temp_Qtotal(i) += (0 - DR_Side) * MyL(j).Px(MyN) * tempFQ1
                                End If
                            End If
                            'check intermediate supports
                            If index_geometry(i) > 0 And i < t_N_sa Then 'intermediate support check if supports is active else halp load of support EL_Top
                                ' A load exactly on an interior boundary is split equally between
                                ' the supports above and below it. Since index_geometry(0) is 0,
                                ' this split only applies from the second support down.
                                If MyL(j).Z(MyN) = MyW.EL(index_geometry(i)) Then
                                    Dim tempFQ1 As Double = LoadFactor_LineLoad(MyN, MyL(j), j, DS, MyST, TempUserCode, SoilCase1, EchoString, DR_Side, UseStandardFactorB, StandardFactor, MySpaceS)
                                    temp_Qtotal(i) += (0 - DR_Side) * MyL(j).Px(MyN) / 2 * tempFQ1
                                    temp_Qtotal(i - 1) += (0 - DR_Side) * MyL(j).Px(MyN) / 2 * tempFQ1
                                End If
                            End If
                            'check last support
                            If index_geometry(i) > 0 And i = t_N_sa Then
                                ' This branch does the same half-and-half split for the boundary
                                ' above the lowest support.
                                If MyL(j).Z(MyN) = MyW.EL(index_geometry(i)) Then
                                    Dim tempFQ1 As Double = LoadFactor_LineLoad(MyN, MyL(j), j, DS, MyST, TempUserCode, SoilCase1, EchoString, DR_Side, UseStandardFactorB, StandardFactor, MySpaceS)
                                    temp_Qtotal(i) += (0 - DR_Side) * MyL(j).Px(MyN) / 2 * tempFQ1
                                    temp_Qtotal(i - 1) += (0 - DR_Side) * MyL(j).Px(MyN) / 2 * tempFQ1
                                End If
                            End If
                        End If
                    End If
                Next j
            Next i

        Catch ex As Exception

        End Try


        Try
            'Do not check supports
            Nmax_Sup = MyL.GetUpperBound(0)
            For j = 0 To Nmax_Sup
                If MyL(j).IsActive(MyN) = True And MyL(j).IsOnWall Then
                    ' Loads above the lowest support's upper boundary are also added to Q_Below,
                    ' provided MyW.L is at least the lowest support elevation.
                    If MyL(j).WallIndex = Windex Then
                        'Load below the support for wall lines
                        If MyL(j).Z(MyN) < MyW.EL(index_geometry(t_N_sa)) And MyW.L >= MyW.EL(EL_top_index(t_N_sa)) Then
                            Dim tempFQ1 As Double = LoadFactor_LineLoad(MyN, MyL(j), j, DS, MyST, TempUserCode, SoilCase1, EchoString, DR_Side, UseStandardFactorB, StandardFactor, MySpaceS)
                            Q_Below += MyL(j).Px(MyN) * (0 - DR_Side) * tempFQ1
                        End If
                    End If
                End If
            Next j


        Catch ex As Exception

        End Try


        For i = 0 To t_N_sa
            ' MyW.S scales every band total and Q_Below, and the same value is passed on to
            ' Place_SupportReaction.
            temp_Qtotal(i) *= MyW.S
        Next i
        Dim A_BOT As Double
        Dim Temp_Q1 As Double
        Q_Below *= MyW.S
        'store supports reaction
        For i = 0 To t_N_sa
            If DR_Side <> 0 Then
                ' For DR_Side 1, a total of 25 becomes -25; for DR_Side -1, it stays 25.
                temp_Qtotal(i) = -temp_Qtotal(i) * DR_Side
            End If
            ' Each reaction goes to the representative support in EL_Sup_Index, whose position
            ' matches the sorted band order.
            Place_SupportReaction(MyN, MySP(EL_Sup_Index(i)), MyW.S, temp_Qtotal(i), DR_Side, Windex)
        Next i

        'Distribute vector: from Q_total() to Q_total_sp()

        'check if activate support to each row of the wall
        If SharedNodes Then
            ' For shared nodes, k finds the unsorted row matching sorted node i, so the row's
            ' supports can be looked up.
            For i = 0 To msize
                A_TOP = MyW.EL(EL_top_index(i))

                For k = 0 To msize
                    If temp_EL_top_index(k) = EL_top_index(i) Then
                        For j = 0 To N_SP_tc(k)
                            ' Each support on a shared node receives an equal share; for example,
                            ' 90 over three supports gives 30 each.
                            Temp_Q1 = temp_Qtotal(i) / (N_SP_tc(k) + 1)
                            ' Index_T_m_temp holds Doubles and is used as an index into MySP
                            ' through the implicit conversion allowed by Option Strict Off.
                            Place_SupportReaction(MyN, MySP(Index_T_m_temp(k, j)), MyW.S, Temp_Q1, DR_Side, Windex)
                        Next j
                    End If
                Next k
            Next i
        End If



        Try
            If MyST.Use_FS_PAS = True Then
                ' Only the non-zero test uses Q_Below; the toe calculation works from Q_temp
                ' instead.
                If Q_Below <> 0.0# Then
                    Dim Q_temp() As Double
                    ' Q_temp has one slot per node from 0 to MyW.Nd and is filled by
                    ' Place_LineLoadQ starting from the lowest support elevation A_BOT.
                    ReDim Q_temp(MyW.Nd)

                    A_BOT = MyW.EL(EL_top_index(t_N_sa)) 'we must place the F from the lower support that is active 

                    Place_LineLoadQ(MyN, Q_temp, MyW, MyST, MyGWT, MyB, A_BOT, DR_Side, Windex, DS, TempUserCode, SoilCase1, UseStandardFactorB, StandardFactor, EchoString, MySpaceS)
                    EchoString = EchoString & MySpaceS & "* Load on subgrade below the lowest support Farea.bottom= " & CStr(Math.Round(Q_Below, 3)) & vbCrLf
                    ' A_TOP holds its last assignment. That is the elevation of the last unique
                    ' node when SharedNodes is true, otherwise the node of the last qualifying
                    ' support in MySP order.
                    MyST.ToeFSpas = FS_Toe_MULTI_PAS_DISTRIBUTED(MyN, MyW, MyST, DR_Side, EL_top_index(t_N_sa), Q_temp, A_TOP, index_geometry(t_N_sa + 1), A_BOT, TempUserCode.S(SoilCase1).F_WaterDR, TempUserCode.S(SoilCase1).F_WaterRES, MyST.UseNetWaterForceMethod, MyST.ToeFSpas_Fdr, MyST.ToeFSpas_Fres, EchoString, MySpaceS)
                    ' A negative factor is stored as its absolute value; otherwise the required
                    ' toe is raised to at least the lowest support elevation.
                    If MyST.ToeFSpas < 0 Then
                        MyST.ToeFSpas = System.Math.Abs(MyST.ToeFSpas)
                    Else
                        MyST.ReqToe = Math.Max(MyST.ReqToe, A_BOT)
                    End If
                End If
            End If
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Collects the indices of supports active in stage MyN whose start or end wall index matches
    ''' Windex. Unlike Multi_DistributeF, it applies no elevation filter.
    ''' </summary>
    Public Function GetActiveSupportsOnWall(ByRef Windex As Integer, ByRef MyN As Integer, ByRef MySP() As Support, ByRef N_SP() As Integer) As Integer
        Dim j As Integer
        Dim t_N_sa As Integer
        t_N_sa = -1
        Try
            For j = 0 To MySP.GetUpperBound(0)
                If MySP(j).IsActive(MyN) Then
                    If MySP(j).WallIndex = Windex Or MySP(j).WallIndexEnd = Windex Then
                        t_N_sa = t_N_sa + 1
                        ReDim Preserve N_SP(t_N_sa)
                        N_SP(t_N_sa) = j
                    End If
                End If
            Next j

        Catch ex As Exception

        End Try
        ' The function returns the last filled index of N_SP, which is the count minus one, or -1
        ' when none match; in that case N_SP is left as the caller passed it.
        Return t_N_sa
    End Function

End Module
