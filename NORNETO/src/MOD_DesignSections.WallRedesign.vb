' Redesigns a wall section so that it carries the governing loads found across every design
' section sharing it. RedesignWallNew first asks DetermineCriticalWallOrWallement for the most
' stressed occurrences of the chosen section. It then either optimizes the reinforcement of a
' reinforced-concrete diaphragm through the Caver concrete module, or resizes a steel sheet pile,
' beam or pipe through SteelWorld. The result is copied into the shared WallSections table and
' into the governing design section's wall, and an optional message box compares old and new
' section text. One search overload ranks stored stress ratios; the other computes
' moment-to-capacity ratios separately for negative and non-negative moments.
Imports DEEPEX
Imports NORNETO.MOD_GLOBALS
Imports NORNETO.MOD_Canvas
Imports NORNETO.ModMain
Imports NORNETO.MOD_Caver
Imports NORNETO.MOD_Concrete
Imports NORNETO.MOD_Loads
Imports NORNETO.MOD_Redesign
Imports NORNETO.MOD_SheetPiles
Imports NORNETO.MOD_SteelSections
Imports NORNETO.MOD_SteelBeams
Imports NORNETO.MOD_SteelCodes
Imports NORNETO.MOD_Tiebacks
Imports NORNETO.MOD_Slabs
Imports NORNETO.MODprojectInfo
Imports NORNETO.MOD_SoilModels
Imports NORNETO.MOD_DeepFoundations
Imports NORNETO.MOD_CalPoints
Imports NORNETO.MOD_SoilCodes

Partial Module MOD_DesignSections

