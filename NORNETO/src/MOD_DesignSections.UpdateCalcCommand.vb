Option Strict Off
Option Explicit On

Imports NorneTo.ModMain
Imports NorneTo.NorneTo
Imports NorneTo.NorneTo.DataInputSheet
Imports DEEPEX
Imports System.Math

Partial Module MOD_DesignSections
#Region "Utilities"

    ''' <summary>
    ''' Applies option nB to design section DS for stage MyN1, or to every stage when
    ''' ApplyToAllStagesB is set. MySIDE 0 or 2 writes the left stages (Stages), 1 or 2 writes the
    ''' right stages (StagesR), and the right side is touched only when DS.UseRightWall.
    ''' ValueParameterInteger is read only for option 37; VALID is ignored by the one-of-many
    ''' choices.
    ''' </summary>
    Public Sub Update_Calc_CommandNewDS(ByRef DS As DesignSection, ByVal MyN1 As Integer, ByVal nB As Integer, _
                                        ByVal VALID As Boolean, ByVal MySIDE As Integer, _
                                        ByVal ApplyToAllStagesB As Boolean, ByVal ApplyToAllWallsB As Boolean, _
                                        ByVal WallNumber As Integer, ByRef ValueParameterInteger As Integer)

        Dim MyI As Integer
        Dim MyJ As Integer
        Dim MyL1 As Integer = MyN1
        Dim MyL2 As Integer = MyN1
        Dim MyL3 As Integer = MyN1
        ' With ApplyToAllStagesB the loop runs from 0 to the last index of Stages. StagesR is
        ' indexed with the same MyJ, so it must have at least as many stages as Stages.
        If ApplyToAllStagesB Then
            MyL2 = 0
            MyL3 = DS.Stages.GetUpperBound(0)
        End If
        Dim tStringB As Integer
        Dim tDouble As Double
        For MyJ = MyL2 To MyL3

            ' Options 33 and 34 apply only when WallNumber is 0 or ApplyToAllWallsB is set,
            ' whatever MySIDE is.
            If WallNumber = 0 Or ApplyToAllWallsB Then
                Select Case nB
                    Case 33  ' "use circular Kac Wall lateral earth pressure restraint"
                        DS.Stages(MyJ).UseWallKaC = VALID
                    Case 34  ' "use circular Kpc Wall lateral earth pressure restraint"
                        DS.Stages(MyJ).UseWallKpC = VALID
                End Select
            End If

            If MySIDE = 0 Or MySIDE = 2 Then
                ' Driving pressure methods 0 to 6 are mutually exclusive. Each case sets its own
                ' flag True and clears the other six, so exactly one Drive_ flag is left True. A
                ' new method needs its own flag cleared in every case, on both sides.
                If nB >= 0 And nB <= 6 Then
                    Select Case nB
                        Case 0
                            DS.Stages(MyJ).Drive_Ka = True  ' "Use Ka in active pressures"
                            DS.Stages(MyJ).Drive_Ko = False
                            DS.Stages(MyJ).Drive_Peck = False
                            DS.Stages(MyJ).Drive_KaTrapezoid = False
                            DS.Stages(MyJ).Drive_TwoStep_Rect = False
                            DS.Stages(MyJ).Drive_Custom = False
                            DS.Stages(MyJ).Drive_FHWA = False
                        Case 1
                            DS.Stages(MyJ).Drive_Ko = True  ' "Use Ko in active pressures"
                            DS.Stages(MyJ).Drive_Ka = False
                            DS.Stages(MyJ).Drive_Peck = False
                            DS.Stages(MyJ).Drive_KaTrapezoid = False
                            DS.Stages(MyJ).Drive_TwoStep_Rect = False
                            DS.Stages(MyJ).Drive_Custom = False
                            DS.Stages(MyJ).Drive_FHWA = False
                        Case 2
                            DS.Stages(MyJ).Drive_Peck = True  ' "Use Peck trapezoidal pressures in active pressures"
                            DS.Stages(MyJ).Drive_FHWA = False
                            DS.Stages(MyJ).Drive_Ko = False
                            DS.Stages(MyJ).Drive_Ka = False
                            DS.Stages(MyJ).Drive_KaTrapezoid = False
                            DS.Stages(MyJ).Drive_TwoStep_Rect = False
                            DS.Stages(MyJ).Drive_Custom = False
                        Case 3
                            DS.Stages(MyJ).Drive_KaTrapezoid = True  ' "Use Ka trapezoid in active pressures"
                            DS.Stages(MyJ).Drive_Ko = False
                            DS.Stages(MyJ).Drive_Peck = False
                            DS.Stages(MyJ).Drive_Ka = False
                            DS.Stages(MyJ).Drive_TwoStep_Rect = False
                            DS.Stages(MyJ).Drive_Custom = False
                            DS.Stages(MyJ).Drive_FHWA = False
                        Case 4
                            DS.Stages(MyJ).Drive_KaTrapezoid = False
                            DS.Stages(MyJ).Drive_Ko = False
                            DS.Stages(MyJ).Drive_Peck = False
                            DS.Stages(MyJ).Drive_Ka = False
                            DS.Stages(MyJ).Drive_TwoStep_Rect = True   ' "USE TWO-STEP RECT. DRIVE PRESSURES"
                            DS.Stages(MyJ).Drive_Custom = False
                            DS.Stages(MyJ).Drive_FHWA = False
                        Case 5
                            DS.Stages(MyJ).Drive_KaTrapezoid = False
                            DS.Stages(MyJ).Drive_Ko = False
                            DS.Stages(MyJ).Drive_Peck = False
                            DS.Stages(MyJ).Drive_Ka = False
                            DS.Stages(MyJ).Drive_TwoStep_Rect = False
                            DS.Stages(MyJ).Drive_Custom = True   ' "USE CUSTOM (USER INPUT) DRIVE PRESSURES",Bold
                            DS.Stages(MyJ).Drive_FHWA = False
                        Case 6  ' "USE FHWA STRESS DRIVE PRESSURES"
                            DS.Stages(MyJ).Drive_FHWA = True
                            DS.Stages(MyJ).Drive_Peck = False
                            DS.Stages(MyJ).Drive_Ko = False
                            DS.Stages(MyJ).Drive_Ka = False
                            DS.Stages(MyJ).Drive_KaTrapezoid = False
                            DS.Stages(MyJ).Drive_TwoStep_Rect = False
                            DS.Stages(MyJ).Drive_Custom = False
                    End Select
                End If

                ' Option 7 follows VALID. Options 0 to 6 and 8 to 11 always set their flag True
                ' and never read VALID.
                If nB = 7 Then DS.Stages(MyJ).UseWallFRA = VALID  ' "use circular arc wall active pressure"
                ' Resistance methods 8 to 11 are mutually exclusive in the same way, across four
                ' Resist_ flags.
                If nB >= 8 And nB <= 11 Then
                    Select Case nB
                        Case 8
                            DS.Stages(MyJ).Resist_Kp = True ' "Use Kp to establish potential resistance"
                            DS.Stages(MyJ).Resist_Ko = False
                            DS.Stages(MyJ).Resist_Ko_Custom = False
                            DS.Stages(MyJ).Resist_KpMult = False
                        Case 9
                            DS.Stages(MyJ).Resist_Ko = True  '"Use Ko to establish potential resistance"
                            DS.Stages(MyJ).Resist_Kp = False
                            DS.Stages(MyJ).Resist_Ko_Custom = False
                            DS.Stages(MyJ).Resist_KpMult = False
                        Case 10
                            DS.Stages(MyJ).Resist_Ko_Custom = True  ' "Use custom method to develop Ko to establish potential resistance"
                            DS.Stages(MyJ).Resist_Kp = False
                            DS.Stages(MyJ).Resist_Ko = False
                            DS.Stages(MyJ).Resist_KpMult = False
                        Case 11
                            DS.Stages(MyJ).Resist_KpMult = True   ' "Use Kp with specified multiplier to establish upper bound on potential resistance",Bold
                            DS.Stages(MyJ).Resist_Ko_Custom = False
                            DS.Stages(MyJ).Resist_Kp = False
                            DS.Stages(MyJ).Resist_Ko = False
                    End Select
                End If

                ' Turning circular arc passive pressure off also clears Caquot and Lancellotta.
                ' Turning it on leaves both as they were.
                If nB = 12 Then  ' "use circular arc wall passive pressure" 
                    DS.Stages(MyJ).UseWallFRP = VALID
                    If VALID = False Then
                        DS.Stages(MyJ).Resist_UseLancellotta = False
                        DS.Stages(MyJ).Resist_UseCaquot = False
                    End If
                End If
                ' Water mode is always written to Water(0), whichever side is chosen. 1 is
                ' driving, 2 is resisting, 3 is both and 4 is none.
                If nB >= 13 And nB <= 16 Then
                    Select Case nB
                        Case 13
                            DS.Water(0).Mode(MyJ) = 1 ' "include water forces in driving pressures (applies to both sides)" 
                        Case 14
                            DS.Water(0).Mode(MyJ) = 2 ' "include water forces in resisting pressures (applies to both sides)" 
                        Case 15
                            DS.Water(0).Mode(MyJ) = 3 ' "include water forces in driving and resisting pressures (applies to both sides)" 
                        Case 16
                            DS.Water(0).Mode(MyJ) = 4 ' "ignore water forces in driving and resisting pressures (applies to both sides)" 
                    End Select
                    ' Water(1) is mirrored only when a right wall is used and MyWall has at least
                    ' two entries.
                    If DS.UseRightWall And DS.MyWall.GetUpperBound(0) > 0 Then DS.Water(1).Mode(MyJ) = DS.Water(0).Mode(MyJ)
                End If

                If nB = 17 Then
                    ' Under the same condition the right stage gets the earthquake flag here, even
                    ' when MySIDE is 0.
                    DS.Stages(MyJ).EQ_Use = VALID  ' "Use earthquake screen in this section design" 
                    If DS.UseRightWall And DS.MyWall.GetUpperBound(0) > 0 Then DS.StagesR(MyJ).EQ_Use = VALID
                End If

                If nB = 18 Then DS.Stages(MyJ).AnalyzeSlopeStability = VALID  ' "Analyze slope stability" 
                If nB = 19 Then DS.Auto_Redesign_Supports = VALID  ' "Auto redesign supports"
                ' tStringB holds the option base 26 here. Below, it is reused as the last stage
                ' index.
                tStringB = 26
                ' 26 clears both subgrade flags, 27 forces Ka and 28 zeroes it. After this step
                ' the two flags are never both True.
                If nB >= tStringB And nB <= tStringB + 2 Then
                    Select Case nB
                        Case tStringB  ' "Ignore Ka above subgrade"
                            DS.Stages(MyJ).Drive_ForceKaBelowSubgrade = False
                            DS.Stages(MyJ).Drive_Zero_BelowSubgrade = False
                        Case tStringB + 1  ' "Force Ka below subgrade"
                            DS.Stages(MyJ).Drive_ForceKaBelowSubgrade = True
                            DS.Stages(MyJ).Drive_Zero_BelowSubgrade = False
                        Case tStringB + 2  ' "Zero Kac below subgrade"
                            DS.Stages(MyJ).Drive_ForceKaBelowSubgrade = False
                            DS.Stages(MyJ).Drive_Zero_BelowSubgrade = True
                    End Select
                End If
                ' Caquot and Lancellotta exclude each other: choosing one clears the other. Option
                ' 29 with VALID False leaves both cleared.
                If nB = 29 Then ' "USE CAQUOT"
                    DS.Stages(MyJ).Resist_UseCaquot = VALID
                    DS.Stages(MyJ).Resist_UseLancellotta = False
                End If
                If nB = 30 Then ' "USE LANCELLOTTA"
                    DS.Stages(MyJ).Resist_UseCaquot = False
                    DS.Stages(MyJ).Resist_UseLancellotta = VALID
                End If

                If nB = 31 Then DS.Stages(MyJ).Use_UserTiebackGEOFS = VALID  ' "use user selected tieback geometry and size during css design"
                If nB = 38 Then DS.Stages(MyJ).Use_UserTiebackSTRFS = VALID ' "use user selected tieback geometry and size during final strength check"
            End If

            ' Option 20 is outside the side check, and it always writes DEEP_RED(0).
            If nB = 20 Then DS.DEEP_RED(0).Use_Toe_FS = VALID ' "require toe stability be used to assess potential toe redesign"

            ' Cost applies to every stage, not only MyJ, so with ApplyToAllStagesB the same values
            ' are written again on each pass.
            If nB = 21 Then  ' "enable cost minimization analysis((applies to both sides))" 
                tStringB = DS.Stages.GetUpperBound(0)
                For MyI = 0 To tStringB
                    DS.Stages(MyI).UseCost = VALID
                    If DS.UseRightWall And DS.MyWall.GetUpperBound(0) > 0 Then DS.StagesR(MyI).UseCost = DS.Stages(MyI).UseCost
                Next
            End If

            ' Auto scheduling and the drained/undrained choice use DS.StageCur, not MyJ.
            ' ApplyToAllStagesB therefore does not spread them to other stages.
            If nB = 22 Then  ' "automatically schedule stage base on number of supports"
                MyI = DS.StageCur
                DS.Stages(MyI).UseAutoSchedule = VALID
                If DS.UseRightWall And DS.MyWall.GetUpperBound(0) > 0 Then DS.StagesR(MyI).UseAutoSchedule = DS.Stages(MyI).UseAutoSchedule
            End If

            ' UndrainedAnalysis is 0 for drained, 1 for undrained with effective stress Ko, and 2
            ' for undrained with the Janbu factor. The right stage copy needs a right wall and at
            ' least two walls.
            If nB >= 23 And nB <= 25 Then ' undrained analysis options
                MyI = DS.StageCur
                Select Case nB
                    Case 23 ' drained
                        DS.Stages(MyI).UndrainedAnalysis = 0
                    Case 24 ' undrained with effective stress Ko
                        DS.Stages(MyI).UndrainedAnalysis = 1
                    Case 25 ' undrained with savings/janbu factor
                        DS.Stages(MyI).UndrainedAnalysis = 2
                End Select
                If DS.UseRightWall And DS.MyWall.GetUpperBound(0) > 0 Then DS.StagesR(MyI).UndrainedAnalysis = DS.Stages(MyI).UndrainedAnalysis
                ' ResetCalculated is called only when IsCalculated is set. It is always given the
                ' left stage array from index 0.
                If IsCalculated Then ResetCalculated(DS.Stages, 0, True)
            End If

            If nB = 32 Then DS.Stages(MyJ).UseWedgeOptimization = VALID ' "use Rankine Wedge approximation for CSS evaluation"
            ' Lining makes the excavation level and the water level equal to the deeper of the
            ' two, and sets Type to 2. For example, Zexc 3.0 and Z 5.0 both become 5.0. This runs
            ' for every MySIDE.
            If nB = 35 Then  ' "use contiguout liner walls (applies to both sides)" 
                DS.Water(0).UseLining(MyJ) = VALID
                tDouble = System.Math.Max(DS.Water(0).Zexc(MyJ), DS.Water(0).Z(MyJ))
                DS.Water(0).Zexc(MyJ) = tDouble
                DS.Water(0).Z(MyJ) = tDouble
                DS.Water(0).Type(MyJ) = 2
            End If
            If nB = 36 Then DS.Stages(MyJ).IncludeWallFrictionForClays = VALID 'exclude wall friction from clay stability
            ' Option 37 stores the integer parameter, not VALID.
            If nB = 37 Then DS.Stages(MyJ).SlopeCharacterize = ValueParameterInteger 'slope characterization for s_u modification during stability analysis
            ' Everything in this block reads StagesR or Water(1), so it runs only when a right
            ' wall is used.
            If DS.UseRightWall Then
                ' On the right, options 36 and 37 also depend on WallNumber and ApplyToAllWallsB.
                ' On the left they do not.
                If WallNumber = 0 Or ApplyToAllWallsB Then
                    Select Case nB
                        Case 33  ' "use circular Kac Wall lateral earth pressure restraint"
                            DS.StagesR(MyJ).UseWallKaC = VALID
                        Case 34  ' "use circular Kpc Wall lateral earth pressure restraint"
                            DS.StagesR(MyJ).UseWallKpC = VALID
                        Case 36
                            DS.StagesR(MyJ).IncludeWallFrictionForClays = VALID
                        Case 37
                            DS.StagesR(MyJ).SlopeCharacterize = ValueParameterInteger
                    End Select
                End If

                If MySIDE = 1 Or MySIDE = 2 Then
                    If nB >= 0 And nB <= 6 Then
                        Select Case nB
                            Case 0
                                DS.StagesR(MyJ).Drive_Ka = True ' "Use Ka in active pressures"
                                DS.StagesR(MyJ).Drive_Ko = False
                                DS.StagesR(MyJ).Drive_Peck = False
                                DS.StagesR(MyJ).Drive_KaTrapezoid = False
                                DS.StagesR(MyJ).Drive_TwoStep_Rect = False
                                DS.StagesR(MyJ).Drive_Custom = False
                                DS.StagesR(MyJ).Drive_FHWA = False
                            Case 1
                                DS.StagesR(MyJ).Drive_Ko = True ' "Use Ko in active pressures"
                                DS.StagesR(MyJ).Drive_Ka = False
                                DS.StagesR(MyJ).Drive_Peck = False
                                DS.StagesR(MyJ).Drive_KaTrapezoid = False
                                DS.StagesR(MyJ).Drive_TwoStep_Rect = False
                                DS.StagesR(MyJ).Drive_Custom = False
                                DS.StagesR(MyJ).Drive_FHWA = False
                            Case 2
                                DS.StagesR(MyJ).Drive_Peck = True ' "Use Peck trapezoidal pressures in active pressures"
                                DS.StagesR(MyJ).Drive_Ko = False
                                DS.StagesR(MyJ).Drive_Ka = False
                                DS.StagesR(MyJ).Drive_KaTrapezoid = False
                                DS.StagesR(MyJ).Drive_TwoStep_Rect = False
                                DS.StagesR(MyJ).Drive_Custom = False
                                DS.StagesR(MyJ).Drive_FHWA = False
                            Case 3
                                DS.StagesR(MyJ).Drive_KaTrapezoid = True ' "Use Ka trapezoid in active pressures"
                                DS.StagesR(MyJ).Drive_Ko = False
                                DS.StagesR(MyJ).Drive_Peck = False
                                DS.StagesR(MyJ).Drive_Ka = False
                                DS.StagesR(MyJ).Drive_TwoStep_Rect = False
                                DS.StagesR(MyJ).Drive_Custom = False
                                DS.StagesR(MyJ).Drive_FHWA = False
                            Case 4
                                DS.StagesR(MyJ).Drive_KaTrapezoid = False
                                DS.StagesR(MyJ).Drive_Ko = False
                                DS.StagesR(MyJ).Drive_Peck = False
                                DS.StagesR(MyJ).Drive_Ka = False
                                DS.StagesR(MyJ).Drive_TwoStep_Rect = True ' "USE TWO-STEP RECT. DRIVE PRESSURES",Bold
                                DS.StagesR(MyJ).Drive_Custom = False
                                DS.StagesR(MyJ).Drive_FHWA = False
                            Case 5
                                DS.StagesR(MyJ).Drive_KaTrapezoid = False
                                DS.StagesR(MyJ).Drive_Ko = False
                                DS.StagesR(MyJ).Drive_Peck = False
                                DS.StagesR(MyJ).Drive_Ka = False
                                DS.StagesR(MyJ).Drive_TwoStep_Rect = False
                                DS.StagesR(MyJ).Drive_Custom = True ' "USE CUSTOM (USER INPUT) DRIVE PRESSURES",Bold
                                DS.StagesR(MyJ).Drive_FHWA = False
                            Case 6
                                DS.StagesR(MyJ).Drive_Peck = False
                                DS.StagesR(MyJ).Drive_Ko = False
                                DS.StagesR(MyJ).Drive_Ka = False
                                DS.StagesR(MyJ).Drive_KaTrapezoid = False
                                DS.StagesR(MyJ).Drive_TwoStep_Rect = False
                                DS.StagesR(MyJ).Drive_Custom = False
                                DS.StagesR(MyJ).Drive_FHWA = True ' "USE FHWA STRESS DRIVE PRESSURES",Bold
                        End Select
                    End If

                    If nB = 7 Then DS.StagesR(MyJ).UseWallFRA = VALID ' "use circular arc wall active pressure"
                    If nB >= 8 And nB <= 11 Then
                        Select Case nB
                            Case 8
                                DS.StagesR(MyJ).Resist_Kp = True ' "Use Kp to establish potential resistance"
                                DS.StagesR(MyJ).Resist_Ko = False
                                DS.StagesR(MyJ).Resist_Ko_Custom = False
                                DS.StagesR(MyJ).Resist_KpMult = False
                            Case 9
                                DS.StagesR(MyJ).Resist_Ko = True ' "Use Ko to establish potential resistance"
                                DS.StagesR(MyJ).Resist_Kp = False
                                DS.StagesR(MyJ).Resist_Ko_Custom = False
                                DS.StagesR(MyJ).Resist_KpMult = False
                            Case 10
                                DS.StagesR(MyJ).Resist_Ko_Custom = True  ' "Use custom method to develop Ko to establish potential resistance"
                                DS.StagesR(MyJ).Resist_Kp = False
                                DS.StagesR(MyJ).Resist_Ko = False
                                DS.StagesR(MyJ).Resist_KpMult = False
                            Case 11
                                DS.StagesR(MyJ).Resist_KpMult = True ' "Use Kp with specified multiplier to establish upper bound on potential resistance",Bold
                                DS.StagesR(MyJ).Resist_Ko_Custom = False
                                DS.StagesR(MyJ).Resist_Kp = False
                                DS.StagesR(MyJ).Resist_Ko = False
                        End Select
                    End If
                    If nB = 12 Then ' "use circular arc wall passive pressure" 
                        DS.StagesR(MyJ).UseWallFRP = VALID
                        If VALID = False Then
                            DS.StagesR(MyJ).Resist_UseLancellotta = False
                            DS.StagesR(MyJ).Resist_UseCaquot = False
                        End If
                    End If

                    ' A right-side choice still writes the mode to Water(0). Water(1) follows only
                    ' when there are at least two walls.
                    If nB >= 13 And nB <= 16 Then
                        Select Case nB
                            Case 13
                                DS.Water(0).Mode(MyJ) = 1 ' "include water forces in driving pressures (applies to both sides)" 
                            Case 14
                                DS.Water(0).Mode(MyJ) = 2 ' "include water forces in resisting pressures (applies to both sides)" 
                            Case 15
                                DS.Water(0).Mode(MyJ) = 3 ' "include water forces in driving and resisting pressures (applies to both sides)" 
                            Case 16
                                DS.Water(0).Mode(MyJ) = 4 ' "ignore water forces in driving and resisting pressures (applies to both sides)" 
                        End Select
                        If DS.UseRightWall And DS.MyWall.GetUpperBound(0) > 0 Then DS.Water(1).Mode(MyJ) = DS.Water(0).Mode(MyJ)
                    End If

                    ' A right-side earthquake choice does not change the left stage.
                    If nB = 17 Then DS.StagesR(MyJ).EQ_Use = VALID ' "Use earthquake screen in this section design" 
                    ' A right-side slope stability choice also sets the left stage.
                    If nB = 18 Then
                        DS.StagesR(MyJ).AnalyzeSlopeStability = VALID ' "analyze slope stability"
                        DS.Stages(MyJ).AnalyzeSlopeStability = VALID
                    End If
                    If nB = 19 Then DS.Auto_Redesign_Supports = VALID ' "Auto redesign supports"
                    If nB = 20 Then DS.DEEP_RED(0).Use_Toe_FS = VALID ' "require toe stability be used to assess potential toe redesign"
                    tStringB = 26
                    If nB >= tStringB And nB <= tStringB + 2 Then
                        Select Case nB
                            Case tStringB  ' "ignore Ka above subgrade"
                                DS.StagesR(MyJ).Drive_ForceKaBelowSubgrade = False
                                DS.StagesR(MyJ).Drive_Zero_BelowSubgrade = False
                            Case tStringB + 1  ' "force Ka below subgrade"
                                DS.StagesR(MyJ).Drive_ForceKaBelowSubgrade = True
                                DS.StagesR(MyJ).Drive_Zero_BelowSubgrade = False
                            Case tStringB + 2  ' "zero Kac below subgrade"
                                DS.StagesR(MyJ).Drive_ForceKaBelowSubgrade = False
                                DS.StagesR(MyJ).Drive_Zero_BelowSubgrade = True
                        End Select
                    End If
                    If nB = 29 Then ' "use Caquot"
                        DS.StagesR(MyJ).Resist_UseCaquot = VALID
                        DS.StagesR(MyJ).Resist_UseLancellotta = False
                    End If
                    If nB = 30 Then ' "use Lancellotta"
                        DS.StagesR(MyJ).Resist_UseCaquot = False
                        DS.StagesR(MyJ).Resist_UseLancellotta = VALID
                    End If
                    If nB = 31 Then DS.StagesR(MyJ).Use_UserTiebackGEOFS = VALID ' "use user selected tieback geometry and size during css design"
                    If nB = 38 Then DS.StagesR(MyJ).Use_UserTiebackSTRFS = VALID ' "use user selected tieback geometry and size during final strength check"
                End If


                If nB = 32 Then DS.StagesR(MyJ).UseWedgeOptimization = VALID ' "use Rankine Wedge approximation for CSS evaluation"
                ' This runs after the left lining step on the same stage. Water(1) levels are made
                ' equal first. Then the left excavation level and the right water level are both
                ' raised to the larger of the two. For example, Water(0).Zexc 4.0 and Water(1).Z
                ' 6.0 both become 6.0.
                If nB = 35 Then  ' "use contiguout liner walls (applies to both sides)" 
                    DS.Water(1).UseLining(MyJ) = VALID
                    tDouble = System.Math.Max(DS.Water(1).Zexc(MyJ), DS.Water(1).Z(MyJ))
                    DS.Water(1).Zexc(MyJ) = tDouble
                    DS.Water(1).Z(MyJ) = tDouble
                    DS.Water(1).Type(MyJ) = 2
                    If DS.Water(0).Zexc(MyJ) <> DS.Water(1).Z(MyJ) Then
                        tDouble = System.Math.Max(DS.Water(0).Zexc(MyJ), DS.Water(1).Z(MyJ))
                        DS.Water(0).Zexc(MyJ) = tDouble
                        DS.Water(1).Z(MyJ) = tDouble
                    End If
                End If
            End If

            ' These writes to StagesR run even when UseRightWall is False, so StagesR must be
            ' allocated to the length of Stages.
            If nB = 21 Then  ' "enable cost minimization analysis((applies to both sides))" 
                tStringB = DS.Stages.GetUpperBound(0)
                ' With a right wall and two walls, both sides end up with UseCost equal to VALID
                ' for every stage.
                For MyI = 0 To tStringB
                    DS.StagesR(MyI).UseCost = VALID
                    If DS.UseRightWall And DS.MyWall.GetUpperBound(0) > 0 Then DS.Stages(MyI).UseCost = DS.StagesR(MyI).UseCost
                Next
            End If
            If nB = 22 Then  ' "automatically schedule stage base on number of supports"
                MyI = DS.StageCur
                DS.StagesR(MyI).UseAutoSchedule = VALID
                If DS.UseRightWall And DS.MyWall.GetUpperBound(0) > 0 Then DS.Stages(MyI).UseAutoSchedule = DS.StagesR(MyI).UseAutoSchedule
            End If
            If nB >= 23 And nB <= 25 Then ' undrained analysis options
                MyI = DS.StageCur
                Select Case nB
                    Case 23 ' drained
                        DS.StagesR(MyI).UndrainedAnalysis = 0
                    Case 24 ' undrained with effective stress Ko
                        DS.StagesR(MyI).UndrainedAnalysis = 1
                    Case 25 ' undrained with savings/janbu factor
                        DS.StagesR(MyI).UndrainedAnalysis = 2
                End Select
                If DS.UseRightWall And DS.MyWall.GetUpperBound(0) > 0 Then DS.Stages(MyI).UndrainedAnalysis = DS.StagesR(MyI).UndrainedAnalysis
                If IsCalculated Then ResetCalculated(DS.Stages, 0, True)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the file's text with vbNewLine after every line, including the last one. It returns
    ''' Nothing when the file is missing or has no lines. nFile must be a file number the caller has
    ''' chosen.
    ''' </summary>
    Public Function FileToString(ByRef MyFileToOpen As String, ByRef nFile As Integer) As String
        If My.Computer.FileSystem.FileExists(MyFileToOpen) = False Then Exit Function
        ' If the first open fails, the number is closed and opened once more. A second failure
        ' goes to the caller.
        Try
            FileOpen(nFile, MyFileToOpen, OpenMode.Input)
        Catch ex As System.Exception
            FileClose(nFile)
            FileOpen(nFile, MyFileToOpen, OpenMode.Input)
        End Try
        Dim temp As String = ""
        Do While EOF(nFile) = False
            Dim tString As String = LineInput(nFile)
            temp = temp & tString & vbNewLine
        Loop
        ' Close errors are discarded, so text already read is still returned.
        Try
            FileClose(nFile)
        Catch ex As System.Exception
        End Try
        If temp <> "" Then FileToString = temp
    End Function
    ''' <summary>
    ''' Sender is late bound under Option Strict Off and must expose a Text property. Each failure
    ''' is an exception whose message is meant for the user.
    ''' </summary>
    Public Sub ValidatePositiveNumber(ByVal sender As Object)
        Dim My_Value As Double
        Dim MyString As String
        Dim tBoolean As Boolean
        Try
            If IsNumeric(sender.ToString()) Then
                tBoolean = True
                If My_Value < 0 Then
                    Throw New Exception("Enter a positive value")
                Else
                    Return
                End If
            End If
        Catch ex As System.Exception

        End Try

        ' An empty field is rejected, not defaulted.
        If sender.Text.Length = 0 Then
            Throw New Exception("This is a required field")
        End If
        MyString = sender.Text

        ' The sign test uses the unrounded value, so "-0.4" fails.
        tBoolean = IsNumeric(MyString)
        If tBoolean = False Then
            Throw New Exception("Enter a numeric value")
        ElseIf tBoolean Then
            My_Value = CDbl(sender.Text)
            If My_Value < 0 Then
                Throw New Exception("Enter a positive value")
            End If
        End If

    End Sub
    ''' <summary>
    ''' An empty field is replaced with "0" instead of being rejected. Any other non-numeric text
    ''' throws.
    ''' </summary>
    Public Sub ValidateNumber(ByVal sender As Object)
        Dim My_Value As Long
        If sender.Text.Length = 0 Then
            sender.Text = "0"
        Else
            Dim MyString As String = sender.Text
            Dim tBoolean As Boolean = IsNumeric(MyString)
            If tBoolean = False Then
                Throw New Exception("Enter a numeric value")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Limits are inclusive, and MyUnitS is added to the message. An empty field becomes "0"
    ''' without the range check, so 0 is accepted even when LimitMin is above 0.
    ''' </summary>
    Public Sub ValidateNumber(ByVal sender As Object, ByVal LimitMin As Double, ByVal LimitMax As Double, ByRef MyUnitS As String)
        Dim My_Value As Long
        If sender.Text.Length = 0 Then
            sender.Text = "0"
        Else
            Dim MyString As String = sender.Text
            Dim tBoolean As Boolean = IsNumeric(MyString)
            If tBoolean = False Then
                Throw New Exception("Enter a numeric value")
            Else
                Dim tDouble As Double = CDbl(MyString)
                If tDouble < LimitMin Then
                    Throw New Exception("Value must be >= " & LimitMin & " " & MyUnitS)
                ElseIf tDouble > LimitMax Then
                    Throw New Exception("Value must be <= " & LimitMax & " " & MyUnitS)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' For each wall in WL, picks the calculated section wall whose required design has the highest
    ''' h2 or top-of-excavation elevation. It copies that design into WL, then copies WL back into
    ''' every non-tangent section wall. Returns True only if at least one wall was copied. Any
    ''' exception is swallowed and the result so far is returned.
    ''' </summary>
    Public Function Redesign_AllWallSections(ByRef DS() As DesignSection, ByRef WL() As Wall, ByVal CheckAllDSB As Boolean, iDS As Integer) As Boolean
        ' this procedure examine all redesigned wall as a fuction. It seeks the max Elev_Top_Excavation and max required h2
        ' the varriables are as follows
        ' DS() ... all design sections data from the wizard input
        ' WL() ... the actual wall design data
        ' CheckAllDSB ... if this is true, all design sections and all walls are evaluated
        ' iDS ... if CheckAllDSB is false, this is the design section the user wishes to evaluate
        Try
            ' These arrays are indexed by global wall number (MyWallIndex), not by the wall's
            ' position within a section. -1 and "N/A" mean no candidate yet.
            Dim MyRedDS(WL.GetUpperBound(0)) As Integer
            Dim MyRedWL(WL.GetUpperBound(0)) As Integer
            Dim MyElev_TEC(WL.GetUpperBound(0)) As Double
            Dim MyElev_h2(WL.GetUpperBound(0)) As Double
            Dim MyTypeTEC(WL.GetUpperBound(0)) As String
            Dim MyTypeh2(WL.GetUpperBound(0)) As String
            Dim i As Integer
            Dim MyL As Integer
            Dim MyU As Integer
            For i = 0 To WL.GetUpperBound(0)
                MyRedDS(i) = -1
                MyRedWL(i) = -1
                MyElev_TEC(i) = -1
                MyElev_h2(i) = -1
                MyTypeTEC(i) = "N/A"
                MyTypeh2(i) = "N/A"
            Next i
            MyL = 0
            MyU = DS.GetUpperBound(0)
            ' The search is limited to iDS when CheckAllDSB is False. The write-back pass below
            ' still covers all sections.
            If CheckAllDSB = False Then
                MyL = iDS
                MyU = iDS
            End If
            Dim j As Integer
            For i = MyL To MyU
                If DS(i).IsCalculated Then
                    For j = 0 To DS(i).MyWall.GetUpperBound(0)
                        Dim tIndex As Integer = DS(i).MyWallIndex(j)
                        ' Exit For stops at the first undetermined wall, so later walls of the
                        ' same section are never considered. The same happens for all of a
                        ' section's walls when Auto_Redesign_Wall is False.
                        If DS(i).ReqWall_IsDetermined(j) = False Then Exit For
                        If DS(i).Auto_Redesign_Wall = False Then Exit For
                        Dim tElev_TEC As Double
                        Dim tElev_h2 As Double
                        Dim tTypeTEC As String
                        Dim tTypeh2 As String
                        Determine_CriticalWallparameters(DS(i).ReqWall(j), tElev_TEC, tElev_h2, tTypeTEC, tTypeh2)
                        ' With >=, a tie goes to the later section or wall.
                        If tTypeh2 <> "N/A" Then
                            If tElev_h2 >= MyElev_h2(tIndex) Then
                                MyRedDS(tIndex) = i
                                MyRedWL(tIndex) = j
                                MyElev_h2(tIndex) = tElev_h2
                            End If
                        End If

                        ' The h2 and top-of-excavation maxima share one source slot. A later
                        ' top-of-excavation winner replaces an earlier h2 winner. For example, if
                        ' section 0 has the highest h2 and section 2 the highest top of
                        ' excavation, the wall is copied from section 2.
                        If tTypeTEC <> "N/A" Then
                            If tElev_TEC >= MyElev_TEC(tIndex) Then
                                MyRedDS(tIndex) = i
                                MyRedWL(tIndex) = j
                                MyElev_TEC(tIndex) = tElev_TEC
                            End If
                        End If
                    Next
                End If
            Next
            For i = 0 To WL.GetUpperBound(0)
                If MyRedDS(i) >= 0 And MyRedWL(i) >= 0 Then
                    Redesign_AllWallSections = True
                    ModMain.CopyWall(DS(MyRedDS(i)).ReqWall(MyRedWL(i)), WL(i), 0, False, False, False, False, False, DS(MyRedDS(i)), False, 0, False, False, False, MyRedWL(i), False)
                End If
            Next i
            ' Every section, not only the ones searched, gets the updated walls. Tangent walls are
            ' skipped.
            For i = 0 To DS.GetUpperBound(0)
                For j = 0 To DS(i).MyWall.GetUpperBound(0)
                    ' A failure on one wall is ignored, so the remaining walls are still updated.
                    Try
                        If DS(i).MyWall(j).WallType <> enumWallType.Tangent Then
                            Dim tIndex As Integer = DS(i).MyWallIndex(j)
                            ModMain.CopyWall(WL(tIndex), DS(i).MyWall(j), 0, False, False, False, False, False, DS(i), False, 0, False, False, False, j, False)
                        End If
                    Catch ex As System.Exception
                    End Try
                Next j
            Next i
        Catch ex As System.Exception

        End Try
    End Function
#End Region 'Utilities

End Module
