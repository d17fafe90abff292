' Resizes the concrete section of diaphragm and reinforced-pile walls from the moment and axial
' demands at two critical points. It also scales wall forces and support reactions by the partial
' factors of a soil code case, and reduces reaction envelopes to single support reactions. A wall
' without supports is deepened until its toe factor of safety meets a target, and per-stage
' statistics arrays are prepared. The redesign functions work on a copy of the wall's first
' diaphragm and write it back only when the redesign routine reports success. The multiply
' routines change Wall and Support arrays in place and swallow every exception. The toe search
' must rebuild elevations, water levels and soil springs before each stage recalculation.
Option Strict Off
Option Explicit On

Imports NORNETO.modDEEP
Imports NORNETO.modProgramSettings
Imports NORNETO.MODlateralBracing
Imports NORNETO.MODsoils
Imports NORNETO.modMathLibraries
Imports NORNETO.MOD_Slabs
Imports NORNETO.MODprojectInfo
Imports NORNETO.MOD_CBIOS4NET
Imports NORNETO.MOD_SoilCodes
Imports NORNETO.modTasks
Imports NORNETO.modLicenceSettings
Imports NORNETO.MODprojectEarthquake
Imports NORNETO.MODphases
Imports NORNETO.MODprojectAdmin
Imports NORNETO.MODprojectApi
Imports NORNETO.MODstrutMultipliers
Imports NORNETO.MODsettlements
Imports NORNETO.MODreportControls
Imports NORNETO.MOD_BeamCriteria
Imports NORNETO.errHandler
Imports NORNETO.modProgress
Imports NORNETO.MOD_streams
Imports NORNETO.MODsupportDeleExceptions
Imports NORNETO.MODtextFiles
Imports NORNETO.modExcludedSoils
Imports NORNETO.MOD_EXC
Imports NORNETO.MOD_Combinations
Imports NORNETO.MOD_Excavation
Imports NORNETO.MOD_LoadIndexes
Imports NORNETO.MODeq
Imports NORNETO.MOD_LinUtils
Imports NORNETO.MOD_BEAM
Imports NORNETO.MOD_AutoMesh
Imports NORNETO.MOD_LOADS
Imports NORNETO.MOD_SteelBeams
Imports NORNETO.MOD_Concrete
Imports NORNETO.MOD_DesignSections
Imports NORNETO.MOD_Structure
Imports NORNETO.MOD_LateralAnchor
Imports NORNETO.MODsupports
Imports NORNETO.MODuserCodes
Imports NORNETO.MODmartix
Imports NORNETO.MODtraces
Imports NORNETO.MODexport
Imports NORNETO.MODmodifyUnits
Imports NORNETO.MOD_Redesign
Imports NORNETO.MOD_beam_Nonlinear
Imports NORNETO.MODwater
Imports NORNETO.MODsteelSection
Imports NORNETO.MOD_Materials
Imports NORNETO.MOD_3Dsoil
Imports NORNETO.MODbrickPier
Imports NORNETO.MODdataReport
Imports NORNETO.MOD_mathExtreme
Imports NORNETO.MODvalidation
Imports NORNETO.MOD_Structure_BRACE
Imports NORNETO.MOD_StructureNEvaluateEQ
Imports NORNETO.MOD_PileWall
Imports NORNETO.MODerrorLog
Imports NORNETO.MOD_TimberSupport
Imports NORNETO.MODiniFiles
Imports NORNETO.MOD_Dapped_Beam
Imports NORNETO.MODstripFooting
Imports NORNETO.modDataManipulation
Imports NORNETO.MOD_Strings
Imports NORNETO.MODwelding
Imports NORNETO.MOD_Slabs_Connection
Imports NORNETO.MOD_Math
Imports NORNETO.BridgeWork
Imports NORNETO.globalModule
Imports NORNETO.G2
Imports NORNETO.MODplaxis
Imports NORNETO.MODstringsEarthquake
Imports NORNETO.MODcorrelationWeb
Imports NORNETO.MODwebInterface
Imports NORNETO.modWebParameters
Imports NORNETO.uideep
Imports NORNETO.modCorrelationScaleFactor
Imports NORNETO.modTurning
Imports NORNETO.MODuserCodesExternal
Imports NORNETO.ModTimberWall
Imports NORNETO.ModDimGeneralCode
Imports NORNETO.modEarthquakeUniform
Imports NORNETO.modHydrostatic
Imports NORNETO.modFiles
Imports NORNETO.modMesh
Imports NORNETO.modReportTable
Imports NORNETO.modVersionControl
Imports NORNETO.modImport
Imports NORNETO.MODdrilledPile
Imports NORNETO.MODx2_DoubleWall
Imports NORNETO.MODx2_plaxis
Imports NORNETO.ModBorings
Imports NORNETO.ModMain
Imports NORNETO.MODextCode
Imports NORNETO.MODparallelcalc
Imports NORNETO.MODsupportRow
Imports NORNETO.MODthreading
Imports NORNETO.MODtimeline
Imports NORNETO.MODstages
Imports NORNETO.MODsection
Imports NORNETO.leftToRightSup
Imports NORNETO.Controls
Imports NORNETO.Control
Imports PileCalculator
Imports System.Math
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports NORNETO.MODsectionAnalysis
Imports NORNETO.Telerik
Imports CBIOS4NET
Imports o = Microsoft.Office.Interop