#Region "RedesignWall"
    ''' <summary>
    ''' Optimizes the section used by wall iW of design section iD, or by wall element iW at stage
    ''' MyN when IsWallElementB is set. Results go into the global WallSections entry as well as DS,
    ''' so every design section whose MyWallIndex points at that entry sees the new section. Success
    ''' or failure is reported only through message boxes when OptionShowMSG is True. The steel path
    ''' can overwrite the caller's IsWallElementB through the 12-argument search.
    ''' </summary>
    Public Sub RedesignWallNew(ByRef iW As Integer, ByRef iD As Integer, ByRef IsWallElementB As Boolean, ByRef MyN As Integer, ByRef DS() As DesignSection, ByRef OptionShowMSG As Boolean)
        Dim MSGstr As String
        Dim yU As String
        Dim Tempstr As String
        Dim CriticalIndex As Integer()
        Dim CriticalDS As Integer()
        Dim CriticalIsWallElementB As Boolean()
        Dim OldWall_str As String
        Dim WallstrSTR02 As String
        Dim CriticalWall_str As String

        Dim strmaxL As Double
        Dim iDSmax As Integer
        Dim iWmax As Integer
        Dim indexST As Integer
        Dim iSTmax As Integer
        Dim IsWallElementBmax As Boolean
        Dim strmax As Double
        Dim indexDS As Integer
        Dim indexW As Integer
        Dim CriticalIsWallElementB2 As Boolean

        Dim IsRconcreteB As Boolean = False

        ' Returns two governing points from the 18-argument overload. indexDS/indexW (stage
        ' iSTmax, ratio strmax) govern under negative moment, and iDSmax/iWmax (stage indexST,
        ' ratio strmaxL) govern under zero or positive moment. Both index pairs come back clamped
        ' to zero or more, so DS(indexDS) and DS(iDSmax) below can be indexed even when nothing
        ' was found.
        Call DetermineCriticalWallOrWallement(iW, iD, _
                                        IsWallElementB, _
                                        MyN, _
                                        DS, _
                                        CriticalIndex, _
                                        CriticalDS, _
                                        CriticalIsWallElementB, _
                                        strmax, _
                                        indexDS, _
                                        indexW, _
                                        CriticalIsWallElementB2, _
                                        iSTmax, _
                                        strmaxL, _
                                        iDSmax, _
                                        iWmax, _
                                        IsWallElementBmax, _
                                        indexST)

        Dim IsRconcSlab As Boolean
        Dim Mx() As Double
        Dim P() As Double
        Dim Q() As Double
        Dim My() As Double

        Dim L As Double
        Dim LE As Double
        Dim D_Rslab As Double

        Dim indexMxR As Integer()
        Dim iSTL As Integer()
        Dim indexQXR As Integer()
        Dim indexQXL As Integer()
        Dim indexMXL_DIAPHRAGM As Integer()

        Dim c As Integer
        Dim nDiaphragm As Integer
        Dim SlabSectionIndex As Integer

        Dim CAVR_SLB As New MOD_Caver.CaverConcrete
        Dim BeamOptimizationSucceded As Boolean

        Dim TempCodeW As MOD_SoilCodes.General_SoilCode
        ' Gives TempCodeW.S one slot, because S(0) is the only entry this routine reads after each
        ' Return_TempUserCode call.
        ReDim TempCodeW.S(0)
        ' FF is the factor applied to wall demand. It is reset to 1 for each load case, then
        ' replaced by the stage factor and finally by the user code factor when those are enabled.
        Dim UseWallFac_FS As Boolean = False
        Dim FF As Double = 1.0

        If IsWallElementBmax = True Then

        End If

        Dim iCode As Integer
        Dim WallstrSTR0 As String
        Dim WallstrSTR As String
        Dim WallSectionOptimizationString As String

        ' CriticalWall_str describes the negative-moment governing wall. OldWall_str below
        ' describes the non-negative-moment one and is the "old section" text shown after success,
        ' so it is built before any section is replaced.
        With DS(indexDS).MyWall(indexW)
            CriticalWall_str = RETURN_WallStringSTR(DS(indexDS).MyWall(indexW), _
                                                    vbCrLf, _
                                                    DS(indexDS).ProjectInfo.UnitSystem, _
                                                    DS(indexDS).ProjectInfo, _
                                                    DS(indexDS), _
                                                    indexW, _
                                                    True)
        End With
        With DS(iDSmax).MyWall(iWmax)
            OldWall_str = RETURN_WallStringSTR(DS(iDSmax).MyWall(iWmax), _
                                                    vbCrLf, _
                                                    DS(iDSmax).ProjectInfo.UnitSystem, _
                                                    DS(iDSmax).ProjectInfo, _
                                                    DS(iDSmax), _
                                                    iWmax, _
                                                    True)
        End With

        ' Makes the reinforced-concrete test on the non-negative-moment governing wall; it chooses
        ' between the Caver slab optimizer and the steel optimizers further down.
        IsRconcreteB = CAVR_SLB.WallUsesRConcrete(DS(iDSmax).MyWall(iWmax), IsRconcSlab, D_Rslab, DS(iDSmax).ProjectInfo)
        ' Fills Mx, P, Q, My and the index arrays for that wall. When the steel path's governing
        ' item is a wall element, the later recomputation is skipped and these results are the
        ' ones used.
        Redesign_Wall_DetCriticalFull(DS(iDSmax).MyWall(iWmax), _
                                    DS(iDSmax), _
                                    Mx, _
                                    P, _
                                    Q, _
                                    My, _
                                    indexMxR, _
                                    iSTL, _
                                    indexQXR, _
                                    indexQXL, _
                                    indexMXL_DIAPHRAGM, _
                                    iWmax)

        ' With several codes active, iCode becomes the index of the first code flagged as
        ' included. Otherwise, or when none is flagged, it stays at its default of 0.
        If DS(iDSmax).Stages(0).UseMultipleCodes = True Then
            'use first code for wall:
            For c = 0 To DS(iDSmax).Stages(0).Mult_CodesIsIncluded.GetUpperBound(0)
                If DS(iDSmax).Stages(0).Mult_CodesIsIncluded(c) = True Then
                    iCode = c
                    Exit For
                End If
            Next c
        End If

        Dim isPCIWallB As Boolean
        Dim FC_WALL() As Double
        Dim Q_BEAM() As MOD_Loads.BeamLoad
        Dim mx_elem() As Double
        Dim p_elem() As Double
        Dim indexMxL As Integer()
        Dim iSTR As Integer()
        Dim Sl0 As MOD_Slabs.Slab
        Dim STRcrit As Double
        Dim iDScrit As Integer
        Dim iWcrit As Integer
        Dim IsWallElementBcrit As Boolean
        Dim BeamLoad As MOD_Loads.BeamLoad
        Dim BeamSec As MOD_SteelBeams.SteelBeam
        Dim BeamCheck As MOD_SteelBeams.Beam_Check
        Dim manI As Integer
        Dim SteelWorld As MOD_SteelWorld.SteelWorld
        Dim ShLine As MOD_SheetPiles.SheetPile
        Dim Tpbelow As Double
        Dim i As Integer

        ' Reinforced-concrete path: the diaphragm is optimized against two load cases. Slot 0
        ' comes from the negative-moment governing wall and slot 1 from the non-negative-moment
        ' one, each with its own factor in FC_WALL.
        If IsRconcreteB = True Then
            ReDim FC_WALL(1)
            ReDim Q_BEAM(1)
            ' Temporary files go under the program's cavr\tempfiles folder, or into the Caver temp
            ' folder when the documents option is on.
            WallstrSTR0 = ModMain.ParentDirectory : WallstrSTR0 &= "cavr\tempfiles\"
            If WriteTemporaryFilesInMyDocuments = True Then
                WallstrSTR0 = MOD_Caver.CaverTempFilesDirectory
            End If
            ' Builds the run tag passed to the optimizer with the temp folder from the design
            ' section and wall index; for example iDSmax = 2 and iWmax = 0 give "2OPW0".
            WallstrSTR = iDSmax & "OPW" & iWmax
            ' The next two calls pass shared arrays in crossed positions. This call, on the
            ' non-negative-moment wall, has P, My and indexQXR where the earlier call had them.
            ' The following call, on the negative-moment wall, has Mx, Q and indexQXL in theirs.
            ' mx_elem, p_elem, indexMxL and iSTR take the remaining positions, so swapping the
            ' calls or arguments changes which wall each load comes from.
            Call Redesign_Wall_DetCriticalFull(DS(iDSmax).MyWall(iWmax), _
                                                DS(iDSmax), _
                                                mx_elem, _
                                                P, _
                                                p_elem, _
                                                My, _
                                                indexMxR, _
                                                indexMxL, _
                                                indexQXR, _
                                                iSTR, _
                                                indexMXL_DIAPHRAGM, _
                                                iWmax)

            Call Redesign_Wall_DetCriticalFull(DS(indexDS).MyWall(indexW), _
                                                DS(indexDS), _
                                                Mx, _
                                                mx_elem, _
                                                Q, _
                                                p_elem, _
                                                indexMxL, _
                                                iSTL, _
                                                iSTR, _
                                                indexQXL, _
                                                indexMXL_DIAPHRAGM, _
                                                indexW)

            ' Only a single diaphragm index (upper bound 0) leads to the concrete optimization;
            ' any other count leaves this branch without changing anything or showing a message.
            nDiaphragm = indexMXL_DIAPHRAGM.GetUpperBound(0)
            If nDiaphragm = 0 Then
                ' SlabSectionIndex points into the shared WallSections table. The optimizer works
                ' on Sl0, and the stored diaphragm is overwritten only when optimization succeeds.
                SlabSectionIndex = DS(iDSmax).MyWallIndex(iWmax)
                Call CopySlab(WallSections(SlabSectionIndex).Diaphragm(0), Sl0)

                ' WallType 4 is passed to the optimizer as isPCIWallB = False; every other wall
                ' type passes True.
                If WallSections(SlabSectionIndex).WallType = 4 Then
                    isPCIWallB = False
                Else
                    isPCIWallB = True
                End If

                ' Load case 0 takes its axial load from Q(0) and its moment from Mx(0) with the
                ' sign reversed, both from the negative-moment governing wall; the other force
                ' components are zero.
                c = 0
                Q_BEAM(c).P = Q(0)
                Q_BEAM(c).Mx = -Mx(0)
                Q_BEAM(c).My = 0
                Q_BEAM(c).T = 0
                Q_BEAM(c).Vx = 0
                Q_BEAM(c).Vy = 0
                FF = 1
                ' Applies factors in order of precedence: the stage factor FS_STR_Wall is used if
                ' that stage enables it, then the user code's F_Wall overrides it when the code
                ' enables a wall factor. For example, a stage factor of 1.3 with a code factor of
                ' 1.5 gives FC_WALL(0) = 1.5.
                If DS(indexDS).Stages(indexQXL(0)).UseWallFS = True Then
                    FF = DS(indexDS).Stages(indexQXL(0)).FS_STR_Wall
                End If
                ' TempCodeW is read after this call only through S(0), for the wall factor
                ' settings of stage indexQXL(0) under code iCode.
                Call Return_TempUserCode(indexQXL(0), DS(indexDS), iCode, TempCodeW)
                If TempCodeW.S(0).UseWallFS = True Then
                    UseWallFac_FS = True
                    FF = TempCodeW.S(0).F_Wall
                End If
                FC_WALL(0) = FF
                ' Load case 1 uses My(0) as axial load and P(0) as moment, both from the
                ' non-negative-moment governing wall. FC_WALL(1) = 1 is a placeholder overwritten
                ' by its factor below.
                c = 1
                FC_WALL(1) = 1
                Q_BEAM(c).P = My(0)
                Q_BEAM(c).Mx = P(0)
                Q_BEAM(c).My = 0
                Q_BEAM(c).T = 0
                Q_BEAM(c).Vx = 0
                Q_BEAM(c).Vy = 0
                FF = 1
                ' The factor for load case 1 starts from stage indexQXR(0) of the
                ' non-negative-moment governing design section.
                If DS(iDSmax).Stages(indexQXR(0)).UseWallFS = True Then
                    FF = DS(iDSmax).Stages(indexQXR(0)).FS_STR_Wall
                End If
                Call Return_TempUserCode(indexQXL(0), DS(iDSmax), iCode, TempCodeW)
                If TempCodeW.S(0).UseWallFS = True Then
                    UseWallFac_FS = True
                    FF = TempCodeW.S(0).F_Wall
                End If
                FC_WALL(1) = FF

                ' The condition is fixed True, so the concrete optimization runs whenever a single
                ' diaphragm was found.
                If True Then
                    'active optimization of RC walls:

                    'reinforcement immer nur an design point optimieren
                    'using VB Caver module

                    Dim MinDw As Double = DS(iDSmax).DEEP_RED(0).WL_MinBar.D
                    Dim MaxDw As Double = DS(iDSmax).DEEP_RED(0).WL_MaxBar.D
                    ' Sends both load cases with their factors, the governing section's concrete
                    ' code, its seismic option, the materials, and the temp folder and tag built
                    ' above. Success is reported by the return value, and Sl0 is what gets stored
                    ' afterwards.
                    BeamOptimizationSucceded = CAVR_SLB.OptimizeSlab(Sl0, _
                                            isPCIWallB, _
                                            MOD_Concrete.ConcreteCodes(DS(iDSmax).ConcCodeIndex), _
                                            DS(iDSmax).ConcCodeIndex, _
                                            DS(iDSmax).ExamineHighSeismicReinfRequire, _
                                            DS(iDSmax).ProjectInfo, _
                                            1.0, _
                                            False, _
                                            FC_WALL, _
                                            Q_BEAM, _
                                            DS(iDSmax), _
                                            MinDw, _
                                            MaxDw, _
                                            ModMain.RebarSteel, _
                                            ModMain.Concrete, _
                                            WallstrSTR0, _
                                            WallstrSTR, _
                                            WallSectionOptimizationString)
                    ' On success the result goes to the shared section and then to this design
                    ' section's own wall, so lookups through MyWallIndex and direct access to the
                    ' wall both see it.
                    If BeamOptimizationSucceded = True Then
                        Call CopySlab(Sl0, WallSections(SlabSectionIndex).Diaphragm(0))
                        Call CopySlab(Sl0, DS(iDSmax).MyWall(iWmax).Diaphragm(0))

                        If OptionShowMSG = True Then
                            ' The new text is built after the copy so it shows the optimized
                            ' diaphragm.
                            WallstrSTR02 = RETURN_WallStringSTR(DS(iDSmax).MyWall(iWmax), _
                                                    vbCrLf, _
                                                    DS(iDSmax).ProjectInfo.UnitSystem, _
                                                    DS(iDSmax).ProjectInfo, _
                                                    DS(iDSmax), _
                                                    iWmax, _
                                                    True)

                            Tempstr = "Old wall section was: " & vbCrLf & OldWall_str & vbCrLf
                            Tempstr = Tempstr + "Optimized wall section is:" & vbCrLf
                            Tempstr = Tempstr + WallstrSTR02

                            MsgBox(Tempstr, MsgBoxStyle.OkOnly, "Optimization: Successful")

                        End If
                    Else

                        ' On failure neither the shared section nor the wall is changed.
                        If OptionShowMSG = True Then
                            Tempstr = "Wall optimizer failed to find proper solution"
                            MsgBox(Tempstr, MsgBoxStyle.OkOnly, "Optimization: Not Successful")
                        End If

                    End If

                End If
            Else

            End If

        Else
            ' Steel path: the 12-argument search ranks stored stress ratios instead of moment
            ' capacities and returns a single governing wall or element. Whenever it finds one, it
            ' also writes that item's kind into IsWallElementB, which the test below reads.
            Call DetermineCriticalWallOrWallement(iW, _
                                                iD, _
                                                IsWallElementB, _
                                                MyN, _
                                                DS, _
                                                CriticalIndex, _
                                                CriticalDS, _
                                                CriticalIsWallElementB, _
                                                STRcrit, _
                                                iDScrit, _
                                                iWcrit, _
                                                IsWallElementBcrit)

            ' The indices stay at -1 when no occurrence has a positive stored ratio, or when the
            ' search stopped on an error before finding one; this overload does not clamp them.
            If iDScrit < 0 Or iWcrit < 0 Then
                If OptionShowMSG = True Then
                    Tempstr = "Wall optimizer failed to find proper solution"
                    MsgBox(Tempstr, MsgBoxStyle.OkOnly, "Optimization: Not Successful")
                End If
                ' Leaves before any forces are computed or sections changed.
                Exit Sub
            End If

            ' Forces and unbraced lengths are recomputed only for an ordinary wall. For a wall
            ' element the arrays from the earlier call remain, and L and LE stay 0, so both fall
            ' back to 1 below.
            If IsWallElementB = False Then

                Call Redesign_Wall_DetCriticalFull(DS(iDScrit).MyWall(iWcrit), _
                                                DS(iDScrit), _
                                                Mx, _
                                                P, _
                                                Q, _
                                                My, _
                                                indexMxR, _
                                                iSTL, _
                                                indexQXR, _
                                                indexQXL, _
                                                indexMXL_DIAPHRAGM, _
                                                iWcrit)

                ' L is the length used when the first stress point governs and LE when the second
                ' one does.
                Call DetermineUnbracedLengthsAtWallElevation(DS(iDScrit), iWcrit, indexQXR(0), indexQXL(0), indexMxR(0), iSTL(0), L, LE)

            Else

            End If

            ' Uses neutral check settings: unit moment gradient and equivalent-moment factors,
            ' effective length factors of 1, no angle and no self weight.
            BeamCheck.AnA = 0
            BeamCheck.AnB = 0
            BeamCheck.Cb = 1.0
            BeamCheck.CmX = 1.0
            BeamCheck.CmY = 1.0
            BeamCheck.Kx = 1.0
            BeamCheck.Ky = 1.0
            BeamCheck.UseAngleA = False
            BeamCheck.AnB = 0
            BeamCheck.IncludeWeight = False

            SteelWorld = New MOD_SteelWorld.SteelWorld

            ' SlabSectionIndex now points at the shared section of the steel governing wall.
            SlabSectionIndex = DS(iDScrit).MyWallIndex(iWcrit)

            i = iDScrit

            'determine first if section fails in moment or shear:

            Dim Sref1 As Double = DS(i).MyWall(iWcrit).StressCheck(indexMxR(0), indexQXR(0))
            Dim Sref2 As Double = DS(i).MyWall(iWcrit).StressCheck(iSTL(0), indexQXL(0))
            If Sref1 > Sref2 Then
                FF = 1
                ' Factors apply only when the steel code is not a service-level code; with a
                ' service code FF stays 1.
                If ModMain.SteelCodes(DS(iDScrit).SteelCodeIndex).IsService = False Then
                    'calculate appropriate factor of safety:
                    If DS(iDScrit).Stages(indexQXR(0)).UseWallFS = True Then
                        FF = DS(iDScrit).Stages(indexQXR(0)).FS_STR_Wall
                    End If
                    Call Return_TempUserCode(indexQXL(0), DS(iDScrit), iCode, TempCodeW)
                    If TempCodeW.S(0).UseWallFS = True Then
                        UseWallFac_FS = True
                        FF = TempCodeW.S(0).F_Wall
                    End If
                End If

                ' Only the moment is factored. For example, P(0) = 120 with FF = 1.5 gives Mx =
                ' 180, while the axial load and shear stay unfactored.
                BeamLoad.Mx = P(0) * FF
                BeamLoad.My = 0
                BeamLoad.P = My(0) 'CAREFUL HERE: load distribution for moving wame !!!
                ' Shear is the larger absolute end shear, VI or VJ, at the governing stress point.
                BeamLoad.Vx = Math.Max(Math.Abs(DS(i).MyWall(iWcrit).VI(indexMxR(0), indexQXR(0))), Math.Abs(DS(i).MyWall(iWcrit).VJ(indexMxR(0), indexQXR(0))))

                ' A zero length, as left when no unbraced length was determined, becomes 1 so the
                ' check never runs with zero length.
                If L = 0 Then
                    L = 1
                End If

                ' Lb and Ly set here are replaced by the section's own Lb further down; Lx and
                ' Ltotal keep this value.
                BeamCheck.Lb = L
                BeamCheck.Lx = L
                BeamCheck.Ly = L
                BeamCheck.Ltotal = L

            Else
                FF = 1
                If ModMain.SteelCodes(DS(iDScrit).SteelCodeIndex).IsService = False Then
                    'calculate appropriate factor of safety:
                    If DS(iDScrit).Stages(indexQXL(0)).UseWallFS = True Then
                        FF = DS(iDScrit).Stages(indexQXL(0)).FS_STR_Wall
                    End If
                    Call Return_TempUserCode(indexQXL(0), DS(iDScrit), iCode, TempCodeW)
                    If TempCodeW.S(0).UseWallFS = True Then
                        UseWallFac_FS = True
                        FF = TempCodeW.S(0).F_Wall
                    End If
                End If

                BeamLoad.Mx = Mx(0) * FF
                BeamLoad.My = 0
                BeamLoad.P = Q(0) 'CAREFUL HERE: load distribution for moving wame !!!
                BeamLoad.Vx = Math.Max(Math.Abs(DS(i).MyWall(iWcrit).VI(iSTL(0), indexQXL(0))), Math.Abs(DS(i).MyWall(iWcrit).VJ(iSTL(0), indexQXL(0))))

                If LE = 0 Then
                    LE = 1
                End If

                BeamCheck.Lb = LE
                BeamCheck.Lx = LE
                BeamCheck.Ly = LE
                BeamCheck.Ltotal = LE
            End If

            'check if wall is constrained to be rectangular, p or i shape:
            Dim OPT_RECTANGULAR As Boolean = DS(i).DEEP_RED(0).WL_SP_KeepWithinLimits
            Dim WL_SP_KeepRectang As Boolean = OPT_RECTANGULAR
            ' Dplus and Dminus widen the depth range around the current beam depth when limits are
            ' kept.
            Dim OPT_Dplus As Double = DS(i).DEEP_RED(0).WL_SP_Dplus
            Dim OPT_Dminus As Double = DS(i).DEEP_RED(0).WL_SP_Dminus

            ' Passes the steel material index of the shared section to whichever optimizer runs.
            manI = WallSections(SlabSectionIndex).SteelMatIndex

            ' Steel temporary files go to the SteelWorld temp folder whether or not the documents
            ' option is on.
            WallstrSTR0 = MOD_SteelWorld.SteelWorldTempFiles
            If WriteTemporaryFilesInMyDocuments = True Then
                WallstrSTR0 = MOD_SteelWorld.SteelWorldTempFiles
            End If
            ' Builds the run tag the same way as the concrete path, but from the steel governing
            ' indices.
            WallstrSTR = iDScrit & "OPW" & iWcrit

            ' WallType 1 is optimized as a sheet pile; every other type reaching this path is
            ' handled as a beam, channel or pipe.
            If WallSections(SlabSectionIndex).WallType = 1 Then

                ' With keep-same-manufacturer set, the current sheet pile's manufacturer is passed
                ' as a constraint.
                Dim OPT_KeepSameManufacturer_SH As Boolean = DS(i).DEEP_RED(0).WL_SH_KeepSameMan
                Dim STR_Manufacturer As String = WallSections(SlabSectionIndex).Sheet.Manufacturer
                ShLine = WallSections(SlabSectionIndex).Sheet

                ' Sheet piles take their braced length from the stored section, replacing the Lb
                ' and Ly chosen above.
                BeamCheck.Lb = WallSections(SlabSectionIndex).Lb
                BeamCheck.Ly = WallSections(SlabSectionIndex).Lb

                BeamOptimizationSucceded = SteelWorld.Optimize_Steel_SheetPile(ShLine, _
                                                            BeamLoad, _
                                                            BeamCheck, _
                                                            MSGstr, _
                                                            ModMain.SteelCodes(DS(i).SteelCodeIndex), _
                                                            OPT_KeepSameManufacturer_SH, _
                                                            STR_Manufacturer, _
                                                            DS(i).ProjectInfo.UnitSystem, _
                                                            DS(i).ProjectInfo, _
                                                            manI, _
                                                            1.0, _
                                                            WallstrSTR0, _
                                                            WallstrSTR)
                ' The new sheet pile is stored in the shared section and in the governing wall.
                If BeamOptimizationSucceded = True Then
                    WallSections(SlabSectionIndex).Sheet = ShLine
                    DS(iDScrit).MyWall(iWcrit).Sheet = ShLine
                    If OptionShowMSG = True Then
                        WallstrSTR02 = RETURN_WallStringSTR(DS(iDScrit).MyWall(iWcrit), _
                                                vbCrLf, _
                                                DS(iDScrit).ProjectInfo.UnitSystem, _
                                                DS(iDScrit).ProjectInfo, _
                                                DS(iDScrit), _
                                                iWcrit, _
                                                True)

                        Tempstr = "Old wall section was: " & vbCrLf & OldWall_str & vbCrLf
                        Tempstr = Tempstr + "Optimized wall section is:" & vbCrLf
                        Tempstr = Tempstr + WallstrSTR02

                        MsgBox(Tempstr, MsgBoxStyle.OkOnly, "Optimization: Successful")

                    End If
                Else

                    If OptionShowMSG = True Then
                        Tempstr = "Wall optimizer failed to find proper solution"
                        MsgBox(Tempstr, MsgBoxStyle.OkOnly, "Optimization: Not Successful")
                    End If

                End If

            Else
                ' BeamSec starts from the stored beam; the stored beam is replaced only on
                ' success.
                BeamSec = WallSections(SlabSectionIndex).Beam

                BeamCheck.Lb = WallSections(SlabSectionIndex).Lb
                BeamCheck.Ly = WallSections(SlabSectionIndex).Lb

                'cASE OF WALL BEAM
                Dim OPT_RECTANGULAR_MAX As Double
                Dim OPT_RECTANGULAR_Min As Double
                ' Sets the depth limits. Without the keep-within-limits option, the range runs
                ' from STR_DPmin to twice that, e.g. 0.5 to 1.0. With it, the range is the current
                ' depth minus Dminus to plus Dplus; for example D = 0.6, Dminus = 0.05 and Dplus =
                ' 0.1 give 0.55 to 0.7.
                If WL_SP_KeepRectang = False Then
                    'find min and max dimensions:
                    OPT_RECTANGULAR_Min = DS(i).DEEP_RED(0).STR_DPmin
                    OPT_RECTANGULAR_MAX = OPT_RECTANGULAR_Min * 2
                Else
                    OPT_RECTANGULAR_MAX = BeamSec.D + OPT_Dplus
                    OPT_RECTANGULAR_Min = BeamSec.D - OPT_Dminus
                End If

                ' Beams and channels go to the beam optimizer. A section that is none of beam,
                ' channel or pipe leaves BeamOptimizationSucceded at its initial False and ends
                ' with the failure message.
                If ModMain.WallSections(SlabSectionIndex).Beam.IsBeam = True Or _
                ModMain.WallSections(SlabSectionIndex).Beam.IsChannel = True Then
                    BeamOptimizationSucceded = SteelWorld.Optimize_Steel_Beam(BeamSec, _
                                                BeamLoad, _
                                                BeamCheck, _
                                                MSGstr, _
                                                ModMain.SteelCodes(DS(i).SteelCodeIndex), _
                                                OPT_RECTANGULAR, _
                                                WL_SP_KeepRectang, _
                                                OPT_RECTANGULAR_MAX, _
                                                OPT_RECTANGULAR_Min, _
                                                DS(i).ProjectInfo.UnitSystem, _
                                                DS(i).ProjectInfo, _
                                                DS(i).SizeStandard, _
                                                manI, _
                                                1.0, _
                                                WallstrSTR0, _
                                                WallstrSTR)
                End If

                ' Pipes use their own diameter step and wall thickness range, and the rectangular
                ' flag passed is the inverse of the keep-within-limits option. If a section is
                ' flagged as both beam and pipe, this result replaces the beam result.
                If ModMain.WallSections(SlabSectionIndex).Beam.IsPipe = True Then
                    Dim STR_DPs As Double = DS(i).DEEP_RED(0).STR_DPs
                    Dim STR_Tpmin As Double = DS(i).DEEP_RED(0).STR_Tpmin
                    Dim STR_Tpmax As Double = DS(i).DEEP_RED(0).STR_Tpmax
                    Dim WL_SP_RECTANG As Boolean = True
                    If WL_SP_KeepRectang = True Then
                        WL_SP_RECTANG = False
                    End If

                    BeamOptimizationSucceded = SteelWorld.Optimize_Steel_Pipe(BeamSec, _
                                                BeamLoad, _
                                                BeamCheck, _
                                                MSGstr, _
                                                ModMain.SteelCodes(DS(i).SteelCodeIndex), _
                                                WL_SP_RECTANG, _
                                                WL_SP_KeepRectang, _
                                                OPT_RECTANGULAR_MAX, _
                                                OPT_RECTANGULAR_Min, _
                                                STR_DPs, _
                                                STR_Tpmin, _
                                                STR_Tpmax, _
                                                Tpbelow, _
                                                DS(i).ProjectInfo.UnitSystem, _
                                                DS(i).ProjectInfo, _
                                                manI, _
                                                1.0, _
                                                WallstrSTR0, _
                                                WallstrSTR)
                End If

                ' Success stores the beam in the shared section and in the governing wall.
                If BeamOptimizationSucceded = True Then
                    WallSections(SlabSectionIndex).Beam = BeamSec
                    DS(iDScrit).MyWall(iWcrit).Beam = BeamSec

                    If OptionShowMSG = True Then
                        WallstrSTR02 = RETURN_WallStringSTR(DS(iDScrit).MyWall(iWcrit), _
                                                vbCrLf, _
                                                DS(iDScrit).ProjectInfo.UnitSystem, _
                                                DS(iDScrit).ProjectInfo, _
                                                DS(iDScrit), _
                                                iWcrit, _
                                                True)

                        Tempstr = "Old wall section was: " & vbCrLf & OldWall_str & vbCrLf
                        Tempstr = Tempstr + "Optimized wall section is:" & vbCrLf
                        Tempstr = Tempstr + WallstrSTR02

                        MsgBox(Tempstr, MsgBoxStyle.OkOnly, "Optimization: Successful")
                    End If
                Else

                    ' On failure neither the shared section nor the wall is changed.
                    If OptionShowMSG = True Then
                        Tempstr = "Wall optimizer failed to find proper solution"
                        MsgBox(Tempstr, MsgBoxStyle.OkOnly, "Optimization: Not Successful")
                    End If
                End If
            End If
        End If
    End Sub

#End Region


#Region "DetermineCriticalWallOrWallement"
    ''' <summary>
    ''' Collects every occurrence of the section used by the starting wall or wall element, across
    ''' all design sections, and picks the one with the largest stored stress ratio. Walls match by
    ''' MyWallIndex and compete with STRmax and STRmaxM; elements match stage by stage through
    ''' WallProperty and compete with STRmaxST and STRmaxMST of that stage. Only strictly larger
    ''' ratios win, so ties keep the first found. Ratios of 0 or less leave iDSmax and iWmax at -1.
    ''' </summary>
    Public Sub DetermineCriticalWallOrWallement(ByRef iW As Integer, _
                                                      ByRef iD As Integer, _
                                                      ByRef IsWallElementB As Boolean, _
                                                      ByRef MyN As Integer, _
                                                      ByRef DS() As DesignSection, _
                                                      ByRef Item_Index() As Integer, _
                                                      ByRef Item_DS() As Integer, _
                                                      ByRef Item_IsWallElementB() As Boolean, _
                                                      ByRef STRmax As Double, _
                                                      ByRef iDSmax As Integer, _
                                                      ByRef iWmax As Integer, _
                                                      ByRef isWallElementBmax As Boolean)
        Dim SLBindex As Integer

        Dim k As Integer
        STRmax = 0 'STRESS
        iDSmax = -1
        iWmax = -1
        isWallElementBmax = False

        ' Any run-time error jumps to the end, returning whatever was collected and the maximum
        ' found up to that point.
        On Error GoTo L0

        If IsWallElementB = False Then

            ' SLBindex is the shared section index being searched for; for a wall element it is
            ' the property that element uses at stage MyN.
            SLBindex = DS(iD).MyWallIndex(iW)
        Else
            SLBindex = DS(iD).WallElements(iW).WallProperty(MyN)

        End If

        ' Holds the last filled item position. The item arrays grow by one entry per match through
        ' ReDim Preserve, so if nothing matches they keep what the caller passed in.
        Dim iCritIndexDS As Integer = -1

        Dim i, j, imax As Integer
        imax = DS.GetUpperBound(0)

        For i = 0 To imax

            For j = 0 To DS(i).MyWall.GetUpperBound(0)

                If DS(i).MyWallIndex(j) = SLBindex Then
                    iCritIndexDS += 1

                    ReDim Preserve Item_Index(iCritIndexDS)

                    ReDim Preserve Item_DS(iCritIndexDS)
                    ReDim Preserve Item_IsWallElementB(iCritIndexDS)
                    Item_Index(iCritIndexDS) = j
                    Item_DS(iCritIndexDS) = i
                    Item_IsWallElementB(iCritIndexDS) = False
                    ' The kind of the governing item is reported through IsWallElementB;
                    ' isWallElementBmax is only reset to False at the start.
                    If DS(i).MyWall(j).STRmax > STRmax Then
                        iDSmax = i
                        iWmax = j
                        IsWallElementB = False
                        STRmax = DS(i).MyWall(j).STRmax
                    End If
                    If DS(i).MyWall(j).STRmaxM > STRmax Then
                        iDSmax = i
                        iWmax = j
                        IsWallElementB = False
                        STRmax = DS(i).MyWall(j).STRmaxM
                    End If
                End If
            Next j
            ' Design sections without wall elements go straight to the next design section.
            If DS(i).WallElements Is Nothing Then
                GoTo l1

            End If

            For j = 0 To DS(i).WallElements.GetUpperBound(0)

                ' Elements are matched per stage, so an element that uses the section in three
                ' stages is added three times to the item lists.
                For k = 0 To DS(i).Stages.GetUpperBound(0)

                    If DS(i).WallElements(j).WallProperty(k) = SLBindex Then
                        iCritIndexDS += 1

                        ReDim Preserve Item_Index(iCritIndexDS)
                        ReDim Preserve Item_DS(iCritIndexDS)
                        ReDim Preserve Item_IsWallElementB(iCritIndexDS)

                        Item_Index(iCritIndexDS) = j
                        Item_DS(iCritIndexDS) = i
                        Item_IsWallElementB(iCritIndexDS) = True
                        ' A matched stage competes with both its STRmaxST and STRmaxMST value.
                        If DS(i).WallElements(j).STRmaxST(k) > STRmax Then
                            iDSmax = i
                            iWmax = j
                            IsWallElementB = True
                            STRmax = DS(i).WallElements(j).STRmaxST(k)

                        End If
                        If DS(i).WallElements(j).STRmaxMST(k) > STRmax Then
                            iDSmax = i
                            iWmax = j
                            IsWallElementB = True
                            STRmax = DS(i).WallElements(j).STRmaxMST(k)
                        End If
                    End If
                Next k
            Next j
