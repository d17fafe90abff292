' Builds envelopes of moment, the two shear arrays and displacement across the walls of a design
' section, then writes them and the minimum factors of safety back to a wall and its stages. It
' also scales spring and water loads by factors of safety, decides which side of the wall drives,
' and tests whether sloping ground calls for the sloping passive or active wedge solvers. Envelope
' arrays are laid out [stage, elevation] while wall arrays are [node, stage], so every transfer
' swaps the indices. The accumulator arrays are passed ByRef, so repeated calls to
' Calculate_CompositeWallEnvelopes keep merging into them. When EL holds no values they are
' created first. CopyBackToWallB hands the merged result to Copy_Results_ToStageFS and then
' Copy_Results_ToWall.
Option Strict Off
Option Explicit On

Imports System.Math
Imports Microsoft.Office.Interop.Word
Imports System.Drawing.Printing

Partial Module ModMain

    ''' <summary>
    ''' Merges one wall's per-stage results into the running envelope. At each envelope elevation it
    ''' interpolates the wall's M, VI, VJ and dx for each stage and keeps whichever value has the
    ''' larger magnitude, with its sign. The factor-of-safety arrays keep the per-stage minimum.
    ''' Wall nodes above or below the envelope's current elevation range are appended as new
    ''' elevations, and the elevations are then resorted from highest to lowest.
    ''' </summary>
    Public Sub Calculate_CompositeWallEnvelopes(ByRef MyW As Wall, ByRef M(,) As Double, ByRef VI(,) As Double, ByRef VJ(,) As Double, ByRef EL() As Double, ByRef Dx(,) As Double, CopyBackToWallB As Boolean, ByRef FS_ROT1() As Double, ByRef FS_PAS1() As Double, ByRef FS_EMBED1() As Double, ByRef FS_BAS1() As Double, ByRef ST() As Stage, ByRef DS As MOD_DesignSections.DesignSection, ByRef Windex As Integer)

        Dim i, N2, jx, UW, uEL As Integer
        ' UW is the last stage index, taken from the length of the first left spring's IsActive
        ' array; N2 is the wall's last node index.
        UW = MyW.SpLI(0).IsActive.GetUpperBound(0)
        N2 = MyW.EL.GetUpperBound(0)


        Dim bf() As Double
        Dim sum As Double
        Dim valExists As Boolean
        Dim uM() As Double
        Dim uVi() As Double
        Dim uVj() As Double
        Dim udx() As Double
        Dim Amax, Amin As Double
        Dim CL_M, CL_VI, CL_VJ, CL_Dx As Double
        Dim AddEL As Boolean

        Dim Index As Integer
        Dim Nt As Integer
        Dim uo() As Double
        Dim ui() As Double
        Dim UI6() As Double
        Dim UI7() As Double

        Try
            ' A Nothing EL makes GetUpperBound throw, and an empty EL is rejected explicitly; both
            ' routes reach the Catch, which creates the accumulators sized from this wall.
            uEL = EL.GetUpperBound(0) 'check to make sure EL has been populated
            If uEL < 0 Then Throw New System.Exception
        Catch Avoid_Exc As System.Exception
            'EL not previously populated
            ReDim M(UW, N2), VI(UW, N2), EL(N2), VJ(UW, N2), Dx(UW, N2)
            'set factors of safety to active values, since no excavation exists
            ReDim FS_EMBED1(UW), FS_PAS1(UW), FS_ROT1(UW), FS_BAS1(UW)
            ' 1000 is the starting value, so the per-stage Min below replaces it with any enabled
            ' stage factor smaller than 1000.
            For i = 0 To UW
                FS_EMBED1(i) = 1000
                FS_ROT1(i) = 1000
                FS_PAS1(i) = 1000
                FS_BAS1(i) = 1000
            Next i
            'Set EL's
            For i = 0 To N2
                ' The first envelope elevations are this wall's own nodes.
                EL(i) = MyW.EL(i)
            Next i
        End Try


        ' bf holds this wall's node elevations; uM, uVi, uVj and udx are reused for one stage
        ' column at a time.
        ReDim uVi(N2), uVj(N2), uM(N2), udx(N2), bf(N2)
        Index = 0
        For i = 0 To bf.GetUpperBound(0)
            bf(i) = MyW.EL(i)
        Next i


        ' These hold the range of envelope elevations that existed before this merge; it later
        ' decides which wall nodes fall outside and must be appended. Example: EL of 12, 5 and -3
        ' gives Amax 12 and Amin -3.
        Amin = 1.0E+100
        Amax = -1.0E+100

        For jx = 0 To uEL
            Amin = Min(Amin, EL(jx))
            Amax = Max(Amax, EL(jx))
        Next jx


        ' Nt is the envelope's last stage index; only stages present in both the envelope and this
        ' wall (up to Min(UW, Nt)) are merged.
        Nt = M.GetUpperBound(0)


        For jx = 0 To Min(UW, Nt)
            'check to see if Embed FS on each stage is less than current FS and use embed FS if less

            If ST(jx).Use_FS_Embed Then FS_EMBED1(jx) = Min(FS_EMBED1(jx), ST(jx).ToeFSembed)
            If ST(jx).Use_FS_PAS Then FS_PAS1(jx) = Min(FS_PAS1(jx), ST(jx).ToeFSpas)
            If ST(jx).Use_FS_ROT Then FS_ROT1(jx) = Min(FS_ROT1(jx), ST(jx).ToeFSrot)
            ' The basal factor counts only when basal calculation is requested and a result
            ' exists.
            If ST(jx).Calculate_BasalFS And ST(jx).FS_BasalIsCalculated Then FS_BAS1(jx) = Min(FS_BAS1(jx), ST(jx).FS_BasalStability)

            ' Copies this stage's column out of the wall's [node, stage] layout into 1-D arrays
            ' for the interpolation helpers.
            For i = 0 To bf.GetUpperBound(0)
                uM(i) = MyW.M(i, jx)
                uVi(i) = MyW.VI(i, jx)
                uVj(i) = MyW.VJ(i, jx)
                udx(i) = MyW.dx(i, jx)
            Next i
            ' A stage that uses springs but has no spring solution adds no forces; its factors of
            ' safety have already been merged above.
            If ST(jx).SpringIsCalculated = False And ST(jx).UseSprings = True Then Continue For
            ' Index is reset for each stage and passed to Find_VALatX. Afterward bf(Index) and
            ' bf(Index + 1) are used as the bracket for the linear interpolation of shears and
            ' displacement.
            Index = 0
            For i = 0 To EL.GetUpperBound(0)

                valExists = Find_VALatX(bf, uM, EL(i), sum, Index)
                If valExists Then
                    ' Keeps the value with the larger magnitude and its sign. With a stored -40, a
                    ' new 30 leaves -40 and a new -55 replaces it. On a tie the stored value
                    ' stays.
                    If Abs(sum) > Abs(M(jx, i)) Then M(jx, i) = sum
                    sum = Find_VALinBetweenX(EL(i), bf(Index), uVi(Index), bf(Index + 1), uVi(Index + 1))
                    If Abs(sum) > Abs(VI(jx, i)) Then VI(jx, i) = sum
                    sum = Find_VALinBetweenX(EL(i), bf(Index), uVj(Index), bf(Index + 1), uVj(Index + 1))
                    If Abs(sum) > Abs(VJ(jx, i)) Then VJ(jx, i) = sum
                    sum = Find_VALinBetweenX(EL(i), bf(Index), udx(Index), bf(Index + 1), udx(Index + 1))
                    If Abs(sum) > Abs(Dx(jx, i)) Then Dx(jx, i) = sum
                End If
            Next i
        Next jx


        'See if any different stages need to be added...
        AddEL = False
        ' Wall nodes strictly above Amax or below Amin become new elevations; nodes inside the
        ' range are already covered by interpolation.
        For jx = 0 To bf.GetUpperBound(0)
            If bf(jx) > Amax Or bf(jx) < Amin Then
                uEL = uEL + 1
                'add the EL
                'add each force for this stage
                'M(0,0) means ith Stage, 0th EL
                AddEL = True
                ' ReDim Preserve can change only the last dimension of a multidimensional array.
                ' Because of this the envelope is laid out [stage, elevation]: elevations can grow
                ' while the stage count Nt stays fixed.
                ReDim Preserve EL(uEL), M(Nt, uEL), VI(Nt, uEL), VJ(Nt, uEL), Dx(Nt, uEL)
                EL(uEL) = bf(jx)
                ' New elevations take this wall's node values directly; stages beyond Min(UW, Nt)
                ' stay zero at those elevations.
                For Index = 0 To Min(UW, Nt)
                    M(Index, uEL) = MyW.M(jx, Index)
                    VI(Index, uEL) = MyW.VI(jx, Index)
                    VJ(Index, uEL) = MyW.VJ(jx, Index)
                    Dx(Index, uEL) = MyW.dx(jx, Index)
                Next Index
            End If
        Next jx

        If AddEL Then
            ' An exchange sort puts the elevations in descending order, and every stage's values
            ' move with their elevation. Example: EL of 10, 5, 12 becomes 12, 10, 5.
            For Index = 0 To EL.GetUpperBound(0) - 1
                For jx = Index + 1 To EL.GetUpperBound(0)
                    If EL(Index) < EL(jx) Then
                        SwapValues(EL(Index), EL(jx))
                        For i = 0 To M.GetUpperBound(0)
                            SwapValues(M(i, Index), M(i, jx))
                            SwapValues(VI(i, Index), VI(i, jx))
                            SwapValues(VJ(i, Index), VJ(i, jx))
                            SwapValues(Dx(i, Index), Dx(i, jx))
                        Next i
                    End If
                Next jx
            Next Index

        End If


        ' Factors go to the stages first; then the envelope replaces the wall's node layout and
        ' result arrays, with LimitNumberOfStages1 True and KeepNodesSame False.
        If CopyBackToWallB Then
            Copy_Results_ToStageFS(ST, FS_BAS1, FS_EMBED1, FS_ROT1, FS_PAS1)
            Copy_Results_ToWall(MyW, M, EL, VI, VJ, Dx, True, ST, False, DS, Windex)
        End If
    End Sub


    ''' <summary>
    ''' Writes an envelope held as [stage, elevation] into the wall's [node, stage] arrays. With
    ''' KeepNodesSame False, the wall's nodes become the envelope elevations one for one. With True,
    ''' the wall keeps its node count, its nodes are respaced evenly between the first and last
    ''' envelope elevations, and each stage is interpolated onto them.
    ''' </summary>
    Public Sub Copy_Results_ToWall(ByRef MyW As Wall, ByRef Mtemp(,) As Double, ByRef Eltemp() As Double, ByRef VItemp(,) As Double, ByRef VJtemp(,) As Double, ByRef dxtemp(,) As Double, LimitNumberOfStages1 As Boolean, ByRef ST() As Stage, KeepNodesSame As Boolean, ByRef DS As MOD_DesignSections.DesignSection, ByRef Windex As Integer)

        'Copy Mtemp, VIttemp, VJtemp, Eltemp back to MyW.  This writes back the Envelope Matrix.
        'all positive values are written to M(MAX), and all negative values are written to M(MIN)

        'M.GetUpperBound(0) = # Elevations  (represents number of springs to place onto wall at each elevataion, for example Loose=1, Concrete =2 Rock =4 etc.)
        'M.GetUpperBound(1) = # stages
        Dim Nstages, N2, i, Index As Integer
        ' rr receives each interpolated value.
        Dim rr As Double

        Dim SpData As Boolean
        Dim ii As Integer = 0

        Dim SP0 As Double = 0.0#

        ' Nstages is the last stage index written. With LimitNumberOfStages1 it is capped at the
        ' wall's existing last stage index, so envelope stages beyond it are dropped.
        Nstages = Mtemp.GetUpperBound(0)
        If LimitNumberOfStages1 Then Nstages = Min(MyW.M.GetUpperBound(1), Nstages)

        N2 = Eltemp.GetUpperBound(0)

        If KeepNodesSame = False Then
            'Need to expand wall and maintain stage count
            Dim L1, L2 As Double(,)
            ' The node count is set to the envelope's elevation count before the wall is
            ' redimensioned.
            MyW.Nd = N2

            ' MultL and MultR are copied out before RedimensionWallParameters and copied back
            ' after it. The copy-back must follow that call for the saved values to be what the
            ' wall ends with.
            Array_Copy(MyW.MultL, L1, N2)
            Array_Copy(MyW.MultR, L2, N2)
            RedimensionWallParameters(MyW, Nstages, DS, False, -1, Windex)
            'Add the Soil Springs
            ReDim Preserve MyW.EL(N2)
            ' A plain ReDim clears these arrays, so every entry is refilled from the envelope
            ' below.
            ReDim MyW.M(N2, Nstages)
            ReDim MyW.VI(N2, Nstages)
            ReDim MyW.VJ(N2, Nstages)
            ReDim MyW.dx(N2, Nstages)

            Array_Copy(L1, MyW.MultL, N2)
            Array_Copy(L2, MyW.MultR, N2)

            ' A straight transpose: wall entry (i, Index) takes envelope entry (Index, i).
            For i = 0 To N2
                MyW.EL(i) = Eltemp(i)
                For Index = 0 To Nstages
                    MyW.M(i, Index) = Mtemp(Index, i)
                    MyW.VI(i, Index) = VItemp(Index, i)
                    MyW.VJ(i, Index) = VJtemp(Index, i)
                    MyW.dx(i, Index) = dxtemp(Index, i)
                Next
            Next

        Else 'keepnodessamesection
            'Simply copy back into Wall  MyW
            Dim L1, L2 As Double(,) 'multiplying factor (compressive strength or stress)
            Dim N3 As Integer
            ' N3 is the wall's existing last node index, which this branch does not change.
            N3 = MyW.Nd

            Array_Copy(MyW.MultL, L1, N3)
            Array_Copy(MyW.MultR, L2, N3)
            RedimensionWallParameters(MyW, Nstages, DS, False, -1, Windex)

            'populate EL from top of wall to bottom of wall
            ReDim Preserve MyW.EL(N3)
            ' Nodes are spaced evenly from the first to the last envelope elevation. Example:
            ' Eltemp(0) of 10, Eltemp(N2) of -20 and N3 of 3 give L0 of 30 and EL of 10, 0, -10,
            ' -20.
            Dim L0 As Double = Eltemp(0) - Eltemp(N2)
            For i = 0 To N3
                MyW.EL(i) = Eltemp(0) - L0 * i / N3
            Next

            Array_Copy(L1, MyW.MultL, N3)
            Array_Copy(L2, MyW.MultR, N3)

            ' Values here overwrite rather than envelope; nodes where Find_VALatX finds no value
            ' keep the zero left by this ReDim.
            ReDim MyW.M(N3, Nstages), MyW.VI(N3, Nstages), MyW.VJ(N3, Nstages), MyW.dx(N3, Nstages)
            Dim UM(N2), uDx(N2), uVi(N2), uVj(N2) As Double
            For i = 0 To Nstages
                For Index = 0 To N2
                    UM(Index) = Mtemp(i, Index)
                    uDx(Index) = dxtemp(i, Index)
                    uVi(Index) = VItemp(i, Index)
                    uVj(Index) = VJtemp(i, Index)
                Next Index
                ' ii restarts at 0 for each stage and carries the bracket from Find_VALatX into
                ' the three linear interpolations.
                ii = 0
                For Index = 0 To N3
                    SpData = Find_VALatX(Eltemp, UM, MyW.EL(Index), rr, ii)
                    If SpData Then
                        MyW.M(Index, i) = rr
                        rr = Find_VALinBetweenX(MyW.EL(Index), Eltemp(ii), uVi(ii), Eltemp(ii + 1), uVi(ii + 1))
                        MyW.VI(Index, i) = rr
                        rr = Find_VALinBetweenX(MyW.EL(Index), Eltemp(ii), uVj(ii), Eltemp(ii + 1), uVj(ii + 1))
                        MyW.VJ(Index, i) = rr
                        rr = Find_VALinBetweenX(MyW.EL(Index), Eltemp(ii), uDx(ii), Eltemp(ii + 1), uDx(ii + 1))
                        MyW.dx(Index, i) = rr
                    End If
                Next
                Try

                    ' Runs once per stage after that stage's values are written; any exception it
                    ' raises is discarded.
                    DS.WallElements(0).DeactivateBaseWallSTRaboveCurrentWallTop(i, MyW, DS.WallElements, Windex)
                Catch ex As Exception

                End Try

            Next
        End If
    End Sub


    ''' <summary>
    ''' Writes the merged minimum factors into the stages under the same flags that gated the merge,
    ''' so a stage with a check disabled keeps its own value. Only stages up to the smaller of ST's
    ''' and FS_EMBED's upper bounds are written.
    ''' </summary>
    Public Sub Copy_Results_ToStageFS(ByRef ST() As Stage, ByRef FS_BAS() As Double, ByRef FS_EMBED() As Double, ByRef FS_ROT() As Double, ByRef FS_PAS() As Double)
        'copy all minimum factors of safety calculated into Stage derived type
        Dim i As Integer

        i = ST.GetUpperBound(0)
        i = Math.Min(i, FS_EMBED.GetUpperBound(0))

        For j As Integer = 0 To i
            If ST(j).Use_FS_Embed Then ST(j).ToeFSembed = FS_EMBED(j)
            If ST(j).Use_FS_PAS Then ST(j).ToeFSpas = FS_PAS(j)
            If ST(j).Use_FS_ROT Then ST(j).ToeFSrot = FS_ROT(j)
            If ST(j).Calculate_BasalFS And ST(j).FS_BasalIsCalculated Then ST(j).FS_BasalStability = FS_BAS(j)
        Next j

    End Sub

    'RUN CONV  GOES THOUGH THIS ROUTINE
    Public Sub Conventional_ApplyActionToEarthPressures(ByRef MyW As Wall, ByRef MyN As Integer, ByRef DR_Side As Integer, ByRef FS_Drive As Double, ByRef FS_Resist As Double, ByRef FS_WAT_DR As Double, ByRef FS_WAT_RES As Double)


        'Right it Impacts the M and VI
        'Left it Impacts M and VJ since VJ has positive magnitude, rather than negative


        Dim j As Integer

        ' Factors default to 1, which leaves the loads unchanged when DR_Side is neither -1 nor 1.
        Dim ExcludeKa As Double = 1.0
        Dim ExcludeKp As Double = 1.0
        Dim Inc_KA As Double
        Dim Inc_KP As Double

        Inc_KP = 1.0
        Inc_KA = 1.0


        ' DR_Side -1 scales left springs by FS_Drive and right springs by FS_Resist, and left
        ' water by FS_WAT_DR and right water by FS_WAT_RES. DR_Side 1 swaps both pairs, so the
        ' driving side always takes the driving factors.
        Select Case DR_Side
            Case -1
                ExcludeKa = FS_Drive
                ExcludeKp = FS_Resist
                Inc_KA = FS_WAT_DR
                Inc_KP = FS_WAT_RES

            Case 1
                ExcludeKa = FS_Resist
                ExcludeKp = FS_Drive
                Inc_KA = FS_WAT_RES
                Inc_KP = FS_WAT_DR

        End Select

        Try
            ' Scaling is in place and for stage MyN only, so calling this twice for a stage
            ' applies the factors twice. The loop runs over SpLI's length. An exception stops it
            ' and is discarded, leaving the rows before it already scaled.
            For j = 0 To MyW.SpLI.GetUpperBound(0)
                MyW.SpLI(j).R(MyN) *= ExcludeKa
                MyW.SpLJ(j).R(MyN) *= ExcludeKa
                MyW.SpRI(j).R(MyN) *= ExcludeKp
                MyW.SpRJ(j).R(MyN) *= ExcludeKp

                'multiply water pressure magnitude currently on left wall and right wall
                MyW.WpresL(j, MyN) *= Inc_KA
                MyW.WpresR(j, MyN) *= Inc_KP

            Next j

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Decides whether the resisting-side ground slopes near the wall and, if so, runs
    ''' Calculate_PassiveP_Slope_Wall. The reach is Amult times res, the elevation drop from node
    ''' i_Exc1 to the wall's last node. Any surface point within that horizontal distance whose
    ''' elevation differs from the reference point Y5 makes passive a prospect. Example: res of 8
    ''' and Amult of 2 search 16 units out.
    ''' </summary>
    Public Sub Check_Slope_Passive_Solution(ByVal MyN As Integer, ByRef myW As Wall, ByRef GWT As GroundWater, ByVal Amult As Double, ByRef MyST As Stage, ByRef MySTF As Stage, ByVal R_Side As Integer, ByVal i_Exc1 As Integer, ByRef MyU As Integer, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, ByRef DS As DesignSection, ByRef UseCustomLineMode As Boolean)
        Dim X5, Y5, res As Double
        Dim i As Integer
        res = myW.EL(i_Exc1) - myW.EL(myW.Nd)
        Dim PassiveProspect As Boolean = False

        If R_Side = 1 Then
            ' Check Right Side
            Y5 = MyST.SurfaceR(0).Y
            ' A reference point at or below Top - L ends the check without calling the passive
            ' solver.
            If Y5 <= myW.Top - myW.L Then
                PassiveProspect = False
                GoTo Skip
            End If

            For i = 0 To MyST.SurfaceR.GetUpperBound(0)
                ' Distance is measured from the right face at X + W; points within the reach
                ' qualify, including any with a negative distance.
                X5 = MyST.SurfaceR(i).X - myW.X - myW.W
                If X5 <= Amult * res And MyST.SurfaceR(i).Y <> Y5 Then PassiveProspect = True
            Next i
        End If

        If R_Side = -1 Then
            'Check Left Side

            i = MyST.SurfaceL.GetUpperBound(0)
            ' On the left, the reference point is the last surface point and distance is measured
            ' back from X.
            Y5 = MyST.SurfaceL(i).Y
            If Y5 <= myW.Top - myW.L Then
                PassiveProspect = False
            Else
                For i = MyST.SurfaceL.GetUpperBound(0) To 0 Step -1
                    X5 = myW.X - MyST.SurfaceL(i).X
                    If X5 <= Amult * res And MyST.SurfaceL(i).Y <> Y5 Then PassiveProspect = True
                Next i
            End If
        End If
Skip:
        Dim EmptyP As Double()
        ' A zero-filled array of Nd + 1 entries is passed as the pressure argument, with
        ' Borings(1) as the boring.
        ReDim EmptyP(myW.Nd)
        If PassiveProspect Then Calculate_PassiveP_Slope_Wall(MyN, R_Side, myW, GWT, MyST, MySTF, Borings(1), False, EmptyP, MyU, MySoils,
                                                              tempUserCode, DS, MyST.UseWedgeOptimization, UseCustomLineMode)
    End Sub

    ''' <summary>
    ''' Tests whether the driving-side surface slopes so that Calculate_ActiveP_Slope_Wall should
    ''' run, calls it when so, and returns True only in that case. A line of slope 1/Amult (-1/Amult
    ''' on the left) is cast from the wall face at the last node's elevation and tested against each
    ''' surface segment with LinesIntersect.
    ''' </summary>
    Public Function Check_Slope_Active_Solution(ByVal MyN As Integer, ByRef myW As Wall, ByRef GWT As GroundWater, ByVal Amult As Double, ByRef MyST As Stage, ByRef MySTF As Stage, ByVal DR_Side As Integer, ByVal i_Exc1 As Integer, ByRef MyU As Integer, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, ByRef DS As DesignSection, ByRef TXT_Up As TextBox, ByRef UseCustomLineMode As Boolean)

        'Originally designed to test if sloping active failure block will yield greater active horizontal force than vertical failure block.
        Dim RES, X5, Y5 As Double
        RES = myW.EL(0) - myW.EL(i_Exc1)
        Dim ActiveProspect As Boolean = False
        Dim SSS As Integer
        Dim i, jx As Integer


        If DR_Side = 1 Then
            ' Check Right Side
            ' find where active failure wedge intersets ground surface. Make intersect above EL[0] and exc El[i_exc]


            Y5 = MyST.SurfaceR(0).Y

            SSS = MyST.SurfaceR.GetUpperBound(0)
            Dim X1, X2, Y1, Y2, M2, Xanchor, Yanchor As Double
            Dim xIntersect As Boolean = False
            Dim xIntersectX2, xIntersectY2 As Double
            Xanchor = (myW.X + myW.W) ' use for vertical active wedge test, does not account for sloping
            Yanchor = myW.EL(myW.Nd)
            ' Like the passive check, a reference point at or below Top - L returns False without
            ' solving.
            If Y5 <= myW.Top - myW.L Then
                ActiveProspect = False
                GoTo Skip
            End If

            ' An Amult of zero gives an infinite slope through Double division rather than an
            ' exception.
            M2 = 1 / Amult

            For i = 0 To SSS - 1
                X1 = MyST.SurfaceR(i).X
                X2 = MyST.SurfaceR(i + 1).X

                Y1 = MyST.SurfaceR(i).Y
                Y2 = MyST.SurfaceR(i + 1).Y
                xIntersect = LinesIntersect(Xanchor, Yanchor, M2, X1, Y1, X2, Y2, xIntersectX2, xIntersectY2)


                ' Only segments with an endpoint off the reference elevation Y5 count. On the
                ' right, such a segment also counts without an intersection if either endpoint
                ' lies within L of the anchor in X.
                If Y1 <> Y5 Or Y2 <> Y5 Then
                    If xIntersect Then
                        ActiveProspect = True
                    Else
                        If X1 <= Xanchor + myW.L Or X2 <= Xanchor + myW.L Then ActiveProspect = True
                    End If
                End If
            Next
            ' xIntersect here holds the result for the last segment only. When it is False, any
            ' segment whose ends differ in elevation makes the prospect True.
            If Not xIntersect Then
                For jx = 0 To SSS - 1
                    Y1 = MyST.SurfaceR(jx).Y
                    Y2 = MyST.SurfaceR(jx + 1).Y
                    If Y1 <> Y2 Then
                        ActiveProspect = True
                        GoTo Skip
                    End If
                Next jx
            End If

        End If

        If DR_Side = -1 Then
            'Check Left Side

            SSS = MyST.SurfaceL.GetUpperBound(0)
            Y5 = MyST.SurfaceL(SSS).Y
            If Y5 <= myW.Top - myW.L Then
                ActiveProspect = False
            Else


                Dim X1, X2, Y1, Y2, M2, Xanchor, Yanchor As Double
                Dim xIntersect As Boolean = False
                Dim xIntersectX2, xIntersectY2 As Double

                Xanchor = (myW.X) ' use this for vertical active wedge, not used in sloping
                Yanchor = myW.EL(myW.Nd)
                ' The left side has no X-distance rule, unlike the right side.
                M2 = -1 / Amult

                For i = 0 To SSS - 1
                    X1 = MyST.SurfaceL(i).X
                    X2 = MyST.SurfaceL(i + 1).X

                    Y1 = MyST.SurfaceL(i).Y
                    Y2 = MyST.SurfaceL(i + 1).Y
                    xIntersect = LinesIntersect(Xanchor, Yanchor, M2, X1, Y1, X2, Y2, xIntersectX2, xIntersectY2)

                    If Y1 <> Y5 Or Y2 <> Y5 Then
                        If xIntersect Then
                            ActiveProspect = True
                        End If
                    End If
                Next
                If Not xIntersect Then
                    For jx = 0 To SSS - 1
                        Y1 = MyST.SurfaceL(jx).Y
                        Y2 = MyST.SurfaceL(jx + 1).Y
                        If Y1 <> Y2 Then
                            ActiveProspect = True
                            ' Exit For reaches Skip just as the GoTo does on the right, because
                            ' nothing else follows in this block.
                            Exit For
                        End If
                    Next jx
                End If

            End If
        End If


Skip:
        Dim EmptyP As Double()
        ReDim EmptyP(myW.Nd)

        Dim res6 As Boolean = False

        If ActiveProspect Then
            Calculate_ActiveP_Slope_Wall(MyN, DR_Side, myW, GWT, MyST, MySTF, Borings(1), False, EmptyP, MyU, MySoils, tempUserCode, DS, MyST.UseWedgeOptimization, TXT_Up, UseCustomLineMode)
            res6 = True
        End If
        ' True means the sloping active solver ran for this stage.
        Return res6
    End Function


    ''' <summary>
    ''' Returns True when a sloping segment is found. It uses the same line-and-segment test as
    ''' Check_Slope_Active_Solution, but without the early exit for a low reference point and
    ''' without the later any-slope rule. Sides other than 1 and -1 return False.
    ''' </summary>
    Public Function CheckIsLevel(ByRef MyST As Stage, ByRef MyW As Wall, ByVal n_SIDE As Integer, ByVal Amult As Double, ByVal i_EXC1 As Integer) As Boolean
        Dim RES As Double = MyW.EL(0) - MyW.EL(i_EXC1)
        Dim SlopeFound As Boolean = False
        Dim X5, Y5 As Double
        Dim SSS, i As Integer
        Dim xIntersect As Boolean
        Dim M2, X1, X2, Xanchor, xIntersectX2, Y1, Y2, Yanchor, xIntersectY2 As Double

        If n_SIDE = 1 Then
            ' Check Right Side
            Y5 = MyST.SurfaceR(0).Y
            SSS = MyST.SurfaceR.GetUpperBound(0)
            Xanchor = MyW.X + MyW.W
            Yanchor = MyW.EL(MyW.Nd)
            M2 = 1 / Amult

            For i = 0 To SSS - 1
                X1 = MyST.SurfaceR(i).X
                X2 = MyST.SurfaceR(i + 1).X

                Y1 = MyST.SurfaceR(i).Y
                Y2 = MyST.SurfaceR(i + 1).Y
                xIntersect = LinesIntersect(Xanchor, Yanchor, M2, X1, Y1, X2, Y2, xIntersectX2, xIntersectY2)

                If Y1 <> Y5 Or Y2 <> Y5 Then
                    If xIntersect Then
                        SlopeFound = True
                    Else
                        If X1 <= Xanchor + MyW.L Or X2 <= Xanchor + MyW.L Then SlopeFound = True
                    End If
                End If
            Next i
        End If

        If n_SIDE = -1 Then
            'Check Left Side
            SSS = MyST.SurfaceL.GetUpperBound(0)
            Y5 = MyST.SurfaceL(SSS).Y
            Xanchor = MyW.X
            Yanchor = MyW.EL(MyW.Nd)
            M2 = -1 / Amult

            For i = 0 To SSS - 1
                X1 = MyST.SurfaceL(i).X
                X2 = MyST.SurfaceL(i + 1).X

                Y1 = MyST.SurfaceL(i).Y
                Y2 = MyST.SurfaceL(i + 1).Y
                xIntersect = LinesIntersect(Xanchor, Yanchor, M2, X1, Y1, X2, Y2, xIntersectX2, xIntersectY2)

                If Y1 <> Y5 Or Y2 <> Y5 Then
                    If xIntersect Then SlopeFound = True
                End If
            Next i
        End If

        Return SlopeFound
    End Function


    Public Function CheckSurfaceIsLevel(ByRef S() As Dpoint) As Boolean
        'returns True only when every point of the surface has the same elevation
        Dim IsLevel As Boolean = False
        ' Exit Try on the first change in elevation skips the True assignment. A surface of zero
        ' or one point counts as level. A Nothing array makes GetUpperBound throw; the exception
        ' is caught and the result is False.
        Try
            Dim U_S As Integer
            U_S = S.GetUpperBound(0)
            For i As Integer = 1 To U_S
                If S(i).Y <> S(i - 1).Y Then Exit Try
            Next
            IsLevel = True
        Catch ex As Exception

        End Try
        Return IsLevel
    End Function


    Public Function DrivingSide(ByVal MyN As Integer, ByRef MyW As Wall, ByRef myST As Stage, ByRef MySTF As Stage, ByRef GWT As GroundWater, ByRef MyB As Boring, ByRef MyU As Integer, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, ByRef DS As DesignSection, ByRef Windex As Integer, ByRef UseCustomLineMode As Boolean) As Integer
        'returns +1  if the right side of wall is the Driving Side, -1 if the left side is the driving side
        'Returns 0(zero) if the driving side cannot be defined
        Dim DS_Side As Integer = 0
        Dim i As Integer
        Dim NN As Integer

        i = myST.SurfaceL.GetUpperBound(0)
        Dim AVEL, AVER As Double

        Try
            ' A side from PARATIE_DrivingSide takes precedence; the rules below run only when it
            ' returns 0.
            DS_Side = PARATIE_DrivingSide(Windex, DS, DS_Side)
            If DS_Side = 0 Then

                ' Compares the left surface's last point with the right surface's first point, and
                ' the higher side drives. Example: left 5 and right 2 gives -1.
                If myST.SurfaceL(i).Y <> myST.SurfaceR(0).Y Then
                    If myST.SurfaceL(i).Y > myST.SurfaceR(0).Y Then
                        DS_Side = -1
                    Else
                        DS_Side = 1
                    End If

                ElseIf myST.SurfaceL(i).Y = myST.SurfaceR(0).Y Then
                    ' With those points level, GWT.Z higher than GWT.Zexc gives -1 and GWT.Zexc
                    ' higher gives 1, but only if that higher level is above WallBottomActive.
                    ' Otherwise, or when the two are equal, later stages are searched.
                    If GWT.Z(MyN) > GWT.Zexc(MyN) Then
                        If GWT.Z(MyN) > myST.WallBottomActive Then
                            DS_Side = -1
                        Else
                            GoTo SearchAhead
                        End If
                    ElseIf GWT.Z(MyN) < GWT.Zexc(MyN) Then
                        If GWT.Zexc(MyN) > myST.WallBottomActive Then
                            DS_Side = 1
                        Else
                            GoTo SearchAhead
                        End If
                    Else
SearchAhead:
                        ' Windex 0 searches DS.Stages and Windex 1 searches DS.StagesR. The first
                        ' later stage whose near points or average surface elevations differ
                        ' decides, with the higher side driving.
                        If Windex = 0 And MyN < DS.Stages.GetUpperBound(0) Then
                            For NN = MyN + 1 To DS.Stages.GetUpperBound(0)

                                i = DS.Stages(NN).SurfaceL.GetUpperBound(0)

                                If DS.Stages(NN).SurfaceL(i).Y > DS.Stages(NN).SurfaceR(0).Y Then
                                    DS_Side = -1
                                    GoTo skip1
                                ElseIf DS.Stages(NN).SurfaceL(i).Y < DS.Stages(NN).SurfaceR(0).Y Then
                                    DS_Side = 1
                                    GoTo skip1
                                Else
                                    AVEL = AverageStageSurfaceEL(DS.Stages(NN).SurfaceL)
                                    AVER = AverageStageSurfaceEL(DS.Stages(NN).SurfaceR)
                                    If AVEL > AVER Then
                                        DS_Side = -1
                                        GoTo skip1
                                    ElseIf AVEL < AVER Then
                                        DS_Side = 1
                                        GoTo skip1
                                    End If
                                End If
                            Next NN
                        ElseIf Windex = 1 And MyN < DS.Stages.GetUpperBound(0) Then
                            'need to check R surface Then would also check L but Windex changed in ModUserWalls
                            For NN = MyN + 1 To DS.StagesR.GetUpperBound(0)
                            i = DS.StagesR(NN).SurfaceL.GetUpperBound(0)
                            If DS.StagesR(NN).SurfaceL(i).Y > DS.StagesR(NN).SurfaceR(0).Y Then
                                DS_Side = -1
                                GoTo skip1
                            ElseIf DS.StagesR(NN).SurfaceL(i).Y < DS.StagesR(NN).SurfaceR(0).Y Then
                                DS_Side = 1
                                GoTo skip1
                            Else
                                AVEL = AverageStageSurfaceEL(DS.StagesR(NN).SurfaceL)
                                AVER = AverageStageSurfaceEL(DS.StagesR(NN).SurfaceR)
                                If AVEL > AVER Then
                                    DS_Side = -1
                                    GoTo skip1
                                ElseIf AVEL < AVER Then
                                    DS_Side = 1
                                    GoTo skip1
                                End If
                            End If
                            Next NN
                        Else
                            ' With no later stage to search, the current stage's average surface
                            ' elevations decide; equal averages leave 0.
                            DS_Side = 0
                            AVEL = AverageStageSurfaceEL(myST.SurfaceL)
                            AVER = AverageStageSurfaceEL(myST.SurfaceR)
                            If AVEL > AVER Then
                                DS_Side = -1
                                GoTo skip1
                            ElseIf AVEL < AVER Then
                                DS_Side = 1
                                GoTo skip1
                            End If
                        End If

                    End If
skip1:
                End If
            End If
        Catch ex As Exception
            ' Any exception falls back to comparing the current stage's near surface points,
            ' giving 0 when they are equal.
            If myST.SurfaceL(i).Y > myST.SurfaceR(0).Y Then
                DS_Side = -1
            ElseIf myST.SurfaceL(i).Y < myST.SurfaceR(0).Y Then
                DS_Side = 1
            Else
                DS_Side = 0
            End If

        End Try
        Return DS_Side
    End Function
    ''' <summary>
    ''' Returns the mean Y of the points. Example: 4, 6 and 8 give 6. An empty array gives 0/0,
    ''' which is NaN for Double, and NaN makes both average comparisons in DrivingSide False.
    ''' </summary>
    Public Function AverageStageSurfaceEL(ByRef S() As Dpoint) As Double
        ' Under On Error Resume Next, a Nothing array returns 0 instead of raising an exception.
        On Error Resume Next
        Dim SumStages As Double
        Dim U_S As Integer
        U_S = S.GetUpperBound(0)
        For i = 0 To U_S
            SumStages += S(i).Y
        Next
        SumStages /= 1 + U_S
        Return SumStages
    End Function

    Public Sub Drive_Ka(ByVal MyN As Integer, ByRef MyW As Wall, ByVal MySide As Integer)
        'Check the driving side... and multiply all passive springs by factor Ka

        'If Driving side (MySide=-1) then A=R if active is true (only true for the first stage).  Otherwise A=R * Ka where active is false.
        'If Driving side (MySide=-1) then ST(i).Kp=ST(i).Ka
        'If Resisting side (MySide=+1) then ST(i).Ka=ST(i).Kp

        'Multiply plan springs

        Dim X As Integer

        If MySide = -1 Then
            For X = 0 To MyW.Nd
                MyW.SpLI(X).R(MyN) = Abs(MyW.SpLI(X).Sa(MyN) * -MyW.SpLI(X).IsActive(MyN))
                MyW.SpLJ(X).R(MyN) = Abs(MyW.SpLJ(X).Sa(MyN) * -MyW.SpLJ(X).IsActive(MyN))
            Next X
            ' The J spring at the last node is then zeroed. Sides other than -1 and 1 leave all
            ' springs unchanged.
            MyW.SpLJ(MyW.Nd).R(MyN) = 0
        End If
        If MySide = 1 Then
            For X = 0 To MyW.Nd
                MyW.SpRI(X).R(MyN) = System.Math.Abs(MyW.SpRI(X).Sa(MyN) * -MyW.SpRI(X).IsActive(MyN))
                MyW.SpRJ(X).R(MyN) = System.Math.Abs(MyW.SpRJ(X).Sa(MyN) * -MyW.SpRJ(X).IsActive(MyN))
            Next X
            MyW.SpRJ(MyW.Nd).R(MyN) = 0
        End If

    End Sub


End Module
