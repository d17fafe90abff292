' Adjusts the spring pressures on a design section's wall nodes for one construction stage. It
' zeroes resisting pressures in a clay band near the top, caps pressures at a maximum, and runs
' the enabled driving and resisting pressure methods in a fixed order. It also handles two walls
' that step down one behind the other: SteppedWalls_ImpactFactor decides which wall is lower and
' how strongly the upper wall's resisting force reaches it, and CalculateImpactStresses
' recalculates that lower wall's stage. The SetImpactStresses_MyWToW2 overloads turn the factor
' into a triangular pressure that is either added to the lower wall or returned as its geometry.
' Pressures live in per-node spring arrays (SpLI, SpLJ, SpRI, SpRJ) indexed by node and then by
' stage number MyN, and FHWA_PER_SINGLE supplies a trapezoidal 0-to-1 profile factor.
Option Strict Off
Option Explicit On
Imports System.Math
Imports DEEPEX

Partial Module ModMain

    ''' <summary>
    ''' Zeroes resisting-side pressures at clay nodes in a band SP_ClaysM*Sact deep below the
    ''' top surface, only for WallType 0 with SP_ClaysIgnore set.
    ''' </summary>
    Public Sub Resist_ShMIN_Clays(MyN As Integer, ByRef MyW As Wall, DR_Side As Integer, ByRef ST As Stage, MyB As ModBorings.Boring, CheckAboveSubgrade As Boolean, ByRef MySoils() As Soil,
                               ByRef tempUserCode As MOD_SoilCodes.General_SoilCode, ByRef DS As MOD_DesignSections.DesignSection, ByRef UseCustomLineMode As Boolean)
        Dim i As Integer
        Dim ElAtTop As Double
        Dim mySOILtemp As Soil
        ' When custom layer lines are used, an equivalent boring is rebuilt first so the soil
        ' lookups below read layers at the right place: at the wall X for DR_Side -1 or 0, and at
        ' the first right-surface point otherwise.
        If UseCustomLineMode Then
            If DR_Side <= 0 Then
                DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, MyW.X, DS, MyB, MySoils)
            Else
                DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, ST.SurfaceR(0).X, DS, MyB, MySoils)
            End If
        End If
        Dim tempIsUNdrained As Boolean
        Dim CheckIsUNdrained As Boolean
        '20170106
        Dim tempsubgrade As Boolean
        Dim tempRemove_UND As Boolean
        Dim tempUseNC As Boolean
        Dim tempisRockBoundary As Boolean
        '20170106
        If DR_Side = -1 Then
            ' For DR_Side -1 the reference grade is the first point of the right surface and the
            ' right-side springs are cleared. For DR_Side 1 it is the last point of the left
            ' surface and the left-side springs are cleared. Any other DR_Side value changes
            ' nothing.
            ElAtTop = ST.SurfaceR(0).Y
            If MyW.WallType = 0 And MyW.SP_ClaysIgnore = True Then
                ' Nodes are counted from the size of SpLI for both sides, so the right-side arrays
                ' need at least that many entries. The band includes ElAtTop but excludes its
                ' lower limit: with ElAtTop 10, SP_ClaysM 2 and Sact 1.5, nodes above 7 and up to
                ' 10 are checked.
                For i = 0 To MyW.SpLI.GetUpperBound(0)
                    If MyW.EL(i) <= ElAtTop And MyW.EL(i) > ElAtTop - MyW.SP_ClaysM * MyW.Sact Then
                        'Get a Temp Soil
                        '20170106
                        tempsubgrade = False
                        ' The four flags are reset before every lookup so each node's soil query
                        ' starts from the same inputs.
                        tempRemove_UND = False
                        tempUseNC = False
                        tempisRockBoundary = False
                        mySOILtemp = SoilAt_XYZ(MyN, MyW.X, MyW.EL(i), ST, MyB, MyW, MySoils, tempUserCode, tempsubgrade, DS, tempRemove_UND, tempUseNC, tempisRockBoundary)
                        '20170106
                        If mySOILtemp.IsClay = True Then
                            If ST.UndrainedAnalysis = 1 Then
                                'we assume all the material is undrained
                                MyW.SpRI(i).R(MyN) = 0
                                MyW.SpRJ(i).R(MyN) = 0
                            ElseIf mySOILtemp.IsUndrained = True And ST.UndrainedAnalysis = 2 Then
                                'we use undrained where necessary
                                MyW.SpRI(i).R(MyN) = 0
                                MyW.SpRJ(i).R(MyN) = 0
                            End If
                        End If
                    End If
                Next
            End If
        ElseIf DR_Side = 1 Then
            ' Mirror of the branch above, using the left grade and the left springs.
            ElAtTop = ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y
            If MyW.WallType = 0 And MyW.SP_ClaysIgnore = True Then
                For i = 0 To MyW.SpLI.GetUpperBound(0)
                    If MyW.EL(i) <= ElAtTop And MyW.EL(i) > ElAtTop - MyW.SP_ClaysM * MyW.Sact Then
                        'Get a Temp Soil
                        '20170106
                        tempsubgrade = False
                        tempRemove_UND = False
                        tempUseNC = False
                        tempisRockBoundary = False
                        mySOILtemp = SoilAt_XYZ(MyN, MyW.X, MyW.EL(i), ST, MyB, MyW, MySoils, tempUserCode, tempsubgrade, DS, tempRemove_UND, tempUseNC, tempisRockBoundary)
                        '20170106
                        If mySOILtemp.IsClay = True Then
                            If ST.UndrainedAnalysis = 1 Then
                                'we assume all the material is undrained
                                MyW.SpLI(i).R(MyN) = 0
                                MyW.SpLJ(i).R(MyN) = 0
                            ElseIf mySOILtemp.IsUndrained = True And ST.UndrainedAnalysis = 2 Then
                                'we use undrained where necessary
                                MyW.SpLI(i).R(MyN) = 0
                                MyW.SpLJ(i).R(MyN) = 0
                            End If
                        End If
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Caps each active spring on one side at MaxPress for stage MyN; inactive springs keep their
    ''' value. MySide values other than -1 (left) and 1 (right) do nothing. With MaxPress 100, a
    ''' spring at 120 drops to 100 while one at 80 stays at 80.
    ''' </summary>
    Public Sub Resist_LimitMaxPressure(MyN As Integer, ByRef MyW As Wall, MySide As Integer, MaxPress As Double)
        Dim i As Integer
        '20170307 ------
        If MySide = -1 Then
            For i = 0 To MyW.Nd
                If MyW.SpLI(i).IsActive(MyN) = True Then
                    MyW.SpLI(i).R(MyN) = Min(MyW.SpLI(i).R(MyN), MaxPress)
                End If
                If MyW.SpLJ(i).IsActive(MyN) = True Then
                    MyW.SpLJ(i).R(MyN) = Min(MyW.SpLJ(i).R(MyN), MaxPress)
                End If
            Next i

        End If
        '20170307 ------
        If MySide = 1 Then
            For i = 0 To MyW.Nd
                If MyW.SpRI(i).IsActive(MyN) = True Then
                    MyW.SpRI(i).R(MyN) = Min(MyW.SpRI(i).R(MyN), MaxPress)
                End If
                If MyW.SpRJ(i).IsActive(MyN) = True Then
                    MyW.SpRJ(i).R(MyN) = Min(MyW.SpRJ(i).R(MyN), MaxPress)
                End If
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Builds the driving pressures for stage MyN. The slope check always runs first; then each
    ''' method whose stage flag is set runs, in the order Ka, Ko, trapezoidal Ka, Peck. The flags
    ''' are not exclusive, so more than one method can run for the same stage.
    ''' </summary>
    Public Sub Place_ActingPressures1(MyN As Integer, ByRef MyW As Wall, ByRef MyST As Stage, ByRef MySTF As Stage, MyGWTY As MODwater.GroundWater, ByRef MyB As ModBorings.Boring, ByRef MyU As Integer, DR_Side As Integer, ByRef MySoils() As Soil,
                                      ByRef tempUserCode As MOD_SoilCodes.General_SoilCode, ByRef DS As MOD_DesignSections.DesignSection, SkipKaCalcs As Boolean, ByRef TXT_UP As TextBox, ByRef UseCustomLineMode As Boolean)
        Dim tempECHO As String
        Dim MySpaceS As String = vbTab & vbTab
        tempECHO = ""
        Check_Slope_Active_Solution(MyN, MyW, MyGWTY, 1, MyST, MySTF, DR_Side, MyW.iExc(MyN), MyU, MySoils, tempUserCode, DS, TXT_UP, UseCustomLineMode)
        If MyST.Drive_Ka Then
            Calc_Message = "Stage " & MyN & " Calculations " & vbCrLf
            Calc_Message &= "Conventional: Active Driving Pressure Calculations"
            ' The wall friction recalculation runs right after Drive_Ka when UseWallFRA is set, so
            ' it follows the pressures Drive_Ka has just placed.
            Drive_Ka(MyN, MyW, DR_Side)
            If MyST.UseWallFRA Then Drive_ReCALC_WallFriction(MyN, DR_Side, MyW, MyST, tempECHO, MySpaceS)
        End If
        If MyST.Drive_Ko Then
            Drive_Ko(MyN, MyW, DR_Side)
            ' Ko pressures are always followed by the wedge-solution recheck, which writes to the
            ' same echo buffer.
            RecheckSKo_ForWedgeSolution(MyN, DR_Side, MyW, MyST, tempECHO, MySpaceS)
        End If
        If MyST.Drive_KaTrapezoid Then Drive_Ka_Trap(MyN, MyW, DR_Side, MyST.Drive_Ka_Mult, MyST.Drive_Ka_HtriBot, MyST.Drive_Ka_Htri, MyST.UseWallFRA, MyST, MyB, MySoils, tempUserCode, SkipKaCalcs, tempECHO, MySpaceS)
        If MyST.Drive_Peck Then Drive_Peck(MyN, MyW, DR_Side, MyST.mClay, MyST.Use50PerCentLimitStiffProfiles, tempECHO, MySpaceS)
    End Sub

    ''' <summary>
    ''' Builds the resisting pressures for stage MyN. The passive slope check runs first; then the
    ''' enabled methods run in this order: full Kp, Ko with multiplier 1, Ko with the stage's
    ''' Resist_Ko_M, and Kp reduced through Resist_KpDIV. Each Kp-based method is followed by a wall
    ''' friction recalculation when UseWallFRP is set, and each Ko method by the wedge recheck.
    ''' </summary>
    Public Sub Place_ResistingPressures1(MyN As Integer, ByRef MyW As Wall, ByRef MyST As Stage, ByRef MySTF As Stage, MyGWTY As MODwater.GroundWater, ByRef MyB As ModBorings.Boring, RS_Side As Integer, ByRef MyU As Integer, ByRef MySoils() As Soil,
                                         ByRef tempUserCode As MOD_SoilCodes.General_SoilCode, ByRef DS As MOD_DesignSections.DesignSection, ByRef UseCustomLineMode As Boolean, ByRef MySpaceS As String, ByRef tempECHO As String)
        ' Calc_Message is set for the slope check and overwritten again if the Kp branch runs.
        Calc_Message = "Stage " & MyN & " Calculations " & vbCrLf
        Calc_Message &= "Conventional: Resisting Pressure Calculations Slope Check"
        Check_Slope_Passive_Solution(MyN, MyW, MyGWTY, 5, MyST, MySTF, RS_Side, MyW.iExc(MyN), MyU, MySoils, tempUserCode, DS, UseCustomLineMode)
        If MyST.Resist_Kp Then
            Calc_Message = "Stage " & MyN & " Calculations " & vbCrLf
            Calc_Message &= "Conventional: Passive Resisting Pressure Calculations"
            Resist_Kp(MyN, MyW, RS_Side)
            If MyST.UseWallFRP Then Resist_ReCALC_WallFriction(MyN, RS_Side, MyW, MyST, MySpaceS, tempECHO, tempUserCode)
        End If
        If MyST.Resist_Ko Then
            Resist_Ko(MyN, MyW, 1, RS_Side)
            RecheckSKo_ForWedgeSolution(MyN, RS_Side, MyW, MyST, tempECHO, MySpaceS)
        End If
        If MyST.Resist_Ko_Custom Then
            Resist_Ko(MyN, MyW, MyST.Resist_Ko_M, RS_Side)
            RecheckSKo_ForWedgeSolution(MyN, RS_Side, MyW, MyST, tempECHO, MySpaceS)
        End If
        If MyST.Resist_KpMult Then
            Resist_KpDIV(MyN, MyW, RS_Side, MyST.Resist_KpDIV)
            If MyST.UseWallFRP Then Resist_ReCALC_WallFriction(MyN, RS_Side, MyW, MyST, MySpaceS, tempECHO, tempUserCode)
        End If
    End Sub

    ''' <summary>
    ''' Returns the factor by which the upper wall acts on the lower one, never below 0, and sets
    ''' LoadRightB to show which wall receives the load. It returns 0, leaving LoadRightB unchanged,
    ''' when either stage has its wall inactive or no stepped layout is found. It also returns 0
    ''' when an exception occurs.
    ''' </summary>
    Public Function SteppedWalls_ImpactFactor(ByRef MyN As Integer, ByRef W1 As Wall, ByRef W2 As Wall, ByRef STL As Stage, ByRef STR As Stage, ByRef LoadRightB As Boolean, ByRef tempECHO As String, ByRef MySpaceS As String) As Double
        Dim ImpactF As Double
        If STR.WallIsActive = False Then Return ImpactF
        If STL.WallIsActive = False Then Return ImpactF
        Try
            Dim H1, D1, H2, D2, Xc, X, ElTopL, ElBotL, ElTopR, ElBotR As Double
            Dim nL As Integer = STL.SurfaceL.GetUpperBound(0)
            Dim nR As Integer = STL.SurfaceR.GetUpperBound(0)
            Dim nRL As Integer = STR.SurfaceL.GetUpperBound(0)
            ' For each wall, the retained height H is the difference between its two ground
            ' levels, and the embedment D is the lower level minus the active wall bottom. For
            ' example, grades at 10 and 4 with the bottom at 0 give H 6 and D 4.
            ElTopL = Max(STL.SurfaceR(0).Y, STL.SurfaceL(STL.SurfaceL.GetUpperBound(0)).Y)
            ElBotL = Min(STL.SurfaceR(0).Y, STL.SurfaceL(STL.SurfaceL.GetUpperBound(0)).Y)
            H1 = ElTopL - ElBotL
            D1 = ElBotL - STL.WallBottomActive
            ElTopR = Max(STR.SurfaceR(0).Y, STR.SurfaceL(STR.SurfaceL.GetUpperBound(0)).Y)
            ElBotR = Min(STR.SurfaceR(0).Y, STR.SurfaceL(STR.SurfaceL.GetUpperBound(0)).Y)
            H2 = ElTopR - ElBotR
            D2 = ElBotR - STR.WallBottomActive
            ' The tests compare the left wall's left grade, its right grade at the first and last
            ' surface points, and the right stage's first right-grade point. The first two tests
            ' mark the left wall as the lower one: the values are swapped so that H2 and D2
            ' describe the lower wall and H1 and D1 the upper, and LoadRightB becomes False. The
            ' last two tests mark the right wall as the lower one without swapping.
            If STL.SurfaceL(nL).Y <= STL.SurfaceR(0).Y And STL.SurfaceR(nR).Y < STR.SurfaceR(0).Y Then
                tempECHO = tempECHO & MySpaceS & "* Stepped wall condition encountered, left wall is below right wall for stage " & MyN & vbCrLf
                Mod_Math.SwapValues(H2, H1)
                Mod_Math.SwapValues(D2, D1)
                LoadRightB = False
            ElseIf STL.SurfaceL(nL).Y < STL.SurfaceR(0).Y And STL.SurfaceR(nR).Y = STR.SurfaceR(0).Y And STL.SurfaceL(nL).Y < STL.SurfaceR(nR).Y Then
                tempECHO = tempECHO & MySpaceS & "* Stepped wall condition encountered, left wall is below right wall for stage " & MyN & vbCrLf
                Mod_Math.SwapValues(H2, H1)
                Mod_Math.SwapValues(D2, D1)
                LoadRightB = False
            ElseIf STL.SurfaceL(nL).Y > STL.SurfaceR(0).Y And STL.SurfaceR(nR).Y >= STR.SurfaceR(0).Y Then
                tempECHO = tempECHO & MySpaceS & "* Stepped wall condition encountered, right wall is below left wall for stage " & MyN & vbCrLf
                LoadRightB = True
            ElseIf STL.SurfaceR(nR).Y > STR.SurfaceR(0).Y And STL.SurfaceL(nL).Y = STL.SurfaceR(0).Y And STL.SurfaceR(0).Y > STR.SurfaceR(0).Y Then
                tempECHO = tempECHO & MySpaceS & "* Stepped wall condition encountered, right wall is below left wall for stage " & MyN & vbCrLf
                LoadRightB = True
            Else
                Return ImpactF
            End If
            ' X is measured from the left stage's first right-surface point to the second wall's
            ' X.
            X = W2.X - STL.SurfaceR(0).X
            ' Xc is the reach of the upper wall's influence. For example, H2 6, D2 4 and D1 5 give
            ' Xc = 0.6*10 + 1.7*5 = 14.5. With X 7.25 the factor is 1 - 0.5 = 0.5, and any X of
            ' 14.5 or more gives 0.
            Xc = 0.6 * (H2 + D2) + 1.7 * D1
            ImpactF = Max(1 - X / Xc, 0)
            tempECHO = tempECHO & MySpaceS & "*     Distance between two walls           X  = " & Round(X, 3) & MODprojectInfo.GeneralInfo.UnitL & vbCrLf
            tempECHO = tempECHO & MySpaceS & "*     Excavation height lower wall        H2  = " & Round(H2, 3) & MODprojectInfo.GeneralInfo.UnitL & vbCrLf
            tempECHO = tempECHO & MySpaceS & "*     Embedment depth of lower wall       D2  = " & Round(D2, 3) & MODprojectInfo.GeneralInfo.UnitL & vbCrLf
            tempECHO = tempECHO & MySpaceS & "*     Embedment depth of upper wall       H1  = " & Round(H1, 3) & MODprojectInfo.GeneralInfo.UnitL & vbCrLf
            tempECHO = tempECHO & MySpaceS & "*     Overlap distance Xc= 0.6(H2+D2)+ 1.7 D1 = " & Round(Xc, 3) & MODprojectInfo.GeneralInfo.UnitL & vbCrLf
            tempECHO = tempECHO & MySpaceS & "*     Impact factor for stepped wall       I  = 1 - X/Xc = " & Round(ImpactF, 3) & vbCrLf
        Catch ex As Exception
            ImpactF = 0
        End Try
        Return ImpactF
    End Function

    ''' <summary>
    ''' Adds a triangular impact pressure to the lower wall W2 for stage MyN, scaled from the
    ''' resisting force on the upper wall MyW. DR_SIDE 1 sums MyW's left springs and loads W2's
    ''' right springs, starting from the right grade. DR_SIDE -1 sums the right springs and loads
    ''' W2's left springs, starting from the left grade.
    ''' </summary>
    Public Sub SetImpactStresses_MyWToW2(ByRef MyN As Integer, ByRef MyW As Wall, ByRef W2 As Wall, ByRef ST1 As Stage, ByRef ST As Stage, ByRef DR_SIDE As Integer, ByRef ImpactF As Double, ByRef tempECHO As String, ByRef MySpaceS As String)
        Dim F1 As Double
        Dim ElTop As Double
        Dim i As Integer
        Try
            Dim ElExc, D1, Depth, qT, dP As Double
            Dim iBot As Integer = Find_iAtEL(MyW, ST1.WallBottomActive)
            Dim Slope As Double
            Dim iBotW2 As Integer
            If DR_SIDE = 1 Then
                ' F1 is the trapezoidal area between each node's J-end pressure and the next
                ' node's I-end pressure, summed from the excavation node to the node at the active
                ' wall bottom. For example, pressures 10 and 30 on nodes at 0 and -2 add (10 + 30)
                ' * 2 / 2 = 40.
                For i = MyW.iExc(MyN) To iBot - 1
                    F1 += (MyW.SpLJ(i).R(MyN) + MyW.SpLI(i + 1).R(MyN)) * (MyW.EL(i) - MyW.EL(i + 1)) / 2
                Next
            End If
            If DR_SIDE = -1 Then
                For i = MyW.iExc(MyN) To iBot - 1
                    F1 += (MyW.SpRJ(i).R(MyN) + MyW.SpRI(i + 1).R(MyN)) * (MyW.EL(i) - MyW.EL(i + 1)) / 2
                Next
            End If
            ElExc = MyW.EL(MyW.iExc(MyN))
            ' With no resisting force, nothing is added and no text is echoed.
            If F1 <> 0 Then
                D1 = ElExc - ST1.WallBottomActive
                ' The 0.1 floor keeps the divisions below finite when the excavation reaches the
                ' wall bottom.
                D1 = Max(D1, 0.1)
                Depth = D1
                ' qT is the peak of a triangle that is zero at ElTop and grows linearly to qT at
                ' ElTop - Depth, so its area qT*Depth/2 equals ImpactF*F1. For example, F1 40, D1
                ' 4 and ImpactF 0.5 give qT 10 and a slope of 2.5, so a node 2 below ElTop gets 5.
                qT = 2 * F1 / Depth * ImpactF
                Slope = qT / Depth
                tempECHO = tempECHO & vbCrLf & MySpaceS & "* Embedment depth for upper wall      D1= " & Round(D1, 3) & MODprojectInfo.GeneralInfo.UnitL & vbCrLf
                tempECHO = tempECHO & MySpaceS & "* Total resisting force on upper wall F1= " & Round(F1, 3) & MODprojectInfo.GeneralInfo.UnitF & "/" & MODprojectInfo.GeneralInfo.UnitL & vbCrLf
                tempECHO = tempECHO & MySpaceS & "* Max impact stress at lower wall, qT = 2 x Impact factor x F1/ D1 = 2 x " & Round(ImpactF, 3) & " x " & Round(F1, 3) & "/" & Round(Depth, 3) & " = " & Round(qT, 3) & MODprojectInfo.GeneralInfo.UnitS & vbCrLf
                Select Case DR_SIDE
                    Case -1
                        ' The triangle starts at the lower of W2's active top and the last
                        ' left-grade point.
                        ElTop = Min(ST.WallTopActive, ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y)
                        iBotW2 = Find_iAtEL(W2, ST.WallBottomActive)
                        For i = 0 To iBotW2
                            If i = iBotW2 Then
                                If W2.EL(i) >= ElTop - Depth Then
                                    dP = Slope * (ElTop - W2.EL(i))
                                    W2.SpLI(i).R(MyN) += dP
                                End If
                            ElseIf i < iBotW2 And W2.EL(i + 1) >= ElTop - Depth Then
                                dP = Slope * (ElTop - W2.EL(i))
                                If W2.EL(i) <= ElTop And W2.EL(i) > ElTop - Depth Then
                                    W2.SpLI(i).R(MyN) += dP
                                    W2.SpLJ(i).R(MyN) += dP
                                End If
                            ElseIf W2.EL(i) = ElTop - Depth Then
                                dP = Slope * (ElTop - W2.EL(i))
                                W2.SpLI(i).R(MyN) += dP
                            ElseIf i < iBotW2 And W2.EL(i) >= ElTop - Depth And W2.EL(i + 1) < ElTop - Depth Then
                                dP = Slope * (ElTop - W2.EL(i))
                                W2.SpLI(i).R(MyN) += dP
                                Exit For
                            End If
                            If W2.EL(i) <= ElTop - Depth Then Exit For
                        Next
                    Case 1
                        ' Same walk on the right side, starting from the lower of W2's active top
                        ' and the first right-grade point.
                        ElTop = Min(ST.WallTopActive, ST.SurfaceR(0).Y)
                        iBotW2 = Find_iAtEL(W2, ST.WallBottomActive)
                        For i = 0 To iBotW2
                            If i = iBotW2 Then
                                If W2.EL(i) >= ElTop - Depth Then
                                    dP = Slope * (ElTop - W2.EL(i))
                                    W2.SpRI(i).R(MyN) += dP
                                End If
                            ElseIf i < iBotW2 And W2.EL(i + 1) >= ElTop - Depth Then
                                If W2.EL(i) <= ElTop And W2.EL(i) > ElTop - Depth Then
                                    dP = Slope * (ElTop - W2.EL(i))
                                    W2.SpRI(i).R(MyN) += dP
                                    W2.SpRJ(i).R(MyN) += dP
                                End If
                            ElseIf W2.EL(i) = ElTop - Depth Then
                                dP = Slope * (ElTop - W2.EL(i))
                                W2.SpRI(i).R(MyN) += dP
                            ElseIf i < iBotW2 And W2.EL(i) >= ElTop - Depth And W2.EL(i + 1) < ElTop - Depth Then
                                dP = Slope * (ElTop - W2.EL(i))
                                W2.SpRI(i).R(MyN) += dP
                                Exit For
                            End If
                            If W2.EL(i) <= ElTop - Depth Then Exit For
                        Next
                End Select
                ' The echoed base elevation is kept no lower than the active wall bottom.
                tempECHO = tempECHO & MySpaceS & "* Applied at elevation: " & Round(Max(ElTop - Depth, ST.WallBottomActive), 3) & MODprojectInfo.GeneralInfo.UnitL & ", zero pressure at top. " & vbCrLf
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' This overload adds nothing to W2 and reads only its Top. Instead it returns the triangle's
    ''' geometry: Ztop and Zbot bound the triangle, and Pbot is its peak, +qT for DR_SIDE -1 and -qT
    ''' for 1. qBaseNet is MyW's SvR or SvL value at the excavation node, and xBase is the matching
    ''' wall face. The geometry outputs keep their incoming values when DR_SIDE is neither -1 nor 1.
    ''' </summary>
    Public Sub SetImpactStresses_MyWToW2(ByRef MyN As Integer, ByRef MyW As Wall, ByRef W2 As Wall, ByRef ST As Stage, ByRef DR_SIDE As Integer, ByRef ImpactF As Double, ByRef Ztop As Double, ByRef Zbot As Double, ByRef Pbot As Double, ByRef qBaseNet As Double, ByRef xBase As Double)
        Dim F1 As Double
        Dim i As Integer
        Dim ElExc, D1, Depth, qT, ElTop As Double
        Dim iExc As Integer
        Dim Slope As Double
        Try
            If DR_SIDE = 1 Then
                ' Unlike the other overload, F1 is summed down to the last node rather than to the
                ' active wall bottom.
                For i = MyW.iExc(MyN) To MyW.SpLI.GetUpperBound(0) - 1
                    F1 += (MyW.SpLJ(i).R(MyN) + MyW.SpLI(i + 1).R(MyN)) * (MyW.EL(i) - MyW.EL(i + 1)) / 2
                Next
                Try
                    ' If the read below fails, the inner Try sets the base pressure to 0 and keeps
                    ' F1.
                    qBaseNet = MyW.SvR(MyW.iExc(MyN), MyN)
                    xBase = MyW.X + MyW.W
                Catch ex As Exception
                    qBaseNet = 0
                End Try
            End If
            If DR_SIDE = -1 Then
                For i = MyW.iExc(MyN) To MyW.SpRJ.GetUpperBound(0) - 1
                    F1 += (MyW.SpRJ(i).R(MyN) + MyW.SpRI(i + 1).R(MyN)) * (MyW.EL(i) - MyW.EL(i + 1)) / 2
                Next
                Try
                    qBaseNet = MyW.SvL(MyW.iExc(MyN), MyN)
                    xBase = MyW.X
                Catch ex As Exception
                    qBaseNet = 0
                End Try
            End If
            ' The excavation node is recomputed for this stage and clamped to 0..Nd. The embedment
            ' runs to the wall's full tip, Top - L, not to the active bottom.
            iExc = Find_iExc(MyW, ST)
            iExc = Max(iExc, 0)
            iExc = Min(iExc, MyW.Nd)
            ElExc = MyW.EL(iExc)
            D1 = ElExc - (MyW.Top - MyW.L)
            D1 = Max(D1, 0.1)
            Depth = D1
            ' Same triangle as in the other overload, with peak 2*F1*ImpactF/Depth; a zero F1
            ' still fills the outputs, with Pbot 0.
            qT = 2 * F1 / Depth * ImpactF
            Slope = qT / Depth
            Select Case DR_SIDE
                Case -1
                    ElTop = Min(W2.Top, ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y)
                    Ztop = ElTop
                    Zbot = ElTop - Depth
                    Pbot = qT
                Case 1
                    ElTop = Min(W2.Top, ST.SurfaceR(0).Y)
                    Ztop = ElTop
                    Zbot = ElTop - Depth
                    Pbot = -qT
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' For every stage, decides from the section's two walls whether a stepped layout exists. When
    ''' the factor is positive, it recalculates the stage of the wall that receives the load.
    ''' ImpactWindex1 is resized to the stage count and holds -1 for no impact, 0 when the right
    ''' wall (wall 1) is loaded and 1 when the left wall (wall 0) is loaded.
    ''' </summary>
    Public Sub CalculateImpactStresses(nCurrentCode As Integer, ByRef MySP() As Support, ByRef tempSoils() As Soil, ByRef tempInfo As MODprojectInfo.ProjectInformation, ByRef tempUserCode As MOD_SoilCodes.General_SoilCode,
                                       ByRef DS As MOD_DesignSections.DesignSection, ByRef TXT_Up As TextBox, ByRef ImpactWindex1() As Integer, ByRef DSindex As Integer, ByRef TXT_MSG As TextBox,
                                       ByRef PBAR As ProgressBar, ByRef PBARbase As Integer, ByRef UseCustomLineMode As Boolean, ByRef MySpaceS As String)
        Dim i As Integer
        Dim LoadRightB As Boolean
        Dim ImpactF As Double = 0
        ReDim ImpactWindex1(DS.Stages.GetUpperBound(0))
        Dim tempMult As Double
        Dim tempECHO As String
        ' StagesR is read with the same index, so it needs at least as many entries as Stages.
        For i = 0 To DS.Stages.GetUpperBound(0)
            ImpactWindex1(i) = -1
            ImpactF = 0
            ' LoadRightB is preset to True because SteppedWalls_ImpactFactor writes it only when
            ' it finds a stepped layout.
            LoadRightB = True
            tempECHO = vbCrLf
            ImpactF = SteppedWalls_ImpactFactor(i, DS.MyWall(0), DS.MyWall(1), DS.Stages(i), DS.StagesR(i), LoadRightB, tempECHO, MySpaceS)
            If LoadRightB And ImpactF > 0 Then
                MOD_ScratchWriter.MyScratch.WriteMSG(tempECHO)
                ImpactWindex1(i) = 0
                ' SpringIsCalculated is cleared before the recalculation. The right wall runs with
                ' multiplier 1 and its own water table Water(1), and receives ImpactWindex1(i),
                ' now 0.
                DS.StagesR(i).SpringIsCalculated = False
                tempMult = 1
                CalculateStage(i, DS.MyWall(1), DS.StagesR(i), DS.Supports, DS.Water(1), ModBorings.Borings(DS.BoringIndex), tempInfo, CInt(tempMult), tempSoils, tempUserCode, DS, TXT_Up, ImpactWindex1(i), DSindex, TXT_MSG, PBAR, PBARbase, UseCustomLineMode)
                ' With multiple codes, the current code is marked excluded from the stage when
                ' springs are used and included when the conventional method is used; in other
                ' cases the flag is left as it was.
                If DS.StagesR(i).UseMultipleCodes Then
                    If DS.StagesR(i).UseSprings Then
                        DS.StagesR(i).Mult_CodesIsIncluded(nCurrentCode) = False
                    ElseIf DS.StagesR(i).UseConventional Then
                        DS.StagesR(i).Mult_CodesIsIncluded(nCurrentCode) = True
                    End If
                End If
            End If
            If Not LoadRightB And ImpactF > 0 Then
                MOD_ScratchWriter.MyScratch.WriteMSG(tempECHO)
                DS.Stages(i).SpringIsCalculated = False
                tempMult = 0
                ' The array keeps 1 for this stage, while CalculateStage receives -1 and a
                ' multiplier of 0 for the left wall with Water(0).
                ImpactWindex1(i) = 1
                CalculateStage(i, DS.MyWall(0), DS.Stages(i), DS.Supports, DS.Water(0), ModBorings.Borings(DS.BoringIndex), tempInfo, CInt(tempMult), tempSoils, tempUserCode, DS, TXT_Up, -1, DSindex, TXT_MSG, PBAR, PBARbase, UseCustomLineMode)
                If DS.Stages(i).UseMultipleCodes Then
                    If DS.Stages(i).UseSprings Then
                        DS.Stages(i).Mult_CodesIsIncluded(nCurrentCode) = False
                    ElseIf DS.Stages(i).UseConventional Then
                        DS.Stages(i).Mult_CodesIsIncluded(nCurrentCode) = True
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns a trapezoidal factor for Hc, on the same scale as H1 and H. It is 0 at or below 0
    ''' and above H, rises linearly to 1 at 2*H1/3, stays at 1 up to Hb = 2*H1/3 + H/3, and then
    ''' falls linearly to 0 at H. With H1 3 and H 9, Hb is 5, so Hc 1 gives 0.5, Hc 4 gives 1 and Hc
    ''' 7 gives (9 - 7)/4 = 0.5.
    ''' </summary>
    Public Function FHWA_PER_SINGLE(ByRef H1 As Double, ByRef H As Double, ByRef Hc As Double, ByRef Use50PercentLimit As Boolean) As Double
        Dim tempP As Double
        Try
            If Hc <= 0 Then
                tempP = 0
            ElseIf Hc > H Then
                tempP = 0
            ElseIf Hc >= 2 * H1 / 3 + H / 3 Then
                tempP = (H - Hc) / (2 * (H - H1) / 3)
                ' With Use50PercentLimit, the last third of the falling span, from Hlim = H - (H -
                ' H1)/3, rises instead of falling. It climbs from the value at Hlim, which is
                ' always 0.5, to 1 at H. With H1 3 and H 9, Hlim is 7 and the slope is 0.25, so Hc
                ' 8 gives 0.75 and Hc 9 gives 1 instead of 0.
                If Use50PercentLimit Then
                    Dim Hlim As Double = H - (H - H1) / 3
                    If Hc >= Hlim Then
                        Dim dH, Slope As Double
                        Dim Hstart As Double = Hlim
                        dH = H - Hstart
                        Dim Pstart As Double = (H - Hstart) / (2 * (H - H1) / 3)
                        Slope = (1 - Pstart) / dH
                        tempP = Pstart + Slope * (Hc - Hlim)
                    End If
                Else
                    If Hc >= H Then tempP = 0
                End If
            ElseIf Hc >= 2 * H1 / 3 And Hc <= H - 2 * (H - H1) / 3 Then
                tempP = 1
            Else
                tempP = Hc / (2 * H1 / 3)
            End If
        Catch ex As Exception
        End Try
        ' The final clamp keeps the factor from going below 0.
        tempP = Max(tempP, 0)
        Return tempP
    End Function
End Module