l1:
        Next i
L0:
    End Sub
    ''' <summary>
    ''' Collects occurrences like the other overload, but finds the governing point from computed
    ''' moment ratios split by sign. At each node k and stage, a negative moment is compared with
    ''' MultR and counts toward the _R results; a zero or positive moment is compared with MultL and
    ''' counts toward _L. Each side keeps its own ratio, moment, design section, wall, element flag
    ''' and stage.
    ''' </summary>
    Public Sub DetermineCriticalWallOrWallement(ByRef iW As Integer, _
                                                      ByRef iD As Integer, _
                                                      ByRef IsWallElementB As Boolean, _
                                                      ByRef MyN As Integer, _
                                                      ByRef DS() As DesignSection, _
                                                      ByRef Item_Index() As Integer, _
                                                      ByRef Item_DS() As Integer, _
                                                      ByRef Item_IsWallElementB() As Boolean, _
                                                      ByRef STRmax_R As Double, _
                                                      ByRef iDSmax_R As Integer, _
                                                      ByRef iWmax_R As Integer, _
                                                      ByRef isWallElementBmax_R As Boolean, _
                                                      ByRef iST_MaxR As Integer, _
                                                      ByRef STRmax_L As Double, _
                                                      ByRef iDSmax_L As Integer, _
                                                      ByRef iWmax_L As Integer, _
                                                      ByRef isWallElementBmax_L As Boolean, _
                                                      ByRef iST_MaxL As Integer)
        Dim SLBindex As Integer
        Dim k As Integer
        ' Qmax_R and Qmax_L hold the absolute moment at each side's current governing point and
        ' decide the zero-capacity cases.
        Dim Qmax_R As Double = 0
        Dim Qmax_L As Double = 0
        STRmax_R = 0 'STRESS
        iDSmax_R = -1
        iWmax_R = -1
        isWallElementBmax_R = False

        STRmax_L = 0 'STRESS
        iDSmax_L = -1
        iWmax_L = -1
        isWallElementBmax_L = False

        On Error GoTo L0

        If IsWallElementB = False Then
            SLBindex = DS(iD).MyWallIndex(iW)
        Else
            SLBindex = DS(iD).WallElements(iW).WallProperty(MyN)
        End If

        Dim iCritIndexDS As Integer = -1

        Dim i, j As Integer
        Dim imax As Integer
        Dim iSt As Integer
        Dim Mval, Smax As Double
        Dim STR As Double
        imax = DS.GetUpperBound(0)

        For i = 0 To imax

            For j = 0 To DS(i).MyWall.GetUpperBound(0)

                If DS(i).MyWallIndex(j) = SLBindex Then
                    iCritIndexDS += 1

                    ReDim Preserve Item_Index(iCritIndexDS)
                    ReDim Preserve Item_DS(iCritIndexDS)
                    ReDim Preserve Item_IsWallElementB(iCritIndexDS)
                    Item_Index(iCritIndexDS) = j
                    Item_DS(iCritIndexDS) = i
                    Item_IsWallElementB(iCritIndexDS) = False
                    ' Scans every stage and every node row of M; M, MultR and MultL are indexed
                    ' (node, stage).
                    For iSt = 0 To DS(i).Stages.GetUpperBound(0)
                        For k = 0 To DS(i).MyWall(j).M.GetUpperBound(0)
                            If DS(i).MyWall(j).M(k, iSt) < 0 Then
                                Mval = DS(i).MyWall(j).MultR(k, iSt)
                                Smax = Math.Abs(DS(i).MyWall(j).M(k, iSt))
                                ' Zero capacity gives no ratio, so such a point is assigned ratio
                                ' 100 when its moment exceeds the moment at the current governing
                                ' point. For example, a point with M = -50 and MultR = 200 (ratio
                                ' 0.25) is replaced by a later point with M = -80 and MultR = 0,
                                ' giving STRmax_R = 100. After that, only a ratio above 100
                                ' replaces it.
                                If Mval = 0 Then
                                    If Smax > Qmax_R Then
                                        Qmax_R = Smax
                                        iDSmax_R = i
                                        iWmax_R = j
                                        isWallElementBmax_R = False
                                        STRmax_R = 100
                                        iST_MaxR = iSt
                                    End If
                                Else
                                    ' Divides demand by capacity; for example |M| = 150 and MultR
                                    ' = 200 give 0.75. A negative capacity gives a negative ratio,
                                    ' which cannot beat the starting value of 0.
                                    STR = Smax / Mval
                                    If STR > STRmax_R Then
                                        Qmax_R = Smax
                                        iDSmax_R = i
                                        iWmax_R = j
                                        isWallElementBmax_R = False
                                        STRmax_R = STR
                                        iST_MaxR = iSt
                                    End If
                                End If
                            Else
                                ' Zero moments land here and are checked against MultL; a zero
                                ' moment with nonzero capacity gives ratio 0, which does not
                                ' replace the starting value.
                                Mval = DS(i).MyWall(j).MultL(k, iSt)
                                Smax = Math.Abs(DS(i).MyWall(j).M(k, iSt))
                                If Mval = 0 Then
                                    If Smax > Qmax_L Then
                                        Qmax_L = Smax
                                        iDSmax_L = i
                                        iWmax_L = j
                                        isWallElementBmax_L = False
                                        STRmax_L = 100
                                        iST_MaxL = iSt
                                    End If
                                Else
                                    STR = Smax / Mval
                                    If STR > STRmax_L Then
                                        Qmax_L = Smax
                                        iDSmax_L = i
                                        iWmax_L = j
                                        isWallElementBmax_L = False
                                        STRmax_L = STR
                                        iST_MaxL = iSt
                                    End If
                                End If
                            End If
                        Next k

                    Next iSt
                End If
            Next j
            If DS(i).WallElements Is Nothing Then
                GoTo l1

            End If

            For j = 0 To DS(i).WallElements.GetUpperBound(0)

                ' Elements match if they use the section at any stage, and each is added once,
                ' unlike in the stored-ratio overload.
                If Array.IndexOf(DS(i).WallElements(j).WallProperty, SLBindex) >= 0 Then
                    iCritIndexDS += 1

                    ReDim Preserve Item_Index(iCritIndexDS)
                    ReDim Preserve Item_DS(iCritIndexDS)
                    ReDim Preserve Item_IsWallElementB(iCritIndexDS)

                    Item_Index(iCritIndexDS) = j
                    Item_DS(iCritIndexDS) = i
                    Item_IsWallElementB(iCritIndexDS) = True
                    For iSt = 0 To DS(i).Stages.GetUpperBound(0)
                        ' MI's first dimension bounds the loop over the J-end moments MJ, so MJ
                        ' must have at least that many node rows.
                        For k = 0 To DS(i).WallElements(j).MI.GetUpperBound(0)
                            If DS(i).WallElements(j).MJ(k, iSt) < 0 Then
                                Mval = DS(i).WallElements(j).MultR(k, iSt)
                                Smax = Math.Abs(DS(i).WallElements(j).MJ(k, iSt))
                                If Mval = 0 Then
                                    If Smax > Qmax_R Then
                                        Qmax_R = Smax
                                        iDSmax_R = i
                                        iWmax_R = j
                                        isWallElementBmax_R = True
                                        STRmax_R = 100
                                        iST_MaxR = iSt
                                    End If
                                Else
                                    STR = Smax / Mval
                                    If STR > STRmax_R Then
                                        Qmax_R = Smax
                                        iDSmax_R = i
                                        iWmax_R = j
                                        isWallElementBmax_R = True
                                        STRmax_R = STR
                                        iST_MaxR = iSt
                                    End If
                                End If
                            Else
                                Mval = DS(i).WallElements(j).MultL(k, iSt)
                                Smax = Math.Abs(DS(i).WallElements(j).MJ(k, iSt))
                                If Mval = 0 Then
                                    If Smax > Qmax_L Then
                                        Qmax_L = Smax
                                        iDSmax_L = i
                                        iWmax_L = j
                                        isWallElementBmax_L = True
                                        STRmax_L = 100
                                        iST_MaxL = iSt
                                    End If
                                Else
                                    STR = Smax / Mval
                                    If STR > STRmax_L Then
                                        Qmax_L = Smax
                                        iDSmax_L = i
                                        iWmax_L = j
                                        isWallElementBmax_L = True
                                        STRmax_L = STR
                                        iST_MaxL = iSt
                                    End If
                                End If
                            End If
                        Next k

                    Next iSt
                End If
            Next j
l1:
        Next i
' Reached both at the normal end and after an error. Indices are clamped to at least 0, so a
' search that found nothing returns design section 0 and wall 0. In that case STRmax_R or STRmax_L
' remains 0, and the stage outputs keep the caller's values.
L0:
        iDSmax_R = Math.Max(iDSmax_R, 0)
        iWmax_R = Math.Max(iWmax_R, 0)
        iDSmax_L = Math.Max(iDSmax_L, 0)
        iWmax_L = Math.Max(iWmax_L, 0)
    End Sub

#End Region

End Module
