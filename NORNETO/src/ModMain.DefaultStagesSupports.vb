' Builds the default construction stages, supports, tiebacks and struts for a design section and
' fills the global tieback and strut tables. SetUpDefaultStages fills the stage array with
' ground-surface polylines on each side of the wall, plus a long list of analysis defaults. In the
' demo build it makes four stages, and SetDefaultSupports then adds two tiebacks whose per-stage
' arrays match that stage count; their stage flags are set through ActivateSupportForStages and
' SetSupportEndFix. RedimMySupports and Redim_Support_Nstages size a support's per-stage arrays to
' the stage upper bound, so any stage index used on a support must stay within it.
' SetDefaultTiebacks and SetDefaultStruts overwrite the first three tieback entries and the first
' two strut entries, using the material tables, the unit system and the steel codes of
' DesignSections(0).
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports NORNETO.MODprojectInfo
Imports NORNETO.MOD_DesignSections
Imports NORNETO.MOD_Tiebacks
Imports NORNETO.MOD_Struts
Imports NORNETO.MOD_SoilCodes
Imports NORNETO.MOD_Materials
Imports NORNETO.MOD_SteelCodes
Imports NORNETO.MOD_SlopeStabl
Imports System.Drawing

Partial Module ModMain

    ''' <summary>
    ''' Replaces ST and sets Nstages1 to the upper bound of the new array, not to a count. In the
    ''' demo build this gives four stages (0 to 3) with Nstages1 = 3; otherwise it gives one stage,
    ''' with Nstages1 = 0.
    ''' </summary>
    Sub SetUpDefaultStages(ByRef ST() As Stage, ByRef Nstages1 As Integer, ByRef DS As DesignSection)
        Dim i As Integer
        Dim Nst As Integer = 0
        Nstages1 = 0
        If VersionDemo = True Then
            Nst = 3
            Nstages1 = Nst
        End If

        ' ReDim without Preserve discards every existing stage, so all stage data must be rebuilt
        ' below.
        ReDim ST(Nst)

        ' Each stage gets four left points, running from the project's left edge to the wall face,
        ' and four right points, running from the wall's back face (X + W) to the project's right
        ' edge.
        For i = 0 To Nst
            ReDim ST(i).SurfaceL(3)
            ReDim ST(i).SurfaceR(3)
            ST(i).Name = "Stage " & i
            ST(i).SurfaceL(0).X = DS.ProjectInfo.Left
            ST(i).SurfaceL(0).Y = DS.Surfaces(0).Pz(0)
            ' The inner left points sit at one third and two thirds of the span. Example: Left =
            ' -50 and wall X = 10 give X values of -30 and -10.
            ST(i).SurfaceL(1).X = System.Math.Round((DS.MyWall(0).X - ST(i).SurfaceL(0).X) / 3 + ST(i).SurfaceL(0).X, 2)
            ST(i).SurfaceL(2).X = System.Math.Round((DS.MyWall(0).X - ST(i).SurfaceL(0).X) * 2 / 3 + ST(i).SurfaceL(0).X, 2)
            ST(i).SurfaceL(3).X = DS.MyWall(0).X
            ST(i).SurfaceL(1).Y = DS.MyWall(0).Top
            ST(i).SurfaceL(2).Y = DS.MyWall(0).Top
            ST(i).SurfaceL(3).Y = DS.MyWall(0).Top
            ST(i).SurfaceR(0).X = DS.MyWall(0).X + DS.MyWall(0).W
            ST(i).SurfaceR(3).X = DS.ProjectInfo.Right
            ' The right side uses 1/3 and 0.66 of the span. Example: R0 = 11 and Right = 71 give
            ' 31 and 50.6 after rounding to two places.
            ST(i).SurfaceR(1).X = ST(i).SurfaceR(0).X + System.Math.Round((ST(i).SurfaceR(3).X - ST(i).SurfaceR(0).X) / 3, 2)
            ST(i).SurfaceR(2).X = ST(i).SurfaceR(0).X + System.Math.Round((ST(i).SurfaceR(3).X - ST(i).SurfaceR(0).X) * 0.66, 2)
            ' The right ground drops by 10 per stage, so stage i sits at Top - 10*i. With Top =
            ' 100, stage 2 sits at 80.
            ST(i).SurfaceR(0).Y = DS.MyWall(0).Top - 10 * i
            ST(i).SurfaceR(1).Y = DS.MyWall(0).Top - 10 * i
            ST(i).SurfaceR(2).Y = DS.MyWall(0).Top - 10 * i
            ST(i).SurfaceR(3).Y = DS.MyWall(0).Top - 10 * i
            ST(i).FlowNetIsCalculated = False
        Next i

        ' Demo-only reshaping of individual stages. Each block runs only when its stage index is
        ' within Nstages1.
        If VersionDemo = True Then
            Nst = 2

            If Nst <= Nstages1 Then
                ' Stage 2's left ground is raised 10 above the wall top, and points 0 and 1 are
                ' moved to that same level, which gives a flat left surface.
                ST(Nst).SurfaceL(2).X = -12
                ST(Nst).SurfaceL(2).Y = ST(Nst).SurfaceL(2).Y + 10
                ST(Nst).SurfaceL(1).Y = ST(Nst).SurfaceL(2).Y
                ST(Nst).SurfaceL(0).Y = ST(Nst).SurfaceL(2).Y

                Nst = 3

                If Nst <= Nstages1 Then
                    ST(Nst).SurfaceL(0).Y = ST(Nst).SurfaceL(0).Y
                    ST(Nst).SurfaceL(1).Y = ST(Nst).SurfaceL(1).Y
                    ST(Nst).SurfaceR(2).Y = ST(Nst).SurfaceR(2).Y
                    ST(Nst).SurfaceR(3).Y = ST(Nst).SurfaceR(3).Y

                    Nst = 4

                    If Nst <= Nstages1 Then
                        ST(Nst).SurfaceL(0).Y = ST(Nst).SurfaceL(0).Y + 15
                        ST(Nst).SurfaceL(1).Y = ST(Nst).SurfaceL(1).Y + 15
                        ST(Nst).SurfaceR(2).Y = ST(Nst).SurfaceR(2).Y - 10
                        ST(Nst).SurfaceR(3).Y = ST(Nst).SurfaceR(3).Y - 10
                    End If
                End If
            End If
        End If

        For Nst = 0 To Nstages1
            ' One entry per user soil code, so these arrays must be resized again if UserSoilCodes
            ' grows.
            ReDim ST(Nst).Mult_Codes(UserSoilCodes.GetUpperBound(0))
            ReDim ST(Nst).Mult_CodesIsIncluded(UserSoilCodes.GetUpperBound(0))
            ST(Nst).CustomSlopeSurface = Nothing
            ST(Nst).UseConventional = True
            ST(Nst).UseSprings = True
            ST(Nst).UseFE = False
            ST(Nst).Drive_Ka = True
            ST(Nst).Drive_Ko = False
            ST(Nst).Drive_Peck = False
            ST(Nst).Drive_KaTrapezoid = False
            ST(Nst).Drive_Ka_Mult = 1.3
            ST(Nst).Drive_Ka_Htri = 25
            ST(Nst).Drive_TwoStep_Rect = False
            ST(Nst).Drive_Custom = False
            ' In unit system 1 the two-step values are fixed. In any other system the base
            ' constants are scaled by the ratio of UnitConvert S factors and rounded to two
            ' places. The second constant is exactly half the first, matching the 0.024/0.012
            ' pair.
            If GeneralInfo.UnitSystem = 1 Then
                ST(Nst).Drive_TwoStep_RM1 = 0.024
                ST(Nst).Drive_TwoStep_RM2 = 0.012
            Else
                Dim ratio As Double
                ratio = UnitConvert(1).S / UnitConvert(GeneralInfo.UnitSystem - 1).S
                ST(Nst).Drive_TwoStep_RM1 = System.Math.Round(3.771653543307086 * ratio, 2)
                ST(Nst).Drive_TwoStep_RM2 = System.Math.Round(1.885826771653543 * ratio, 2)
            End If
            ST(Nst).Drive_Zero_BelowSubgrade = False
            ST(Nst).Drive_ForceKaBelowSubgrade = False
            ' Each pressure profile is a two-point line from the wall top down to the wall toe
            ' (Top - L). The P values are left at their default.
            ReDim ST(Nst).DR_PRESS.Y(1)
            ReDim ST(Nst).DR_PRESS.P(1)
            ST(Nst).DR_PRESS.Y(0) = DS.MyWall(0).Top
            ST(Nst).DR_PRESS.Y(1) = DS.MyWall(0).Top - DS.MyWall(0).L
            ReDim ST(Nst).UPRESSL.Y(1)
            ReDim ST(Nst).UPRESSL.P(1)
            ST(Nst).UPRESSL.Y(0) = DS.MyWall(0).Top
            ST(Nst).UPRESSL.Y(1) = DS.MyWall(0).Top - DS.MyWall(0).L
            ReDim ST(Nst).UPRESSR.Y(1)
            ReDim ST(Nst).UPRESSR.P(1)
            ST(Nst).UPRESSR.Y(0) = DS.MyWall(0).Top
            ST(Nst).UPRESSR.Y(1) = DS.MyWall(0).Top - DS.MyWall(0).L
            ST(Nst).Resist_Ko = False
            ST(Nst).Resist_Kp = True
            ST(Nst).Resist_Ko_Custom = False
            ST(Nst).Resist_Ko_M = 1.5
            ST(Nst).Resist_KpDIV = 1.5
            ST(Nst).Resist_KpMult = False
            ST(Nst).Resist_CaquotEquation = False
            ST(Nst).FreeEarth = True
            ST(Nst).FixedEarth = False
            ST(Nst).Multi_Auto = False
            ST(Nst).Multi_Fixed = True
            ST(Nst).Mutli_PreviousDx = False
            ST(Nst).Use_FS_PAS = True
            ST(Nst).Use_FS_ROT = True
            ST(Nst).Use_FS_Embed = True
            ST(Nst).UseWallFRA = False
            ST(Nst).UseWallFRP = False
            ST(Nst).UseWallKaC = False
            ST(Nst).UseWallKpC = False
            ST(Nst).UseWallAxial = False
            ST(Nst).UseWallFS = True
            ST(Nst).FS_STR_Wall = 1.7
            ST(Nst).AnalyzeSlopeStability = False
            ST(Nst).SlopeStabIsCalculated = False
            ST(Nst).EQ_Use = False
            ST(Nst).EQ_ax = 0
            ST(Nst).EQ_ay = 0
            ST(Nst).EQ_Method = 0
            ST(Nst).EQ_CodeIndex = 0
            ST(Nst).EQ_B = 0.75
            ST(Nst).EQ_St = 1
            ST(Nst).Clough_Calculate = True
            ST(Nst).Calculate_BasalFS = True
            ST(Nst).mElasticLoads = 1
            ST(Nst).SETTL_Calc = True
            ST(Nst).SETTL_nD = 20
            ST(Nst).SETTL_iFP = 4.5
            ST(Nst).SETTL_Spring_Clough = False
            ST(Nst).SETTL_DcminF = 0.35
            ST(Nst).SETTL_DsF = 1.4
            ST(Nst).SETTL_RAT_CANT = 1
            ST(Nst).SETTL_RAT_SUP_INPLACE = 0.85
            ST(Nst).SETTL_RAT_SUP_REMOVED = 1.1
            ST(Nst).mClay = 0.3
            ' Stages are laid out back to back from today: stage i starts 30*i days out and ends
            ' 30 days later. For example, stage 2 covers day 60 to day 90.
            ST(Nst).Stage_StartDate = Today.Date.AddDays(30 * Nst)
            ST(Nst).Stage_Duration = 30
            ST(Nst).Stage_EndDate = ST(Nst).Stage_StartDate.AddDays(30)
            ST(Nst).Stage_Overlap = 0
            ST(Nst).EQ_Fo = 0
            ST(Nst).EQ_R = 1
            ST(Nst).EQ_Gamma = 1
            ST(Nst).EQ_S = 1
            ST(Nst).EQ_DXallowDes = 0
            ST(Nst).EQ_aHbase = 0
            ST(Nst).EQ_aMax = 0
            ST(Nst).EQ_vMax = 0
            ST(Nst).EQ_VmaxByAmax = 0
            ST(Nst).EQ_Tc = 0
            ST(Nst).EQ_kFlag = 0
            ST(Nst).EQ_Kv_DH = 0
            ST(Nst).EQ_Kv_UH = 0
            ST(Nst).EQ_ZS = 0
            ST(Nst).EQ_Ubot = 0
            ST(Nst).EQ_Utop = 0
            ST(Nst).EQ_Zbot = 0
            ST(Nst).EQ_Ztop = 0
            ST(Nst).EQ_UseCodeAx = False
            ST(Nst).EQ_SoilType = "None"
            ST(Nst).EQ_WallIsRigid = False
            ST(Nst).EQ_ITA_alpha = 0
            ST(Nst).EQ_ITA_Us = 0
            ST(Nst).EQ_ITA_beta = 0
            ST(Nst).EQ_UseCustomHwall = False
            ST(Nst).EQ_UseWallInertia = False
            ST(Nst).IncludeInReport = True
            ST(Nst).UseNetWaterForceMethod = True
            ST(Nst).UndrainedAnalysis = 2
            ST(Nst).UseMaxPassivePressure = False
            ST(Nst).PassiveMaxPressure = 3
            ST(Nst).PARATIE_UseConventionalFS = False
            ST(Nst).STRIP_UseParatie = True
            ST(Nst).STRIP_BETA = 45
            ST(Nst).UseWedgeOptimization = True
            ST(Nst).Wedge_ForceACT = False
            ST(Nst).Wedge_ForcePAS = False
            ST(Nst).Wedge_ACT_DX = 0.25
            ST(Nst).Wedge_PAS_DX = 0.25
            ST(Nst).Wedge_ACTmax = 1.25
            ST(Nst).Wedge_ACTmin = 0.75
            ST(Nst).Wedge_PASmax = 1.25
            ST(Nst).Wedge_PASmin = 0.75
            ST(Nst).Use_UserTiebackSTRFS = False
            ST(Nst).FS_TiebackSTR = 0.6
            ST(Nst).UseDifferentCenterWaterEL = False
            ST(Nst).IncludeWallFrictionForClays = False
            ST(Nst).IncludeInReport = True
            ST(Nst).SlopeCharacterize = 0
            ST(Nst).FSslopeMinSuggested = -1
            ' Any exception while constructing the sliding surface is swallowed, so the loop still
            ' initialises the remaining stages.
            Try
                ST(Nst).SlopeSur = New SlidingSurface
            Catch exb As Exception

            End Try

        Next Nst

        ' Statistical settings belong to the design section, not to a stage, so they are set once
        ' after the loop.
        DS.STAT_Use = False
        DS.STAT_nITER = 400
        DS.STAT_Confidence = 95
        DS.STAT_AutoSTRconfidence = False

        ' In the demo build the project top is set 20 above the left ground at its project-left
        ' point. It is copied to both info records so that GeneralInfo, MyInfo and ProjectInfo
        ' agree.
        If VersionDemo = True Then
            GeneralInfo.Top = (ST(0).SurfaceL(0).Y + 20)
            DS.MyInfo.Top = GeneralInfo.Top
            DS.ProjectInfo.Top = GeneralInfo.Top
        End If


    End Sub
    ''' <summary>
    ''' Returns without touching SP outside the demo build. In the demo build it replaces SP with
    ''' two tiebacks whose per-stage arrays have nStages1 + 1 entries, so nStages1 must be the stage
    ''' upper bound.
    ''' </summary>
    Sub SetDefaultSupports(ByRef SP() As Support, ByVal nStages1 As Integer, ByRef DS As DesignSection)
        If VersionDemo = False Then Exit Sub

        ReDim SP(1)

        Dim j1, Ustages As Integer

        j1 = 0
        ' Two supports on the wall's back face: support 0 at Z = 90 with free length 40, and
        ' support 1 at Z = 80 with free length 35.
        Do
            SP(j1).Type = SupportType.Tieback
            SP(j1).Index = 0
            SP(j1).WallIndex = 0
            SP(j1).X = DS.MyWall(0).X + DS.MyWall(0).W
            SP(j1).Z = 90 - 10 * j1

            SP(j1).S = 10

            SP(j1).Angle = 30

            ReDim SP(j1).IsFixedatWall(nStages1)
            ReDim SP(j1).IsFixedatEnd(nStages1)
            ReDim SP(j1).IsActive(nStages1)
            ReDim SP(j1).Fx(nStages1)
            ReDim SP(j1).IsPrestressed(nStages1)
            ReDim SP(j1).Prestress(nStages1)
            ReDim SP(j1).AutoLength(nStages1)
            ReDim SP(j1).Pall(nStages1)
            ReDim SP(j1).PallGEO(nStages1)
            ReDim SP(j1).PallSTR(nStages1)
            ReDim SP(j1).Pult(nStages1)
            ReDim SP(j1).PultGEO(nStages1)
            ReDim SP(j1).PultSTR(nStages1)
            ReDim SP(j1).ResultsExist(nStages1)
            ReDim SP(j1).StressCheck(nStages1)

            SP(j1).WallIndexEnd = -1

            SP(j1).EI = 100000
            SP(j1).EA = 100000
            SP(j1).Lfree = 40 - j1 * 5
            SP(j1).Lfix = 30
            SP(j1).Kx = 0

            j1 = j1 + 1
        Loop Until j1 > 1

        ' Each call clears every stage first, then activates a support from its start stage
        ' through nStages1. With nStages1 = 3, support 0 is active in stages 2 and 3 and support 1
        ' only in stage 3. If nStages1 is below the start stage, that support stays inactive
        ' everywhere.
        ActivateSupportForStages(SP(0), True, True, 2, nStages1, nStages1)
        ActivateSupportForStages(SP(1), True, True, 3, nStages1, nStages1)

        For j1 = 0 To 1
            ' Both tiebacks are set fixed at their far end in every stage, from 0 through
            ' nStages1.
            SetSupportEndFix(SP(j1), True, True, 0, nStages1, nStages1)
        Next j1

    End Sub
    ''' <summary>
    ''' Replaces DS.Supports with one default tieback at Z = 92. Its per-stage arrays get one entry
    ''' per existing stage of DS, so DS.Stages must already be dimensioned. Any previous supports
    ''' and their results are lost.
    ''' </summary>
    Sub RedimMySupports(ByRef DS As DesignSection)

        ReDim DS.Supports(0)
        Dim j1, Nst, Ustages As Integer

        Nst = DS.Stages.GetUpperBound(0)
        j1 = 0
        ' The Do loop body runs once, because j1 becomes 1 and the test j1 > 0 then ends it.
        Do
            DS.Supports(j1).Type = SupportType.Tieback
            DS.Supports(j1).Index = 0
            DS.Supports(j1).WallIndex = 0
            DS.Supports(j1).X = DS.MyWall(0).X + DS.MyWall(0).W
            DS.Supports(j1).Z = 92 - 10 * j1

            DS.Supports(j1).S = 10

            DS.Supports(j1).Angle = 30

            ' Every array is re-created, so per-stage flags start False and results start at their
            ' defaults.
            ReDim DS.Supports(j1).IsFixedatWall(Nst)
            ReDim DS.Supports(j1).IsFixedatEnd(Nst)
            ReDim DS.Supports(j1).IsActive(Nst)
            ReDim DS.Supports(j1).Fx(Nst)
            ReDim DS.Supports(j1).IsPrestressed(Nst)
            ReDim DS.Supports(j1).Prestress(Nst)
            ReDim DS.Supports(j1).AutoLength(Nst)
            ReDim DS.Supports(j1).Pall(Nst)
            ReDim DS.Supports(j1).Pult(Nst)
            ReDim DS.Supports(j1).PallSTR(Nst)
            ReDim DS.Supports(j1).PallGEO(Nst)
            ReDim DS.Supports(j1).PultSTR(Nst)
            ReDim DS.Supports(j1).PultGEO(Nst)
            ReDim DS.Supports(j1).ResultsExist(Nst)
            ReDim DS.Supports(j1).TreatSlabAsPlug(Nst)
            ReDim DS.Supports(j1).ThermalE(Nst)
            ReDim DS.Supports(j1).uBottom(Nst)
            ReDim DS.Supports(j1).ML(Nst)
            ReDim DS.Supports(j1).MR(Nst)
            ReDim DS.Supports(j1).MCFactored(Nst)
            ReDim DS.Supports(j1).MLfactored(Nst)
            ReDim DS.Supports(j1).MRfactored(Nst)
            ReDim DS.Supports(j1).MxULTtop(Nst)
            ReDim DS.Supports(j1).VL(Nst)
            ReDim DS.Supports(j1).VR(Nst)
            ReDim DS.Supports(j1).VLfactored(Nst)
            ReDim DS.Supports(j1).VRfactored(Nst)
            ReDim DS.Supports(j1).VultL(Nst)
            ReDim DS.Supports(j1).VultR(Nst)

            DS.Supports(j1).EI = 100000
            DS.Supports(j1).EA = 100000
            DS.Supports(j1).Lfree = 40 - j1 * 5
            DS.Supports(j1).Lfix = 30

            j1 = j1 + 1
        Loop Until j1 > 0


    End Sub

    ''' <summary>
    ''' Same defaults as the DS-only overload, but written into the caller's SP array rather than
    ''' into DS.Supports. DS supplies only the wall position and the stage count.
    ''' </summary>
    Sub RedimMySupports(ByRef SP() As Support, ByRef DS As DesignSection)

        ReDim SP(0)
        Dim j1, Nst, Ustages As Integer

        Nst = DS.Stages.GetUpperBound(0)
        j1 = 0
        Do
            SP(j1).Type = SupportType.Tieback
            SP(j1).Index = 0
            SP(j1).WallIndex = 0
            SP(j1).X = DS.MyWall(0).X + DS.MyWall(0).W
            SP(j1).Z = 92 - 10 * j1

            SP(j1).S = 10

            SP(j1).Angle = 30

            ReDim SP(j1).IsFixedatWall(Nst)
            ReDim SP(j1).IsFixedatEnd(Nst)
            ReDim SP(j1).IsActive(Nst)
            ReDim SP(j1).Fx(Nst)
            ReDim SP(j1).IsPrestressed(Nst)
            ReDim SP(j1).Prestress(Nst)
            ReDim SP(j1).AutoLength(Nst)
            ReDim SP(j1).Pall(Nst)
            ReDim SP(j1).Pult(Nst)
            ReDim SP(j1).PallSTR(Nst)
            ReDim SP(j1).PallGEO(Nst)
            ReDim SP(j1).PultSTR(Nst)
            ReDim SP(j1).PultGEO(Nst)
            ReDim SP(j1).ResultsExist(Nst)
            ReDim SP(j1).TreatSlabAsPlug(Nst)
            ReDim SP(j1).ThermalE(Nst)
            ReDim SP(j1).uBottom(Nst)
            ReDim SP(j1).ML(Nst)
            ReDim SP(j1).MR(Nst)
            ReDim SP(j1).MCFactored(Nst)
            ReDim SP(j1).MLfactored(Nst)
            ReDim SP(j1).MRfactored(Nst)
            ReDim SP(j1).MxULTtop(Nst)
            ReDim SP(j1).VL(Nst)
            ReDim SP(j1).VR(Nst)
            ReDim SP(j1).VLfactored(Nst)
            ReDim SP(j1).VRfactored(Nst)
            ReDim SP(j1).VultL(Nst)
            ReDim SP(j1).VultR(Nst)

            SP(j1).EI = 100000
            SP(j1).EA = 100000
            SP(j1).Lfree = 40 - j1 * 5
            SP(j1).Lfix = 30

            j1 = j1 + 1
        Loop Until j1 > 0


    End Sub
    ''' <summary>
    ''' Re-creates every per-stage array of S with nST + 1 entries and resets Type and Index. It
    ''' sets WallIndex from Windex and leaves position, stiffness and lengths untouched. All
    ''' per-stage flags and results are cleared, so stage activation has to be applied again
    ''' afterwards.
    ''' </summary>
    Sub Redim_Support_Nstages(ByRef S As Support, ByVal nST As Integer, ByVal Windex As Integer)
        Dim j1, Ustages As Integer

        Nst = nST
        j1 = 0
        ' The loop body runs once, since the Until test j1 > 0 holds after the first pass.
        Do
            S.Type = SupportType.Tieback
            S.Index = 0
            S.WallIndex = Windex

            ReDim S.MxALL(Nst)
            ReDim S.MxULT(Nst)
            ReDim S.MyALL(Nst)
            ReDim S.MyULT(Nst)

            ReDim S.IsFixedatWall(Nst)
            ReDim S.IsFixedatEnd(Nst)
            ReDim S.IsActive(Nst)
            ReDim S.Fx(Nst)
            ReDim S.M(Nst)
            ReDim S.Flat(Nst)
            ReDim S.FS_ULT(Nst)
            ReDim S.FS_GEO(Nst)
            ReDim S.ThermalE(Nst)
            ReDim S.TreatSlabAsPlug(Nst)
            ReDim S.uBottom(Nst)
            ReDim S.IsPrestressed(Nst)
            ReDim S.Prestress(Nst)
            ReDim S.AutoLength(Nst)
            ReDim S.Pall(Nst)
            ReDim S.Pult(Nst)
            ReDim S.PallSTR(Nst)
            ReDim S.PallGEO(Nst)
            ReDim S.PultSTR(Nst)
            ReDim S.PultGEO(Nst)
            ReDim S.ResultsExist(Nst)
            ReDim S.wL(Nst)
            ReDim S.ML(Nst)
            ReDim S.MR(Nst)
            ReDim S.MCFactored(Nst)
            ReDim S.MLfactored(Nst)
            ReDim S.MRfactored(Nst)
            ReDim S.MxULTtop(Nst)
            ReDim S.VL(Nst)
            ReDim S.VR(Nst)
            ReDim S.VLfactored(Nst)
            ReDim S.VRfactored(Nst)
            ReDim S.VultL(Nst)
            ReDim S.VultR(Nst)

            ReDim S.CapSTRcalc(Nst)
            ReDim S.CapGEOcalc(Nst)

            j1 = j1 + 1
        Loop Until j1 > 0

    End Sub
    ''' <summary>
    ''' With ResetAll, clears IsActive and AutoLength over the full range of IsActive, so AutoLength
    ''' must be at least as long as IsActive. It then writes State into IsActive from StartStage
    ''' through EndStage. Indices above the array's upper bound raise an out-of-range exception. If
    ''' StartStage &gt; EndStage, no stage is changed after the reset.
    ''' </summary>
    Sub ActivateSupportForStages(ByRef MySP As Support, ByVal State As Boolean, ByVal ResetAll As Boolean, ByVal StartStage As Integer, ByVal EndStage As Integer, ByVal Nst As Integer)

        Dim k, NumSupports1, Ustages As Integer

        If ResetAll = True Then
            For k = 0 To MySP.IsActive.GetUpperBound(0)
                MySP.IsActive(k) = False
                MySP.AutoLength(k) = False
            Next k
        End If

        For k = StartStage To EndStage
            MySP.IsActive(k) = State
        Next
    End Sub
    ''' <summary>
    ''' Works like ActivateSupportForStages but on IsFixedatEnd. The reset loop is bounded by the
    ''' IsActive length, which relies on both arrays having been dimensioned to the same stage
    ''' count.
    ''' </summary>
    Sub SetSupportEndFix(ByRef MySP As Support, ByVal State As Boolean, ByVal ResetAll As Boolean, ByVal StartStage As Integer, ByVal EndStage As Integer, ByVal Nst As Integer)

        Dim k, NumSupports1, Ustages As Integer

        If ResetAll = True Then
            For k = 0 To MySP.IsActive.GetUpperBound(0)
                MySP.IsFixedatEnd(k) = False
            Next k
        End If

        For k = StartStage To EndStage
            MySP.IsFixedatEnd(k) = State
        Next
    End Sub
    ''' <summary>
    ''' Keeps the Tiebacks array at exactly three entries; any entries beyond index 2 are dropped.
    ''' Every listed field of those three entries is then overwritten with defaults based on the
    ''' unit system in MyI.
    ''' </summary>
    Sub SetDefaultTiebacks(ByRef MyI As MODprojectInfo.ProjectInformation)

        ReDim Preserve Tiebacks(2)
        Dim k As Integer

        For k = 0 To 2
            Tiebacks(k).StrandColor = Color.Black
            Tiebacks(k).Name = "Tieback " & k

            Tiebacks(k).FixColor = Color.LightGray
            Tiebacks(k).Dfix = 4
            ' The default diameter is 4 in unit system 1. In any other system it is 15 divided by
            ' that system's Dx conversion factor, rounded to three places.
            If MyI.UnitSystem > 1 Then Tiebacks(k).Dfix = Math.Round(15 / UnitConvert(MyI.UnitSystem - 1).Dx, 3)
            ' The circular area uses pi*D^2/4. For example, D = 4 gives 12.566.
            Tiebacks(k).Afix = Math.Round((Math.PI * Tiebacks(k).Dfix ^ 2) / 4, 3)

            Tiebacks(k).Dstrand = 0.6
            If MyI.UnitSystem > 1 Then Tiebacks(k).Dstrand = Math.Round(1.37 / UnitConvert(MyI.UnitSystem - 1).Dx, 3)
            ' The default strand diameter of 0.6 gives an area of 0.283. Tieback k has 4 + k
            ' strands, so the free area is 1.13 for k = 0 and 1.7 for k = 2.
            Tiebacks(k).Astrand = Math.Round((Math.PI * Tiebacks(k).Dstrand ^ 2) / 4, 3)
            Tiebacks(k).Nstrands = 4 + k
            Tiebacks(k).Afree = Math.Round(Tiebacks(k).Astrand * Tiebacks(k).Nstrands, 2)
            ' The material values come from the last entry of the rebar and concrete tables, and
            ' ConcMatIndex and RebarMatIndex below point to those same entries.
            Tiebacks(k).Efree = RebarSteel(RebarSteel.GetUpperBound(0)).E
            Tiebacks(k).FSgeo = 1.5
            Tiebacks(k).FmaxGEO = 0
            Tiebacks(k).FallGEO = 0

            Tiebacks(k).Efix = Concrete(Concrete.GetUpperBound(0)).E
            Tiebacks(k).Fy = RebarSteel(RebarSteel.GetUpperBound(0)).Ft(0)
            Tiebacks(k).Fc = Concrete(Concrete.GetUpperBound(0)).Fc


            ' Capacities use the allowable and ultimate support steel codes of DesignSections(0).
            ' TiebackFmax is called only after the strand, fixed-length and material fields are
            ' filled, because it receives the tieback record as built so far.
            Tiebacks(k).AllSTR = SteelCodes(DesignSections(0).MySupportSteelCodeALL).Rtb
            Tiebacks(k).Fmax = Math.Round(MOD_Tiebacks.TiebackFmax(Tiebacks(k), MyI, SteelCodes(DesignSections(0).MySupportSteelCodeULT).Rtb), 2)
            Tiebacks(k).Fall = Math.Round(MOD_Tiebacks.TiebackFmax(Tiebacks(k), MyI, Tiebacks(k).AllSTR), 2)
            Tiebacks(k).Pressure = 10
            Tiebacks(k).IsPressured = False
            Tiebacks(k).UseC_mult = False
            Tiebacks(k).UseDFR_mult = False
            Tiebacks(k).Cmult = 2
            Tiebacks(k).DFRmult = 3
            Tiebacks(k).Clim1 = 1
            Tiebacks(k).Clim2 = 2
            Tiebacks(k).aC1 = 0.8
            Tiebacks(k).aC2 = 0.5
            Tiebacks(k).UseAdhesionFactors = False
            Tiebacks(k).ConcMatIndex = Concrete.GetUpperBound(0)
            Tiebacks(k).RebarMatIndex = RebarSteel.GetUpperBound(0)
            Tiebacks(k).UseWire = True

        Next k
    End Sub
    ''' <summary>
    ''' Rebuilds two default pipe struts from Steel(0) and the unit conversion factors in MyI. The
    ''' section properties are rounded according to the GeneralInfo rounding settings.
    ''' </summary>
    Sub SetDefaultStruts(ByRef MyI As MODprojectInfo.ProjectInformation)

        ReDim Preserve Struts(1)    'PUT IN TO KEEP FROM OVERWRITING EXISTING RAKORS ON AN ADD

        Dim k As Integer
        For k = 0 To 1
            Struts(k).Name = "Strut " & k
            Struts(k).IsPipe = True
            Struts(k).IsBeam = False
            Struts(k).IsCustom = False
            Struts(k).IsComposite = False
            Struts(k).MyColor = Color.LightGray
            Struts(k).Rotation = 0
            Struts(k).E = Steel(0).E
            Struts(k).IsFlat = True
            ' Strut 0 is a 30 pipe with 0.5 wall thickness and strut 1 is a 36 pipe with 0.75. The
            ' Section names become "PP30x0.5" and "PP36x0.75".
            Struts(k).D = 30 + 6 * k
            Struts(k).tP = 0.5 + 0.25 * k
            Struts(k).Sxx = MOD_Struts.PipeSxx(Struts(k).D, Struts(k).tP, GeneralInfo.RoundSX)
            ' A pipe is symmetric, so the y-axis modulus and inertia equal the x-axis values.
            Struts(k).Syy = Struts(k).Sxx
            Struts(k).A = MOD_Struts.PipeA(Struts(k).D, Struts(k).tP, GeneralInfo.RoundA)
            Struts(k).Ixx = MOD_Struts.PipeI(Struts(k).D, Struts(k).tP, GeneralInfo.RoundIX)
            Struts(k).Iyy = MOD_Struts.PipeI(Struts(k).D, Struts(k).tP, GeneralInfo.RoundIX)
            ' The shape fields used for beam sections are all set to 1 for these pipe struts.
            Struts(k).bf = 1
            Struts(k).tf = 1
            Struts(k).tw = 1
            Struts(k).T = 1
            Struts(k).k = 1
            Struts(k).J = 1
            ' The radius of gyration is sqrt(I/A), and it is the same about both axes for a pipe.
            Struts(k).rX = System.Math.Sqrt(Struts(k).Ixx / Struts(k).A)
            Struts(k).rY = Struts(k).rX
            Struts(k).W = Struts(k).A / MyI.ConvAE * Steel(0).g
            Struts(k).Fy = Steel(0).Ft(0)
            ' The capacity is 0.9 times yield times area, converted with ConvE and ConvAE. The
            ' allowable force is then 66 percent of that capacity.
            Struts(k).Fmax = 0.9 * Struts(k).Fy * Struts(k).A * MyI.ConvE * MyI.ConvAE
            Struts(k).Fall = 0.66 * Struts(k).Fmax
            Struts(k).Section = "PP" & Struts(k).D & "x" & Struts(k).tP
            Struts(k).SteelMatIndex = 0
            Struts(k).ConcMatIndex = 0
        Next k

    End Sub
End Module
