' Copies one Stage's calculation settings into another Stage, field by field. Most fields are
' plain assignments. Three flags decide whether the soil code selections, the custom pressure
' profiles and the custom slope surfaces also come from the source. Where arrays are copied, the
' target gets new arrays, which are then filled element by element, so it never holds the source's
' array objects. Failed array copies are caught and the target arrays are given fallback sizes
' instead of raising an error.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports DEEPEX

Partial Module ModMain
    ''' <summary>
    ''' ST1 is the source and ST2 the target. The three Boolean flags are only read here. When a
    ''' flag is False, the matching group on ST2 is left as it was, apart from the soil code array
    ''' resizing below.
    ''' </summary>
    Public Sub CopyStage_Methods(ByRef ST1 As Stage, ByRef ST2 As Stage, ByRef CopySoilCodeOptionsB As Boolean, ByRef CopyCustomPressuresB As Boolean, ByRef CopyCustomSlopeSurfaces As Boolean)

        ' These scalar options do not depend on each other, so their order does not matter. A new
        ' Stage field is not copied unless it is added to this list.
        ST2.AnalyzeSlopeStability = ST1.AnalyzeSlopeStability
        ST2.Calculate_BasalFS = ST1.Calculate_BasalFS
        ST2.Clough_Calculate = ST1.Clough_Calculate
        ST2.Converge = ST1.Converge
        ST2.Drive_Custom = ST1.Drive_Custom
        ST2.Drive_ForceKaBelowSubgrade = ST1.Drive_ForceKaBelowSubgrade
        ST2.Drive_Ka = ST1.Drive_Ka
        ST2.Drive_Ka_Htri = ST1.Drive_Ka_Htri
        ST2.Drive_Ka_HtriBot = ST1.Drive_Ka_HtriBot
        ST2.Drive_Ka_Mult = ST1.Drive_Ka_Mult
        ST2.Drive_KaTrapezoid = ST1.Drive_KaTrapezoid
        ST2.Drive_Ko = ST1.Drive_Ko
        ST2.Drive_Peck = ST1.Drive_Peck
        ST2.Drive_TwoStep_Rect = ST1.Drive_TwoStep_Rect
        ST2.Drive_TwoStep_RM1 = ST1.Drive_TwoStep_RM1
        ST2.Drive_TwoStep_RM2 = ST1.Drive_TwoStep_RM2
        ST2.Drive_Zero_BelowSubgrade = ST1.Drive_Zero_BelowSubgrade
        ST2.mClay = ST1.mClay
        ST2.Drive_FHWA = ST1.Drive_FHWA
        ST2.FixedEarth = ST1.FixedEarth
        ST2.FreeEarth = ST1.FreeEarth
        ST2.FS_STR_Wall = ST1.FS_STR_Wall
        ST2.Multi_Auto = ST1.Multi_Auto
        ST2.Multi_DistributeF = ST1.Multi_DistributeF
        ST2.Multi_Fixed = ST1.Multi_Fixed
        ST2.Mutli_PreviousDx = ST1.Mutli_PreviousDx
        ST2.Resist_Ko = ST1.Resist_Ko
        ST2.Resist_Ko_Custom = ST1.Resist_Ko_Custom
        ST2.Resist_Ko_M = ST1.Resist_Ko_M
        ST2.Resist_Kp = ST1.Resist_Kp
        ST2.Resist_KpDIV = ST1.Resist_KpDIV
        ST2.Resist_KpMult = ST1.Resist_KpMult
        ' The schedule fields are copied too, so the target ends up with the same duration,
        ' overlap, start and end values as the source.
        ST2.Stage_Duration = ST1.Stage_Duration
        ST2.Stage_EndDate = ST1.Stage_EndDate
        ST2.Stage_Overlap = ST1.Stage_Overlap
        ST2.Stage_StartDate = ST1.Stage_StartDate
        ST2.UndrainedAnalysis = ST1.UndrainedAnalysis
        ST2.Use_FS_Embed = ST1.Use_FS_Embed
        ST2.Use_FS_PAS = ST1.Use_FS_PAS
        ST2.Use_FS_ROT = ST1.Use_FS_ROT
        ST2.UseAutoSchedule = ST1.UseAutoSchedule
        ST2.UseConventional = ST1.UseConventional
        ST2.UseCost = ST1.UseCost
        ST2.UseFE = ST1.UseFE
        ST2.UseSprings = ST1.UseSprings
        ST2.UseWallAxial = ST1.UseWallAxial
        ST2.UseWallFRA = ST1.UseWallFRA
        ST2.UseWallFRP = ST1.UseWallFRP
        ST2.UseWallFS = ST1.UseWallFS
        ST2.UseWallKaC = ST1.UseWallKaC
        ST2.UseWallKpC = ST1.UseWallKpC
        ST2.Resist_UseCaquot = ST1.Resist_UseCaquot
        ST2.Resist_CaquotEquation = ST1.Resist_CaquotEquation

        ' The settlement options are copied as a group, including the Clough factors used with
        ' them.
        ST2.SETTL_Calc = ST1.SETTL_Calc
        ST2.SETTL_DcminF = ST1.SETTL_DcminF
        ST2.SETTL_DsF = ST1.SETTL_DsF
        ST2.SETTL_nD = ST1.SETTL_nD
        ST2.SETTL_Spring_Clough = ST1.SETTL_Spring_Clough
        ST2.SETTL_SupportsArePermanent = ST1.SETTL_SupportsArePermanent
        ST2.SETTL_iFP = ST1.SETTL_iFP
        ST2.Clough_Factors = ST1.Clough_Factors
        ST2.SETTL_RAT_CANT = ST1.SETTL_RAT_CANT
        ST2.SETTL_RAT_SUP_INPLACE = ST1.SETTL_RAT_SUP_INPLACE
        ST2.SETTL_RAT_SUP_REMOVED = ST1.SETTL_RAT_SUP_REMOVED

        ST2.STRIP_UseParatie = ST1.STRIP_UseParatie
        ST2.STRIP_BETA = ST1.STRIP_BETA
        ST2.Use_Zcut = ST1.Use_Zcut
        ST2.Zcut = ST1.Zcut

        ST2.UseSimpleSpanMoments = ST1.UseSimpleSpanMoments

        Dim I As Integer, N As Integer
        ' Copying the soil code options also copies the per-code arrays. The Case, Index, Use and
        ' UseMultipleCodes values are assigned before the Try, so they still reach ST2 if the
        ' array copy fails.
        If CopySoilCodeOptionsB = True Then
            ST2.SoilCode_Case = ST1.SoilCode_Case
            ST2.SoilCode_Index = ST1.SoilCode_Index
            ST2.SoilCode_Use = ST1.SoilCode_Use
            ST2.UseMultipleCodes = ST1.UseMultipleCodes

            Try
                ' The size comes from Mult_Codes alone. For example, an upper bound of 4 gives
                ' both target arrays indexes 0 to 4 (five entries). If Mult_Codes is Nothing, or
                ' Mult_CodesIsIncluded is shorter, the exception sends control to the Catch.
                N = ST1.Mult_Codes.GetUpperBound(0)
                ReDim ST2.Mult_Codes(N)
                ReDim ST2.Mult_CodesIsIncluded(N)
                For I = 0 To N
                    ST2.Mult_Codes(I) = ST1.Mult_Codes(I)
                    ST2.Mult_CodesIsIncluded(I) = ST1.Mult_CodesIsIncluded(I)
                Next
            Catch ex As Exception
                ' Fallback: the target arrays are resized to match the global user soil code list.
                ' ReDim Preserve keeps whatever entries already fit and gives new slots default
                ' values.
                N = MOD_SoilCodes.UserSoilCodes.GetUpperBound(0)
                ReDim Preserve ST2.Mult_Codes(N)
                ReDim Preserve ST2.Mult_CodesIsIncluded(N)
            End Try
        Else
            Try
                ' Even when the selections are not copied, the target's arrays are still resized
                ' to the length of the user soil code list. If that list is missing, the exception
                ' is swallowed and the arrays stay as they were.
                N = MOD_SoilCodes.UserSoilCodes.GetUpperBound(0)
                ReDim Preserve ST2.Mult_Codes(N)
                ReDim Preserve ST2.Mult_CodesIsIncluded(N)
            Catch ex As Exception

            End Try
        End If

        ST2.mElasticLoads = ST1.mElasticLoads
        ST2.Resist_UseLancellotta = ST1.Resist_UseLancellotta

        ' The seismic settings follow. They are plain scalar copies, like the options above.
        ST2.EQ_ax = ST1.EQ_ax
        ST2.EQ_ay = ST1.EQ_ay
        ST2.EQ_UseCodeAx = ST1.EQ_UseCodeAx
        ST2.EQ_CodeIndex = ST1.EQ_CodeIndex
        ST2.EQ_Hexc = ST1.EQ_Hexc
        ST2.EQ_Method = ST1.EQ_Method
        ST2.EQ_Use = ST1.EQ_Use
        ST2.EQ_B = ST1.EQ_B
        ST2.EQ_kFlag = ST1.EQ_kFlag
        ST2.EQ_Ru = ST1.EQ_Ru
        ST2.EQ_Ubot = ST1.EQ_Ubot
        ST2.EQ_Utop = ST1.EQ_Utop
        ST2.EQ_Zbot = ST1.EQ_Zbot
        ST2.EQ_Ztop = ST1.EQ_Ztop
        ST2.EQ_aHbase = ST1.EQ_aHbase
        ST2.EQ_aMax = ST1.EQ_aMax
        ST2.EQ_DXallowDes = ST1.EQ_DXallowDes
        ST2.EQ_Gamma = ST1.EQ_Gamma
        ST2.EQ_R = ST1.EQ_R
        ST2.EQ_kH = ST1.EQ_kH
        ST2.EQ_Kv_DH = ST1.EQ_Kv_DH
        ST2.EQ_S = ST1.EQ_S
        ST2.EQ_St = ST1.EQ_St
        ST2.EQ_Tc = ST1.EQ_Tc
        ST2.EQ_vMax = ST1.EQ_vMax
        ST2.EQ_VmaxByAmax = ST1.EQ_VmaxByAmax
        ST2.EQ_ZS = ST1.EQ_ZS
        ST2.EQ_Fo = ST1.EQ_Fo
        ST2.EQ_UseCodeAx = ST1.EQ_UseCodeAx
        ST2.EQ_SoilType = ST1.EQ_SoilType
        ST2.EQ_WallIsRigid = ST1.EQ_WallIsRigid
        ST2.EQ_Rmethod = ST1.EQ_Rmethod
        ST2.EQ_ITA_alpha = ST1.EQ_ITA_alpha
        ST2.EQ_ITA_beta = ST1.EQ_ITA_beta
        ST2.EQ_ITA_Us = ST1.EQ_ITA_Us
        ST2.EQ_UseWallInertia = ST1.EQ_UseWallInertia
        ST2.EQ_UseCustomHwall = ST1.EQ_UseCustomHwall

        ST2.EQ_Hwall = ST1.EQ_Hwall

        ST2.UseNetWaterForceMethod = ST1.UseNetWaterForceMethod

        ST2.Use50PerCentLimitStiffProfiles = ST1.Use50PerCentLimitStiffProfiles

        ST2.EQ_HydroDynamic_UsePressures = ST1.EQ_HydroDynamic_UsePressures

        ' Next come the tieback safety factors, the passive pressure cap and the wedge search
        ' limits, also copied as plain values.
        ST2.Use_UserTiebackGEOFS = ST1.Use_UserTiebackGEOFS
        ST2.FS_TiebackGEO = ST1.FS_TiebackGEO
        ST2.Use_UserTiebackSTRFS = ST1.Use_UserTiebackSTRFS
        ST2.FS_TiebackSTR = ST1.FS_TiebackSTR
        ST2.PassiveMaxPressure = ST1.PassiveMaxPressure
        ST2.UseMaxPassivePressure = ST1.UseMaxPassivePressure
        ST2.UseElasticityRigidityEquations = ST1.UseElasticityRigidityEquations
        ST2.PARATIE_UseConventionalFS = ST1.PARATIE_UseConventionalFS
        ST2.UseLongTermConditions = ST1.UseLongTermConditions
        ST2.UseWedgeOptimization = ST1.UseWedgeOptimization
        ST2.Wedge_PAS_DX = ST1.Wedge_PAS_DX
        ST2.Wedge_ACT_DX = ST1.Wedge_ACT_DX
        ST2.Wedge_ForceACT = ST1.Wedge_ForceACT
        ST2.Wedge_ForcePAS = ST1.Wedge_ForcePAS
        ST2.Wedge_ACTmax = ST1.Wedge_ACTmax
        ST2.Wedge_ACTmin = ST1.Wedge_ACTmin
        ST2.Wedge_PASmax = ST1.Wedge_PASmax
        ST2.Wedge_PASmin = ST1.Wedge_PASmin

        ST2.UseDifferentCenterWaterEL = ST1.UseDifferentCenterWaterEL

        ST2.OptionStoreIntermediateSlopes = ST1.OptionStoreIntermediateSlopes
        ST2.IncludeWallFrictionForClays = ST1.IncludeWallFrictionForClays
        ST2.SlopeCharacterize = ST1.SlopeCharacterize
        ST2.FSslopeMinSuggested = ST1.FSslopeMinSuggested
        ST2.Calculate_AxialGEO = ST1.Calculate_AxialGEO

        ' When this flag is False, the target's left, right and DR_PRESS profiles are left
        ' untouched.
        If CopyCustomPressuresB Then
            'Copy custom pressures
            Try
                ' P and Y are parallel arrays, and both are sized from P's upper bound. A missing
                ' P, or a Y shorter than P, throws and falls through to the Catch.
                N = ST1.UPRESSL.P.GetUpperBound(0)
                ReDim ST2.UPRESSL.P(N)
                ReDim ST2.UPRESSL.Y(N)
                For I = 0 To N
                    ST2.UPRESSL.P(I) = ST1.UPRESSL.P(I)
                    ST2.UPRESSL.Y(I) = ST1.UPRESSL.Y(I)
                Next
            Catch ex As Exception
                ' The fallback profile has two slots, indexes 0 and 1. Slot 1 gets Y = -1, and the
                ' other values keep their defaults. The right and DR_PRESS profiles below use the
                ' same fallback.
                N = 1
                ReDim ST2.UPRESSL.P(N)
                ReDim ST2.UPRESSL.Y(N)
                ST2.UPRESSL.Y(N) = -1
            End Try

            Try
                ' The right-hand profile is copied the same way as the left one.
                N = ST1.UPRESSR.P.GetUpperBound(0)
                ReDim ST2.UPRESSR.P(N)
                ReDim ST2.UPRESSR.Y(N)
                For I = 0 To N
                    ST2.UPRESSR.P(I) = ST1.UPRESSR.P(I)
                    ST2.UPRESSR.Y(I) = ST1.UPRESSR.Y(I)
                Next
            Catch ex As Exception
                N = 1
                ReDim ST2.UPRESSR.P(N)
                ReDim ST2.UPRESSR.Y(N)
                ST2.UPRESSR.Y(N) = -1
            End Try
            Try
                ' The DR_PRESS profile uses the same copy-or-fallback pattern.
                N = ST1.DR_PRESS.P.GetUpperBound(0)
                ReDim ST2.DR_PRESS.P(N)
                ReDim ST2.DR_PRESS.Y(N)
                For I = 0 To N
                    ST2.DR_PRESS.P(I) = ST1.DR_PRESS.P(I)
                    ST2.DR_PRESS.Y(I) = ST1.DR_PRESS.Y(I)
                Next
            Catch ex As Exception
                N = 1
                ReDim ST2.DR_PRESS.P(N)
                ReDim ST2.DR_PRESS.Y(N)
                ST2.DR_PRESS.Y(N) = -1
            End Try
        End If

        If CopyCustomSlopeSurfaces = True Then
            ' SRF holds no data of its own. It only provides the Copy call used in the loop.
            Dim SRF As New ModBorings.SurfaceLine
            ' A source with no custom surfaces clears the target's list instead of keeping the
            ' target's old surfaces.
            If ST1.CustomSlopeSurface Is Nothing Then
                N = -1
                ST2.CustomSlopeSurface = Nothing
            Else
                N = ST1.CustomSlopeSurface.GetUpperBound(0)
                ReDim ST2.CustomSlopeSurface(N)
                For I = 0 To N
                    ' Each target slot gets a new SurfaceLine before Copy fills it from the
                    ' matching source element. The target's lines are therefore separate objects
                    ' from the source's.
                    ST2.CustomSlopeSurface(I) = New ModBorings.SurfaceLine
                    SRF.Copy(ST1.CustomSlopeSurface(I), ST2.CustomSlopeSurface(I))
                Next
            End If


        End If

    End Sub
End Module