Partial Module ModMain


#Region "Slab/Wall Redesign"

    ''' <summary>
    ''' Checks the rectangular diaphragm at two critical points, each given as a node index and a
    ''' stage index, then redesigns it for both demands. Returns the flag from the last redesign
    ''' call. The "L" point feeds BL and BMCK; the "R" point feeds BL_FIXED and BMCK_FIXED. MyS_Code
    ''' is not read.
    ''' </summary>
    Public Function Redesign_DiaphragmWall(ByRef MyW As Wall, ByRef ST() As Stage, ByVal nCritL As Integer, ByVal iCritL As Integer, ByVal nCritR As Integer, ByVal iCritR As Integer, ByVal LuXL As Double, ByVal LuXR As Double, ByVal MyS_Code As Integer, ByVal MyR As DEEP_Redesign, ByVal MyI As ProjectInformation) As Boolean

        Dim tmpL As Integer
        Dim tmpR As Integer

        Dim UsXL As Double
        Dim UsXR As Double
        Dim SB As SteelBeam
        Dim BMCK As Beam_Check
        Dim BMCK_FIXED As Beam_Check
        Dim BL As BeamLoad
        Dim BL_FIXED As BeamLoad
        Dim MUX As Double
        Dim C_Max As Double
        Dim ItemNumber As String
        Dim ItemType As String
        Dim ItemLocation As String
        Dim RedesignFlag As Boolean
        Dim MySlab As Slab

        ' MySlab is the section that the capacity checks below are run against.
        MySlab = MyW.Diaphragm(0)

        Dim FSL As Double
        ' Each point takes the wall structural factor of its own stage only when that stage opts
        ' in; otherwise its demand is left unfactored (factor 1).
        If ST(nCritL).UseWallFS Then FSL = ST(nCritL).FS_STR_Wall Else FSL = 1.0#
        Dim FSR As Double
        If ST(nCritR).UseWallFS Then FSR = ST(nCritR).FS_STR_Wall Else FSR = 1.0#

        ' The demands and the slab stay in the project's units: the capacity and redesign
        ' routines below convert them from MyI.UnitSystem themselves.
        ' Moments are compared by magnitude, while axial load keeps its sign.
        BL.Mx = Abs(MyW.M(iCritL, nCritL))
        BL.P = MyW.P(iCritL, nCritL)
        BL_FIXED.Mx = Abs(MyW.M(iCritR, nCritR))
        BL_FIXED.P = MyW.P(iCritR, nCritR)

        ' Effective-length, moment-gradient and Cb factors are all set to 1 and self-weight is
        ' excluded. Only Lx carries a real length (LuXL); the other lengths are zero.
        BMCK.Kx = 1.0
        BMCK.Ky = 1.0
        BMCK.CmX = 1.0
        BMCK.CmY = 1.0
        BMCK.Cb = 1.0
        BMCK.AnA = 90
        BMCK.AnB = 0.0#
        BMCK.Lx = LuXL
        BMCK.Ly = 0.0#
        BMCK.Lb = 0.0#
        BMCK.IncludeWeight = False

        Dim CritLeftOK As Boolean
        Dim CritRightOK As Boolean

        ' Capacities are computed only for a rectangular diaphragm. For any other shape CritLeftOK
        ' stays False, and the choice below falls back to comparing moment magnitudes.
        If MyW.Diaphragm(0).IsRect Then
            ' With axial load, the moment capacity is found for the factored axial load first,
            ' then the axial capacity that goes with that moment.
            If BL.P <> 0 Then
                BMCK.MaX = Mu_RectConc(MySlab, BL.P * FSL, False, MyI.UnitSystem)
                BMCK.Pa = Pu_RectSlab(MySlab, BMCK.MaX, BL.P * FSL, BMCK.MaX, MyI.UnitSystem)
            Else
                ' Without axial load, the pure-flexure capacity is used and Pa is set to 1. The
                ' axial term of the check then becomes zero instead of a division by zero.
                BMCK.MaX = Mn_Conc_Rect(0.0#, MySlab, True, Codes(0), MyI.UnitSystem)
                BMCK.Pa = 1.0#
            End If
            ' A zero capacity from either routine would divide by zero, so that point is marked as
            ' not checked instead.
            If BMCK.Pa <> 0 And BMCK.MaX <> 0 Then
                ' Combined utilisation is the vector length of the axial and moment ratios. For
                ' example, an axial ratio of 0.6 and a moment ratio of 0.8 give sqrt(0.36 + 0.64)
                ' = 1.0. When P is 0 this reduces to FS·Mx/Mn.
                BMCK.StressCheck = Math.Sqrt((BL.P * FSL / BMCK.Pa) ^ 2.0# + (FSL * BL.Mx / BMCK.MaX) ^ 2.0#)
                CritLeftOK = True
            Else
                CritLeftOK = False
            End If
        End If

        ' Same settings as the left check, except that the length is LuXR.
        BMCK_FIXED.Kx = 1.0
        BMCK_FIXED.Ky = 1.0
        BMCK_FIXED.CmX = 1.0
        BMCK_FIXED.CmY = 1.0
        BMCK_FIXED.Cb = 1.0
        BMCK_FIXED.AnA = 90
        BMCK_FIXED.AnB = 0.0#
        BMCK_FIXED.Lx = LuXR
        BMCK_FIXED.Ly = 0.0#
        BMCK_FIXED.Lb = 0.0#
        BMCK_FIXED.IncludeWeight = False

        ' Repeats the capacity and utilisation calculation for the right-point demand and its own
        ' factor.
        If MyW.Diaphragm(0).IsRect Then
            If BL_FIXED.P <> 0 Then
                BMCK_FIXED.MaX = Mu_RectConc(MySlab, BL_FIXED.P * FSR, False, MyI.UnitSystem)
                BMCK_FIXED.Pa = Pu_RectSlab(MySlab, BMCK_FIXED.MaX, BL_FIXED.P * FSR, BMCK_FIXED.MaX, MyI.UnitSystem)
            Else
                BMCK_FIXED.MaX = Mn_Conc_Rect(0.0#, MySlab, True, Codes(0), MyI.UnitSystem)
                BMCK_FIXED.Pa = 1.0#
            End If
            If BMCK_FIXED.Pa <> 0 And BMCK_FIXED.MaX <> 0 Then
                BMCK_FIXED.StressCheck = Math.Sqrt((BL_FIXED.P * FSR / BMCK_FIXED.Pa) ^ 2.0# + (FSR * BL_FIXED.Mx / BMCK_FIXED.MaX) ^ 2.0#)
                CritRightOK = True
            Else
                CritRightOK = False
            End If
        End If

        ' The redesign routines work on TmpSlab. The wall keeps its current diaphragm until a
        ' successful result is written back below.
        Dim TmpSlab As Slab = MyW.Diaphragm(0)


        ' When both points were checked, the point with the higher utilisation is redesigned last,
        ' and a tie counts as the right point being higher. Both redesign routines run in every
        ' branch; only their order changes, and RedesignFlag keeps the result of the second call.
        If CritLeftOK And CritRightOK Then
            If BMCK.StressCheck > BMCK_FIXED.StressCheck Then
                RedesignFlag = Redesign_WallSlab_Bottom(TmpSlab, BL_FIXED.Mx, BL_FIXED.P, FSL, LuXL, Rebars, MyR.SLB_Smin, MyR.SLB_Smax, MyR.SLB_DS, MyR.WL_SLW_Increase, MyR.WL_SLW_Dmax, MyR.WL_SP_Dminus, MyI, Concrete)
                RedesignFlag = Redesign_WallSlab_Top(TmpSlab, BL.Mx, BL.P, FSR, LuXR, Rebars, MyR.SLB_Smin, MyR.SLB_Smax, MyR.SLB_DS, MyR.WL_SLW_Increase, MyR.WL_SLW_Dmax, MyR.WL_SP_Dminus, MyI, Concrete)
            Else
                RedesignFlag = Redesign_WallSlab_Top(TmpSlab, BL.Mx, BL.P, FSR, LuXR, Rebars, MyR.SLB_Smin, MyR.SLB_Smax, MyR.SLB_DS, MyR.WL_SLW_Increase, MyR.WL_SLW_Dmax, MyR.WL_SP_Dminus, MyI, Concrete)
                RedesignFlag = Redesign_WallSlab_Bottom(TmpSlab, BL_FIXED.Mx, BL_FIXED.P, FSL, LuXL, Rebars, MyR.SLB_Smin, MyR.SLB_Smax, MyR.SLB_DS, MyR.WL_SLW_Increase, MyR.WL_SLW_Dmax, MyR.WL_SP_Dminus, MyI, Concrete)
            End If
        Else
            ' Fallback when either check was not made: the point with the larger moment magnitude
            ' is redesigned last, with ties going to the right point.
            If BL.Mx > BL_FIXED.Mx Then ' the wall is mainly in positive bending redesign for negative bending
                RedesignFlag = Redesign_WallSlab_Bottom(TmpSlab, BL_FIXED.Mx, BL_FIXED.P, FSL, LuXL, Rebars, MyR.SLB_Smin, MyR.SLB_Smax, MyR.SLB_DS, MyR.WL_SLW_Increase, MyR.WL_SLW_Dmax, MyR.WL_SP_Dminus, MyI, Concrete)
                RedesignFlag = Redesign_WallSlab_Top(TmpSlab, BL.Mx, BL.P, FSR, LuXR, Rebars, MyR.SLB_Smin, MyR.SLB_Smax, MyR.SLB_DS, MyR.WL_SLW_Increase, MyR.WL_SLW_Dmax, MyR.WL_SP_Dminus, MyI, Concrete)
            Else ' the wall is mainly in negative bending redesign for positive bending
                RedesignFlag = Redesign_WallSlab_Top(TmpSlab, BL.Mx, BL.P, FSR, LuXR, Rebars, MyR.SLB_Smin, MyR.SLB_Smax, MyR.SLB_DS, MyR.WL_SLW_Increase, MyR.WL_SLW_Dmax, MyR.WL_SP_Dminus, MyI, Concrete)
                RedesignFlag = Redesign_WallSlab_Bottom(TmpSlab, BL_FIXED.Mx, BL_FIXED.P, FSL, LuXL, Rebars, MyR.SLB_Smin, MyR.SLB_Smax, MyR.SLB_DS, MyR.WL_SLW_Increase, MyR.WL_SLW_Dmax, MyR.WL_SP_Dminus, MyI, Concrete)
            End If
        End If

        ' The diaphragm is replaced only on success, so a failed redesign leaves MyW unchanged.
        If RedesignFlag = True Then

            MyW.Diaphragm(0) = TmpSlab

        End If

        Return RedesignFlag


    End Function
    ''' <summary>
    ''' Uses the same two-point check and ordering as Redesign_DiaphragmWall, but every redesign
    ''' call goes to the circular-column routine with the rebar steel data. Demands and the checked
    ''' section are converted to working units first. MyS_Code is not read.
    ''' </summary>
    Public Function Redesign_ReinforcedPileWall(ByRef MyW As Wall, ByRef ST() As Stage, ByVal nCritL As Integer, ByVal iCritL As Integer, ByVal nCritR As Integer, ByVal iCritR As Integer, ByVal LuXL As Double, ByVal LuXR As Double, ByVal MyS_Code As Integer, ByVal MyR As DEEP_Redesign, ByVal MyI As ProjectInformation) As Boolean

        Dim tmpL As Integer
        Dim tmpR As Integer

        Dim UsXL As Double
        Dim UsXR As Double
        Dim SB As SteelBeam
        Dim BMCK As Beam_Check
        Dim BMCK_FIXED As Beam_Check
        Dim BL As BeamLoad
        Dim BL_FIXED As BeamLoad
        Dim MUX As Double
        Dim C_Max As Double
        Dim ItemNumber As String
        Dim ItemType As String
        Dim ItemLocation As String
        Dim RedesignFlag As Boolean
        Dim MySlab As Slab

        MySlab = MyW.Diaphragm(0)

        Dim FSL As Double
        If ST(nCritL).UseWallFS Then FSL = ST(nCritL).FS_STR_Wall Else FSL = 1.0#
        Dim FSR As Double
        If ST(nCritR).UseWallFS Then FSR = ST(nCritR).FS_STR_Wall Else FSR = 1.0#

        ' In unit system 1 the stored moments and forces are used as they are. In any other system
        ' they are scaled by the moment and force factors of the first UnitConvert entry.
        If MyI.UnitSystem = 1 Then
            BL.Mx = Abs(MyW.M(iCritL, nCritL))
            BL.P = MyW.P(iCritL, nCritL)
            BL_FIXED.Mx = Abs(MyW.M(iCritR, nCritR))
            BL_FIXED.P = MyW.P(iCritR, nCritR)
        Else
            BL.Mx = Abs(MyW.M(iCritL, nCritL)) * UnitConvert(0).M
            BL.P = MyW.P(iCritL, nCritL) * UnitConvert(0).F
            BL_FIXED.Mx = Abs(MyW.M(iCritR, nCritR)) * UnitConvert(0).M
            BL_FIXED.P = MyW.P(iCritR, nCritR) * UnitConvert(0).F
            ' Converts MySlab, the section the capacity checks use, to match the converted
            ' demands.
            Call ModifyUnits_Slab(MySlab, UnitConvert(0), False)
        End If

        BMCK.Kx = 1.0
        BMCK.Ky = 1.0
        BMCK.CmX = 1.0
        BMCK.CmY = 1.0
        BMCK.Cb = 1.0
        BMCK.AnA = 90
        BMCK.AnB = 0.0#
        BMCK.Lx = LuXL
        BMCK.Ly = 0.0#
        BMCK.Lb = 0.0#
        BMCK.IncludeWeight = False

        Dim CritLeftOK As Boolean
        Dim CritRightOK As Boolean

        ' Capacities are computed only for a rectangular diaphragm. Otherwise both flags stay
        ' False, and the moment-magnitude fallback below decides the order.
        If MyW.Diaphragm(0).IsRect Then
            If BL.P <> 0 Then
                BMCK.MaX = Mu_RectConc(MySlab, BL.P * FSL, False, MyI.UnitSystem)
                BMCK.Pa = Pu_RectSlab(MySlab, BMCK.MaX, BL.P * FSL, BMCK.MaX, MyI.UnitSystem)
            Else
                BMCK.MaX = Mn_Conc_Rect(0.0#, MySlab, True, Codes(0), MyI.UnitSystem)
                BMCK.Pa = 1.0#
            End If
            If BMCK.Pa <> 0 And BMCK.MaX <> 0 Then
                BMCK.StressCheck = Math.Sqrt((BL.P * FSL / BMCK.Pa) ^ 2.0# + (FSL * BL.Mx / BMCK.MaX) ^ 2.0#)
                CritLeftOK = True
            Else
                CritLeftOK = False
            End If
        End If

        BMCK_FIXED.Kx = 1.0
        BMCK_FIXED.Ky = 1.0
        BMCK_FIXED.CmX = 1.0
        BMCK_FIXED.CmY = 1.0
        BMCK_FIXED.Cb = 1.0
        BMCK_FIXED.AnA = 90
        BMCK_FIXED.AnB = 0.0#
        BMCK_FIXED.Lx = LuXR
        BMCK_FIXED.Ly = 0.0#
        BMCK_FIXED.Lb = 0.0#
        BMCK_FIXED.IncludeWeight = False

        If MyW.Diaphragm(0).IsRect Then
            If BL_FIXED.P <> 0 Then
                BMCK_FIXED.MaX = Mu_RectConc(MySlab, BL_FIXED.P * FSR, False, MyI.UnitSystem)
                BMCK_FIXED.Pa = Pu_RectSlab(MySlab, BMCK_FIXED.MaX, BL_FIXED.P * FSR, BMCK_FIXED.MaX, MyI.UnitSystem)
            Else
                BMCK_FIXED.MaX = Mn_Conc_Rect(0.0#, MySlab, True, Codes(0), MyI.UnitSystem)
                BMCK_FIXED.Pa = 1.0#
            End If
            If BMCK_FIXED.Pa <> 0 And BMCK_FIXED.MaX <> 0 Then
                BMCK_FIXED.StressCheck = Math.Sqrt((BL_FIXED.P * FSR / BMCK_FIXED.Pa) ^ 2.0# + (FSR * BL_FIXED.Mx / BMCK_FIXED.MaX) ^ 2.0#)
                CritRightOK = True
            Else
                CritRightOK = False
            End If
        End If

        Dim TmpSlab As Slab = MyW.Diaphragm(0)


        ' The point with the higher utilisation is redesigned last, with ties going to the right
        ' point. All four calls use the same routine, so only the order of the demands differs.
        If CritLeftOK And CritRightOK Then
            If BMCK.StressCheck > BMCK_FIXED.StressCheck Then
                RedesignFlag = Redesign_WallSlab_CIRcolTop(TmpSlab, BL_FIXED.Mx, BL_FIXED.P, FSL, LuXL, Rebars, MyR.SLB_Smin, MyR.SLB_Smax, MyR.SLB_DS, MyR.WL_SLW_Increase, MyR.WL_SLW_Dmax, MyR.WL_SP_Dminus, MyI, Concrete, RebarSteel)
                RedesignFlag = Redesign_WallSlab_CIRcolTop(TmpSlab, BL.Mx, BL.P, FSR, LuXR, Rebars, MyR.SLB_Smin, MyR.SLB_Smax, MyR.SLB_DS, MyR.WL_SLW_Increase, MyR.WL_SLW_Dmax, MyR.WL_SP_Dminus, MyI, Concrete, RebarSteel)
            Else
                RedesignFlag = Redesign_WallSlab_CIRcolTop(TmpSlab, BL.Mx, BL.P, FSR, LuXR, Rebars, MyR.SLB_Smin, MyR.SLB_Smax, MyR.SLB_DS, MyR.WL_SLW_Increase, MyR.WL_SLW_Dmax, MyR.WL_SP_Dminus, MyI, Concrete, RebarSteel)
                RedesignFlag = Redesign_WallSlab_CIRcolTop(TmpSlab, BL_FIXED.Mx, BL_FIXED.P, FSL, LuXL, Rebars, MyR.SLB_Smin, MyR.SLB_Smax, MyR.SLB_DS, MyR.WL_SLW_Increase, MyR.WL_SLW_Dmax, MyR.WL_SP_Dminus, MyI, Concrete, RebarSteel)
            End If
        Else
            If BL.Mx > BL_FIXED.Mx Then ' the wall is mainly in positive bending redesign for negative bending
                RedesignFlag = Redesign_WallSlab_CIRcolTop(TmpSlab, BL_FIXED.Mx, BL_FIXED.P, FSL, LuXL, Rebars, MyR.SLB_Smin, MyR.SLB_Smax, MyR.SLB_DS, MyR.WL_SLW_Increase, MyR.WL_SLW_Dmax, MyR.WL_SP_Dminus, MyI, Concrete, RebarSteel)
                RedesignFlag = Redesign_WallSlab_CIRcolTop(TmpSlab, BL.Mx, BL.P, FSR, LuXR, Rebars, MyR.SLB_Smin, MyR.SLB_Smax, MyR.SLB_DS, MyR.WL_SLW_Increase, MyR.WL_SLW_Dmax, MyR.WL_SP_Dminus, MyI, Concrete, RebarSteel)
            Else ' the wall is mainly in negative bending redesign for positive bending
                RedesignFlag = Redesign_WallSlab_CIRcolTop(TmpSlab, BL.Mx, BL.P, FSR, LuXR, Rebars, MyR.SLB_Smin, MyR.SLB_Smax, MyR.SLB_DS, MyR.WL_SLW_Increase, MyR.WL_SLW_Dmax, MyR.WL_SP_Dminus, MyI, Concrete, RebarSteel)
                RedesignFlag = Redesign_WallSlab_CIRcolTop(TmpSlab, BL_FIXED.Mx, BL_FIXED.P, FSL, LuXL, Rebars, MyR.SLB_Smin, MyR.SLB_Smax, MyR.SLB_DS, MyR.WL_SLW_Increase, MyR.WL_SLW_Dmax, MyR.WL_SP_Dminus, MyI, Concrete, RebarSteel)
            End If
        End If

        ' Writes the redesigned section back only on success.
        If RedesignFlag = True Then

            MyW.Diaphragm(0) = TmpSlab

        End If

        Return RedesignFlag


    End Function
#End Region

#Region "Multiply by FS"

    ''' <summary>
    ''' Scales the moment at every node of stage column MyN by FS in place. Any exception is
    ''' swallowed.
    ''' </summary>
    Public Sub Multiply_WallM(ByRef MyW As Wall, ByRef MyN As Integer, ByRef FS As Double)
        Try
            Dim j As Integer
            For j = 0 To MyW.M.GetUpperBound(0)
                MyW.M(j, MyN) *= FS
            Next j
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Scales both end shears, VI and VJ, at every node of stage column MyN by FS. The node count
    ''' is taken from the first dimension of M.
    ''' </summary>
    Public Sub Multiply_WallV(ByRef MyW As Wall, ByRef MyN As Integer, ByRef FS As Double)
        Try
            Dim j As Integer
            For j = 0 To MyW.M.GetUpperBound(0)
                MyW.VI(j, MyN) *= FS
                MyW.VJ(j, MyN) *= FS
            Next j
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Applies the case's wall factor F_Wall to the moments and shears of every stage column, that
    ''' is, each index of M's second dimension. Calling it twice applies the factor twice.
    ''' </summary>
    Public Sub Multiply_WallMV(ByRef MyW As Wall, ByRef tempCode As General_SoilCode, ByRef CaseIndex As Integer)
        Try
            Dim j As Integer
            For j = 0 To MyW.M.GetUpperBound(1)
                Call Multiply_WallM(MyW, j, tempCode.S(CaseIndex).F_Wall)
                Call Multiply_WallV(MyW, j, tempCode.S(CaseIndex).F_Wall)
            Next j
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Scales the three reaction arrays of one support (Fx, FxEND and FxST) at stage index MyN.
    ''' </summary>
    Public Sub Multiply_SupportR(ByRef SP As Support, ByVal MyN As Integer, ByVal FS As Double)
        Try
            SP.Fx(MyN) *= FS
            SP.FxEND(MyN) *= FS
            SP.FxST(MyN) *= FS
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Scales every support's reactions at every stage by the case's anchor factor. Anchors use
    ''' F_ANCH_P, and the other listed types use F_ANCH_T.
    ''' </summary>
    Public Sub Multiply_SupportF_ALL(ByRef SP() As Support, ByRef tempCode As General_SoilCode, ByRef CaseIndex As Integer)
        Dim i As Integer
        Dim j As Integer
        Dim N As Integer
        Dim M As Integer
        Dim dFS As Double
        Try
            N = SP.GetUpperBound(0)
            ' The stage count comes from the first support's IsActive array, so every support must
            ' have at least that many stage entries.
            M = SP(0).IsActive.GetUpperBound(0)
            For j = 0 To SP.GetUpperBound(0)
                For i = 0 To M
                    Select Case SP(j).Type
                        Case Is = eSupportType.Strut
                            dFS = tempCode.S(CaseIndex).F_ANCH_T
                        Case Is = eSupportType.BraceWithAnchors
                            dFS = tempCode.S(CaseIndex).F_ANCH_T
                        Case Is = eSupportType.BraceWithPiles
                            dFS = tempCode.S(CaseIndex).F_ANCH_T
                        Case Is = eSupportType.Anchor
                            dFS = tempCode.S(CaseIndex).F_ANCH_P
                        Case Is = eSupportType.TensionPile
                            dFS = tempCode.S(CaseIndex).F_ANCH_T
                        Case Is = eSupportType.ExternalSpring
                            dFS = tempCode.S(CaseIndex).F_ANCH_T
                    End Select
                    Call Multiply_SupportR(SP(j), i, dFS)
                Next i
            Next j
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Utilities"

    ' for shortening program
    Public Sub Copy_EnvelopesToSupportReactions(ByRef SP() As Support, ByRef ST() As Stage, ByRef Rmax(,) As Double, ByRef Rmin(,) As Double, ByRef RmaxST(,) As Double, ByRef RminST(,) As Double, ByRef RmaxEND(,) As Double, ByRef RminEND(,) As Double)
        ' For each support and stage, stores whichever of the maximum and minimum envelope values
        ' has the larger magnitude, keeping its sign. For example, Rmax 12 and Rmin -15 give Fx =
        ' -15, and equal magnitudes keep Rmax. The same rule is applied separately to the ST and
        ' END envelopes.
        Try
            Dim I As Integer
            Dim J As Integer
            Dim N As Integer
            Dim M As Integer
            N = SP.GetUpperBound(0)
            ' The stage range is limited to the smaller of the first support's stage count and the
            ' envelope's column count, so the envelopes are not read past their last column.
            M = Min(SP(0).IsActive.GetUpperBound(0), Rmax.GetUpperBound(1))
            For J = 0 To N
                For I = 0 To M
                    ' Stages that use springs not yet calculated keep the reactions they already
                    ' had.
                    If ST(I).SpringIsCalculated = True Or ST(I).UseSprings = False Then
                        If Abs(Rmax(J, I)) >= Abs(Rmin(J, I)) Then SP(J).Fx(I) = Rmax(J, I) Else SP(J).Fx(I) = Rmin(J, I)
                        If Abs(RmaxST(J, I)) >= Abs(RminST(J, I)) Then SP(J).FxST(I) = RmaxST(J, I) Else SP(J).FxST(I) = RminST(J, I)
                        If Abs(RmaxEND(J, I)) >= Abs(RminEND(J, I)) Then SP(J).FxEND(I) = RmaxEND(J, I) Else SP(J).FxEND(I) = RminEND(J, I)
                    End If
                Next I
            Next J
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Toe Embedment Optimization"

    ' optimizes toe embedment depth
    Public Function Optimize_ToeEmbedment_NoSupports(ByRef MyN As Integer, ByRef MyW As Wall, ByRef ST() As Stage, ByRef GWT As GroundWater, ByRef MyB As Boring, ByRef MyR As DEEP_Redesign, ByVal MyI As ProjectInformation, ByVal Windex As Integer, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, ByRef DS As DesignSection, ByRef TXT_Up As TextBox, ByVal ImpactFromWindex1 As Integer, ByVal DSindex As Integer, ByRef UseCustomLineMode As Boolean, ByRef TXT_MSG As TextBox, ByRef PBAR As ProgressBar, ByRef PBARBASE As Integer) As Boolean


        ' Deepens the wall for stage MyN step by step until its toe factor of safety reaches
        ' MyR.Toe_FS, and returns True only if that target is met. Each step lowers the wall
        ' bottom by MyR.Toe_DL, rebuilds elevations, parameters, water levels and soil springs,
        ' and then recalculates the stage.
        Dim d As Double

        Dim j As Double
        Dim DEL_UP As Double
        ' The search allows at most 100 deepening steps. The wall bottom must also stay at least
        ' ToeMin above the project bottom: 5 normally, and 1 in unit systems 2 and higher.
        Dim MaxIterations As Integer = 100
        Dim CriteriaOK As Boolean = False
        Dim tmpToe_FS As Double
        Dim ToeMin As Double = 5
        Dim Iter As Integer
        Iter = 0
        If MyI.UnitSystem >= 2 Then ToeMin = 1

        tmpToe_FS = MyR.Toe_DL

        ' Conventional_Method gives the first estimate. If it produced a toe factor of at least 1,
        ' the search starts ReqToe below the excavation level; otherwise it starts at the
        ' excavation level itself.
        Call Conventional_Method(MyN, MyW, ST(MyN), DS.Supports, GWT, MyB, MyI, Windex, MySoils, tempUserCode, DS, TXT_Up, ImpactFromWindex1, DSindex, Iter, Nothing, UseCustomLineMode)

        '//FIRST USE THE CONVENTIONAL METHOD TO GET A FIRST ESTIMATION OF THE DEPTH
        If ST(MyN).ToeFS >= 1 Then
            DEL_UP = MyW.EL(MyW.iExc(MyN)) - ST(MyN).ReqToe
        Else
            DEL_UP = MyW.EL(MyW.iExc(MyN))
        End If
        ' Setting ToeFS to 1 makes the loop run when the target is above 1. If MyR.Toe_FS is 1 or
        ' less, the loop never runs and the function returns False.
        ST(MyN).ToeFS = 1.0#

        While ST(MyN).ToeFS < MyR.Toe_FS

            j += 1
            If j > MaxIterations Then Exit While

            ' For example, a starting elevation of 90, a step of 0.5 and a wall top of 110 give a
            ' bottom at 89.5 and a wall length of 20.5. The length is written to both the working
            ' wall and the design section's copy.
            DEL_UP = Math.Round(DEL_UP - tmpToe_FS, 2)
            MyW.L = Math.Round(MyW.Top - DEL_UP, 3)
            DS.MyWall(Windex).L = Math.Round(MyW.Top - DEL_UP, 3)

            ST(MyN).WallBottomActive = DEL_UP

            ' The search stops once the new bottom would fall within ToeMin of the project bottom.
            If DEL_UP >= MyI.Bottom + ToeMin Then


                Try

                    ' If the elevations cannot be rebuilt, the search stops with CriteriaOK still
                    ' False.
                    Call SetUpWallElevationsNoSupports(MyW, ST, MyB, DS, Windex, True)

                Catch ex As Exception

                    Exit While

                End Try


                Call RedimensionWallParameters(MyW, ST.GetUpperBound(0), DS, False, -1, Windex)

                Try
                    Call Set_GroundWaterEL(DS.Water(0), 1, DS.Stages.GetUpperBound(0), DS)

                Catch ex As Exception

                End Try


                ' Spring strengths are rebuilt for the new wall length before the at-rest setup
                ' and reset, so the recalculation uses springs that match the new length.
                Call SetUp_SoilSpringStrengths(MyB, MyW, ST, GWT, MySoils, tempUserCode, DS, True, Windex, UseCustomLineMode)
                Call SetUp_SoilSprings_AtRest(0, MyW)
                Call Reset_SoilSprings(0, MyW)

                Calc_Message = "Optimizing toe embedment for Stage " & MyN & vbCrLf
                Calc_Message = Calc_Message & "Previous Iteration " & j - 1 & ", Wall bottom EL= " & Math.Round(MyW.Top - MyW.L, 3) & ", FS= " & Math.Round(ST(MyN).ToeFS, 3) & vbCrLf
                Calc_Message = Calc_Message & "Performing iteration " & j

                Try
                    MyMainForm.TXT_Anal_PRG.Text = MyMainForm.TXT_Anal_PRG.Text + Calc_Message
                Catch ex As Exception
                End Try


                ' CalculateStage takes the progress base ByRef. Restoring it makes each
                ' iteration's progress start from the same point.
                Dim tmpBase As Integer = PBARBASE
                Call CalculateStage(MyN, MyW, ST(MyN), DS.Supports, GWT, MyB, MyI, Windex, MySoils, tempUserCode, DS, TXT_Up, ImpactFromWindex1, DSindex, TXT_MSG, PBAR, PBARBASE, UseCustomLineMode)
                PBARBASE = tmpBase

                ' The stage recalculation updates ToeFS, and reaching the target ends the search
                ' successfully.
                If ST(MyN).ToeFS >= MyR.Toe_FS Then
                    CriteriaOK = True
                    Exit While
                End If
            Else
                Exit While
            End If
        End While
        Return CriteriaOK
    End Function

#End Region

#Region "Set up arrays for Stage Statistics"

    ''' <summary>
    ''' Sizes the per-stage statistics. With statistics off, every stage's STAT is cleared.
    ''' Otherwise each stage gets n1 + 1 records, each with one reaction slot per support, and every
    ''' record's values are zeroed with nI set to -1.
    ''' </summary>
    Public Sub SetUP_AllStageStatistics(ByRef ST() As Stage, ByVal n1 As Integer, ByRef SP() As Support, ByVal UseStatistics1 As Boolean)
        Dim i As Integer
        Dim Ni As Integer
        Dim Vi As Integer
        Dim k As Integer
        Try
            ' A null support array throws here, and an empty one has an upper bound of -1. Either
            ' way Ni ends up as -1, and the reaction arrays are cleared rather than sized.
            Ni = SP.GetUpperBound(0)
        Catch ex As Exception
            Ni = -1
        End Try

        If UseStatistics1 = False Then
            For i = 0 To ST.GetUpperBound(0)
                ST(i).STAT = Nothing
            Next i
        Else
            For i = 0 To ST.GetUpperBound(0)
                ReDim ST(i).STAT(n1)
                If Ni >= 0 Then
                    For k = 0 To n1
                        ReDim ST(i).STAT(k).Rmax(Ni)
                        ReDim ST(i).STAT(k).Rmin(Ni)
                    Next k
                Else
                    For k = 0 To n1
                        ST(i).STAT(k).Rmax = Nothing
                        ST(i).STAT(k).Rmin = Nothing
                    Next k
                End If


                For k = 0 To n1
                    ST(i).STAT(k).Dmax = 0.0#
                    ST(i).STAT(k).Dmin = 0.0#
                    ST(i).STAT(k).FSembed = 0.0#
                    ST(i).STAT(k).FSpass = 0.0#
                    ST(i).STAT(k).FSrot = 0.0#
                    ST(i).STAT(k).FSbasal = 0.0#
                    ST(i).STAT(k).FSslope = 0.0#
                    ST(i).STAT(k).Mmax = 0.0#
                    ST(i).STAT(k).Mmin = 0.0#
                    ST(i).STAT(k).nI = -1
                    ST(i).STAT(k).Vmax = 0.0#

                Next k
            Next i
        End If
    End Sub

#End Region

End Module
