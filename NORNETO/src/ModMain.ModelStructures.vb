Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math
Partial Module ModMain

    Partial Public Class ThreadPanel
        ''' <summary>
        ''' Runs the analysis for every design section, or only the current one when
        ''' AnalyzeOneSection is True. The progress log ends up in Calc_Message. A failure ends up
        ''' in CalculationPhase and a message box.
        ''' </summary>
        Public Shared Sub CalculateAllT()

            Dim nSec As Integer
            ' This text box collects the log text that is copied to Calc_Message at the end.
            Dim tbStatus As New TextBox
            ' A new bar is created on every call, so no progress state carries over between runs.
            Dim ProgressBar1 As New ProgressBar
            tbStatus.BringToFront()
            tbStatus.Multiline = True
            tbStatus.Left = 120
            tbStatus.Top = 300
            tbStatus.Width = 400
            tbStatus.Show()
            Dim STR_ConnectionID As Integer
            ' This is a second text box with the same position and width as tbStatus, passed to
            ' CalculateALL separately. Its text is not copied into Calc_Message.
            Dim tbStatus0 As New TextBox
            tbStatus0.BringToFront()
            tbStatus0.Multiline = True
            tbStatus0.Left = 120
            tbStatus0.Top = 300
            tbStatus0.Width = 400
            tbStatus0.Show()
            Try
                ' Any exception while writing the header is swallowed here, so a failed header
                ' line cannot stop the analysis below.
                tbStatus.Text = "New Analysis Date: " + DateTime.Today.ToString + " Time:" + System.DateTime.Now.TimeOfDay.ToString + vbCrLf
                tbStatus.Invalidate()
            Catch ex As Exception

            End Try

            Try
                ' The phase is reset before any section runs, so a failure from an earlier call
                ' does not carry into this one.
                CalculationPhase = 0
                'now calculate ALL STAGES
                If AnalyzeOneSection = False Then
                    nSec = nDesignSection
                    ' One Try wraps the whole loop, so an exception in one section stops every
                    ' later section. Those sections are not analysed, and their banner lines never
                    ' appear in the log.
                    For nSec = 0 To DesignSections.GetUpperBound(0)
                        ' Each section is bracketed by a start banner and an end banner carrying
                        ' its index and name. The end banner is appended only when CalculateALL
                        ' returns without throwing.
                        tbStatus.Text = tbStatus.Text + "*************************************************" & vbCrLf
                        tbStatus.Text = tbStatus.Text + "Analyze Design Section: " & nSec & ": " & DesignSections(nSec).Name & vbCrLf
                        tbStatus.Invalidate()
                        ' STR_ConnectionID is never assigned in this method, so it is 0 on every
                        ' call.
                        Call CalculateALL(DesignSections(nSec), tbStatus, tbStatus0, nSec, ProgressBar1, STR_ConnectionID)
                        ' Here "+" joins only two strings. With Option Strict Off, "+" between a
                        ' String and the Integer nSec makes VB try numeric addition. That throws
                        ' InvalidCastException for non-numeric text, so keep "&" next to nSec.
                        tbStatus.Text = tbStatus.Text + "END DESIGN SECTION " & nSec & ": " & DesignSections(nSec).Name + "*************************************************" & vbCrLf
                        tbStatus.Invalidate()
                    Next
                Else
                    ' nDesignSection must be a valid index into DesignSections. Otherwise the
                    ' lookup throws and the catch below reports it as a calculation error.
                    nSec = nDesignSection
                    tbStatus.Text = tbStatus.Text + "*************************************************" & vbCrLf
                    tbStatus.Text = tbStatus.Text + "Analyze Design Section: " & nSec & ": " & DesignSections(nSec).Name & vbCrLf
                    tbStatus.Invalidate()
                    Call CalculateALL(DesignSections(nSec), tbStatus, tbStatus0, nSec, ProgressBar1, STR_ConnectionID)
                    ' Precedence puts "+" before "&", so the name and the asterisks are joined
                    ' first; the result is still one string. The same rule about keeping "&"
                    ' beside nSec applies.
                    tbStatus.Text = tbStatus.Text + "END DESIGN SECTION " & nSec & ": " + DesignSections(nSec).Name + "*************************************************" & vbCrLf
                    tbStatus.Invalidate()
                End If
            Catch ex As Exception

                ' In the loop nSec holds the section being analysed when the error was raised. In
                ' the single-section branch it holds nDesignSection. The same applies when the
                ' lookup of that section itself fails.
                MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "DEEP: CALCULATION ERROR Section: " & nSec)
                ' Only an exception sets the value 1; a run that completes leaves the 0 set at the
                ' start. Code that reads CalculationPhase afterwards can tell a failed run by this
                ' value.
                CalculationPhase = 1
            End Try
            ' This line sits outside both Try blocks, so it runs after success and after failure.
            ' On failure Calc_Message keeps the partial log up to the section that failed.
            Calc_Message = tbStatus.Text
        End Sub
    End Class

    ''' <summary>
    ''' The arrays in this structure are Nothing in a new instance and must be ReDim'd before
    ''' indexing. Copying the structure copies the array references, so both copies share the same Y
    ''' and P contents.
    ''' </summary>
    Public Structure CustomPressureEnvelope
        Public Y() As Double
        Public P() As Double
        Public WallIndex As Integer
    End Structure

    ''' <summary>
    ''' The Double fields start at 0 and the Booleans at False in a new instance. Rmax and Rmin stay
    ''' Nothing until sized.
    ''' </summary>
    Public Structure DEEP_Statistic
        Public nI As Integer
        Public Mmax As Double
        Public Mmin As Double
        Public Vmax As Double
        Public Dmax As Double
        Public Dmin As Double
        Public Dvmax As Double
        ''' <summary>
        ''' This is an array, unlike the scalar statistics above, so it needs its own ReDim. It is
        ''' shared, not duplicated, when a DEEP_Statistic is copied.
        ''' </summary>
        Public Rmax() As Double
        Public Rmin() As Double
        Public FSembed As Double
        Public FSpass As Double
        Public FSrot As Double
        Public FSbasal As Double
        Public FSslope As Double
        Public SpringHasFailed As Boolean
    End Structure

    'definition of a node with X and Y coordinate
    Public Structure Dpoint
        'XY coordinates
        Public X As Double
        Public Y As Double
        ''' <summary>
        ''' Dpoint is a value type; a new point sits at X = 0, Y = 0 until set.
        ''' </summary>
        Public DetectPath As MOD_NewDrawingFunctions.DetectionPath
    End Structure

    ''' <summary>
    ''' Definition of a line or point load
    ''' </summary>
    Public Structure LineLoad
        'LINE LOAD
        Public name As String
        ''' <summary>
        ''' This array, like Z, Px and Pz, starts as Nothing and must be sized before indexing.
        ''' Copies of a LineLoad share these arrays.
        ''' </summary>
        Public IsActive() As Boolean
        'LINE OR POINT LOAD
        Public IsOnWall As Boolean  'Otherwise it is free standing load
        Public IsSurface As Boolean '  else Elastic or just pressure
        Public IsElastic As Boolean  'Otherwise is just line pressure
        Public KeepBehindWall As Boolean
        Public Xkeepback As Double
        Public X As Double
        Public Z() As Double
        Public Px() As Double  'pressure
        Public Pz() As Double
        Public WallIndex As Integer
        Public IsPerm As Boolean    'Line Load is permanent
        Public DetectPath As MOD_NewDrawingFunctions.DetectionPath
        Public CutOffAboveElevation As Boolean
    End Structure

    ''' <summary>
    ''' Defines a cluster of soil borings that are interpolated to a nodal point in a FE Model
    ''' </summary>
    Public Structure SoilCluster
        'This defines a Soil Cluster either a triangle or a quadrilateral. These are constructed
        'between boring location X & Y.
        Public SoilType As MODsoils.Soil
        ''' <summary>
        ''' Np is a separate count from the length of Points. Code that walks the points has to keep
        ''' the two consistent itself.
        ''' </summary>
        Public Points() As Point 'list of points where the soil cluster cuts the current parcipating stages
        Public Np As Integer
        Public Gpath() As Integer 'Stages Participating in coping this soil cluster

    End Structure

    ''' <summary>
    ''' Defines common parameters and the soil structure of a generic spring that is attached
    ''' to a FE model
    ''' </summary>
    Public Structure SoilSpring
        'Common Parameters
        Public Z As Double
        ''' <summary>
        ''' Every array field in SoilSpring is Nothing in a new instance, and indexing one before
        ''' ReDim throws NullReferenceException.
        ''' </summary>
        Public IsActive() As Boolean
        Public Index As Integer
        Public DIR As Double
        Public IsClay As Boolean
        Public InitialUndrained As Boolean
        Public SoilIndex As Integer
        Public LayerIndex As Integer
        Public k As Double
        Public e50 As Double 'strain at 50% failure
        'Begin Strength Parameters
        Public Fr() As Double 'angle
        Public c() As Double 'cohesion
        Public gT As Double  'Top of total unit weight but in Kips (12K/ft^3=12E-3K/in^3)
        Public gD As Double
        Public Kur As Double 'Rebound Ratio
        Public fDM7 As Double '% of the Maximum bearing stress reach at M=1.75
        Public kLinA() As Double
        Public kLinP() As Double
        Public b() As Double
        Public bA() As Double
        Public bP() As Double 'end of linear k b parameters
        Public Sa() As Double
        Public So() As Double
        Public Sp() As Double
        Public Sv() As Double
        Public tf() As Double          'Misc calculated unit shear
        Public tfDES() As Double
        Public tfTension() As Double
        Public tfTensionDES() As Double
        'variables for primary stress and preconsolidation
        Public OCR() As Double
        Public Ko As Double
        'Display variable
        Public IsSubmerged() As Boolean
        'Spring Resistance
        Public R() As Double
        Public R0() As Double
        Public Rmin() As Double
        Public Rmax() As Double
        Public x() As Double
        Public x0() As Double
        Public xMax() As Double
        Public xMin() As Double

        Public SvMin As Double
        Public SvMax As Double
        'Geometric Index
        Public nSOIL As Integer
        Public Kx As Double
    End Structure

    ''' <summary>
    ''' Spring is a value type, so assigning one copies it, but kNL is a reference shared by both
    ''' copies.
    ''' </summary>
    Public Structure Spring
        'definition of what the spring is connected to
        Public InNonLinear As Object 'a FE ELEMNT WALL OR CONCENTRATED SPRING EITHER IN WALL OR NOT_ASSIGNED
        'definition of structure of the spring
        Public Name As String
        Public kNL() As Double
        Public Kfix As Double
    End Structure

    ''' <summary>
    ''' Defines the stage object and all of the data needed in it.
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure Stage
        'Stage name and elevation
        Public Name As String
        ''' <summary>
        ''' Stage is a value type. Assigning a Stage copies its scalar fields, while every array
        ''' field and embedded array (such as DR_PRESS.Y) stays shared with the source. A separate
        ''' copy needs each array cloned.
        ''' </summary>
        Public Converge As Double
        Public SurfaceL() As Dpoint
        Public SurfaceR() As Dpoint
        '_______________________________________________________________________________________
        'drive definition
        Public DR_Side As Integer 'left or right of the wall
        Public UseConventional As Boolean 'uses Rankine if True False uses full formulation
        Public UseSprings As Boolean
        Public SpringIsCalculated As Boolean
        Public UseFE As Boolean
        Public Drive_Ka As Boolean
        Public Drive_Ko As Boolean
        Public Drive_Peck As Boolean
        Public Drive_KaTrapezoid As Boolean
        Public Drive_Ka_Mult As Double
        Public Drive_Ka_Htri As Double
        Public Drive_Ka_HtriBot As Double
        Public Drive_Zero_BelowSubgrade As Boolean
        Public Drive_Custom As Boolean 'user specified
        Public Drive_TwoStep_Rect As Boolean
        Public Drive_TwoStep_RM1 As Double
        Public Drive_TwoStep_RM2 As Double
        Public Drive_ForceKaBelowSubgrade As Boolean
        Public Drive_FHWA As Boolean
        ''' <summary>
        ''' This is embedded by value, so it carries the shared-array behaviour described for
        ''' CustomPressureEnvelope.
        ''' </summary>
        Public DR_PRESS As CustomPressureEnvelope
        '_______________________________________________________________________________________
        'resistance definition
        Public Resist_Ko As Boolean
        Public Resist_Kp As Boolean 'otherwise is full Coulomb
        Public Resist_Ko_Custom As Boolean ' user sets M in Ko=M(1-sin(Fi))
        ''' <summary>
        ''' This is the M in Ko = M(1 - sin Fi). For example, M = 1 with Fi = 30 degrees gives Ko =
        ''' 1 - 0.5 = 0.5, and M = 1.2 gives Ko = 0.6.
        ''' </summary>
        Public Resist_Ko_M As Double
        Public Resist_KpDIV As Double
        Public Resist_KpMult As Boolean
        Public Resist_UseCaquot As Boolean
        Public Resist_CaquotEquation As Boolean 'true if old caquot equation is used false Terzaghi and Peck
        Public Resist_UseLancellotta As Boolean
        'At the end of this stage Free earth toe or Fixed earth toe
        Public FreeEarth As Boolean
        Public FixedEarth As Boolean
        Public Multi_Auto As Boolean
        Public Multi_Fixed As Boolean
        Public Mutli_PreviousDx As Boolean
        Public Multi_DistributeF As Boolean
        '_______________________________________________________________________________________
        'initially this class was desigleft for decision making it returns the evaluation of a stage
        Public Use_FS_ROT As Boolean
        Public Use_FS_PAS As Boolean
        Public Use_FS_Embed As Boolean
        Public HasFailed As Boolean
        'Toe results for this stage
        Public ReqToe As Double
        Public ToeFS As Double 'need by decisiom making
        Public Property ToeFSrot As Double
        Public ToeFSrot_Mdr As Double
        Public ToeFSrot_Mres As Double
        Public Property ToeFSpas As Double
        Public ToeFSpas_Fdr As Double
        Public ToeFSpas_Fres As Double
        Public Property ToeFSembed As Double
        Public Property ToeFS_Mob As Double 'need by decisiom making
        Public ToeFSmob_Fdr As Double
        Public ToeFSmob_Fres As Double
        Public Property FS_Active As Double 'need by decisiom making
        Public FS_Active_TRUE As Double 'need by decisiom making
        Public FS_Active_Theory As Double 'need by decisiom making
        '_______________________________________________________________________________________
        Public IsCalculated As Boolean
        Public UseNetWaterForceMethod As Boolean
        ''' <summary>
        ''' This two-dimensional array is Nothing until ReDim'd. FlowNetIsCalculated is a separate
        ''' flag, and nothing in this structure ties it to whether Pwp is allocated.
        ''' </summary>
        Public Pwp(,) As MODwater.GroundWaterPoint
        Public FlowNetIsCalculated As Boolean 'becomes true once calculated.
        Public FShyd As Double 'Safety agains fluid uplift
        Public FSupl As Double 'Safety agains fluid uplift
        Public FShydIsCalculated As Boolean 'becomes true once calculated.
        '_______________________________________________________________________________________

        'Wall Option section
        Public UseWallFRA As Boolean
        Public UseWallFRP As Boolean
        Public UseWallKaC As Boolean
        Public UseWallKpC As Boolean
        Public UseWallAxial As Boolean

        Public UseWallFS As Boolean
        Public FS_STR_Wall As Double 'a parameter used fo this specific stage to factore cantilever interaction as needed
        '=========================================================================================================================

        '_______________________________________________________________________________________
        'for slope stability results
        Public AnalyzeSlopeStability As Boolean
        Public SlopeStabIsCalculated As Boolean 'true if computed results if false you have parameters SLopefS and SlopeSur

        Public SLP(,) As MOD_SlopeStabl.SlopePoint
        Public SlopeS As MOD_SlopeStabl.SlopeSurface
        Public SlopeSur As MOD_SlopeStabl.SlidingSurface
        Public SLPcrit As MOD_SlopeStabl.SlopePoint
        Public SlopeSurfaceIntermediate() As ModBorings.SurfaceLine
        Public CustomSlopeSurface() As ModBorings.SurfaceLine
        Public OptionStoreIntermediateSlopes As Boolean


        '_______________________________________________________________________________________
        'cost estimate
        Public Cost_S As MOD_COST.StageCost
        '_______________________________________________________________________________________

        Public UseCost As Boolean
        Public UseAutoSchedule As Boolean
        Public CostIsCalculated As Boolean 'true after successful calculation
        ''' <summary>
        ''' A new Stage holds the DateTime default here until a date is assigned. Code that compares
        ''' or subtracts dates should not treat that default as a real start.
        ''' </summary>
        Public Stage_StartDate As DateTime
        Public Stage_EndDate As DateTime
        Public Stage_Overlap As Double
        Public Stage_Duration As Double
        '_______________________________________________________________________________________
        'Basal Stability Options
        Public Calculate_BasalFS As Boolean
        Public FS_BasalStability As Double
        Public FS_BasalIsCalculated As Boolean
        '_______________________________________________________________________________________
        'Results of stage analysis
        Public EI_Stiff As Double
        'Deflection at the ground surface of a conventional model in inches
        Public DX_Clough As Double
        Public DX_CloughP As Double
        Public FS_Clouph As Double
        Public FS_Bearing As Double
        Public Clough_Calculate As Boolean
        Public Clough_Factors As Boolean
        Public Clough_IsCalculated As Boolean
        Public UndrainedAnalysis As Integer
        '_______________________________________________________________________________________
        ' soil code definitions or overwrite
        Public SoilCode_Use As Boolean
        Public SoilCode_Index As Integer  'index of the soil code in the array SoilCodeArray
        Public SoilCode_Case As Integer   'which formulation to use
        '_______________________________________________________________________________________
        'settlement analysis storege
        Public SETTL_Calc As Boolean
        Public SETTL_Spring_Clough As Boolean 'true if use Clough equations instead of linear regresssion
        Public SETTL_SupportsArePermanent As Boolean
        Public SETTL_nD As Integer
        Public SETTL_xy() As Dpoint
        Public SETTL_dv() As Double
        Public SETTL_Dvsmax As Double
        Public SETTL_Avs As Double
        Public SETTL_Ahs As Double
        Public SETTL_Dvcmax As Double
        Public SETTL_Avc As Double
        Public SETTL_Ahc As Double
        Public SETTL_DcminF As Double
        Public SETTL_DsF As Double
        Public SETTL_Dc As Double
        Public SETTL_iFP As Double
        Public SETTL_Calculated As Boolean
        Public SETTL_Max As Double
        Public SETTL_Min As Double

        Public SETTL_RAT_CANT As Double
        Public SETTL_RAT_SUP_INPLACE As Double
        Public SETTL_RAT_SUP_REMOVED As Double
        'intermediate
        Public SETTL_AVX As Double 'avx for left side where b is always >0
        Public SETTL_AVY As Double
        Public SETTL_Am As Double
        Public SETTL_As As Double
        Public SETTL_Apl As Double
        Public SETTL_Ad As Double
        Public SETTL_Ab As Double
        Public SETTL_Acs As Double
        Public SETTL_DxSurface As Double
        Public UPRESSL As CustomPressureEnvelope
        Public UPRESSR As CustomPressureEnvelope
        '_______________________________________________________________________________________

        'For Paratie used only
        Public STRIP_UseParatie As Boolean 'true if parcipate in Paratie
        Public STRIP_BETA As Double 'uses Beta angle 1 is vertical 0 is horizontal
        '_______________________________________________________________________________________

        'Plane Strain add on
        Public STAT() As DEEP_Statistic
        Public STAT_ConfidenceParameters As DEEP_Statistic
        '_______________________________________________________________________________________

        Public UseMultipleCodes As Boolean
        Public Mult_Codes() As Boolean
        Public Mult_CodesIsIncluded() As Boolean
        Public mClay As Double
        Public mElasticLoads As Double
        Public Use50PerCentLimitStiffProfiles As Boolean

        '_______________________________________________________________________________________
        ' cutoff elevation
        Public Zcut As Double
        Public Use_Zcut As Boolean
        '_______________________________________________________________________________________
        'Earthquake or SEISMIC ANALYSIS
        Public EQ_Use As Boolean
        Public EQ_IsCalculated As Boolean
        Public EQ_Method As Integer
        Public EQ_UseCodeAx As Boolean
        Public EQ_CodeIndex As Integer
        Public EQ_ax As Double
        Public EQ_ay As Double
        Public EQ_B As Double
        Public EQ_Hexc As Boolean ' true is h is based on cutoff depth in cohesive soil

        Public EQ_Utop As Double 'used when ay is top veriable
        Public EQ_Ubot As Double 'used when ay is bottom veriable
        Public EQ_Ztop As Double 'elevation from wall top to set Utop for stage
        Public EQ_Zbot As Double 'elevation at wall top to set Ubot for stage

        Public EQ_Ru As Double 'pore pressure ratio.
        Public EQ_kFlag As Integer
        Public EQ_St As Double 'stage duration.

        Public EQ_AutoDisplacement As Boolean
        Public EQ_aHbase As Double 'base acceleration for horizontal displacement
        Public EQ_S As Double
        Public EQ_R As Double
        Public EQ_Gamma As Double
        Public EQ_kH As Double
        Public EQ_Kv_UH As Double
        Public EQ_Kv_DH As Double
        Public EQ_ZS As Double
        Public EQ_DXallowDes As Double
        Public EQ_VmaxByAmax As Double
        Public EQ_aMax As Double
        Public EQ_Tc As Double
        Public EQ_vMax As Double
        Public EQ_Fo As Double
        Public EQ_SoilType As String
        Public EQ_WallIsRigid As Boolean
        Public EQ_UseCustomHwall As Boolean
        Public EQ_UseWallInertia As Boolean
        Public EQ_Hwall As Double


        'ITA 2007
        Public EQ_ITA_alpha As Double
        Public EQ_ITA_beta As Double
        Public EQ_ITA_Us As Double 'used instead of c. but we don't use this
        '=======================================================================
        'Raymond
        Public EQ_Rmethod As Integer  'FE,42,M0
        Public EQ_HydroDynamic_UsePressures As Boolean
        Public EQ_FEQsoil As Double 'Earthquake force on soil in Kips 
        Public EQ_FEQwater As Double 'Earthquake force on water in Kips
        '=======================================================================
        Public STRmax As Double

        Public IncludeInReport As Boolean

        Public Use_UserTiebackGEOFS As Boolean
        Public FS_TiebackGEO As Double
        Public Use_UserTiebackSTRFS As Boolean
        Public FS_TiebackSTR As Double

        Public UseMaxPassivePressure As Boolean 'use as user input or automatic based on wall bending
        Public PassiveMaxPressure As Double 'an absolute value of maximum o what is to be used
        Public UseElasticityRigidityEquations As Boolean
        Public PARATIE_UseConventionalFS As Boolean
        Public UseLongTermConditions As Boolean  'use full pressures no reduction in M or material
        Public UseWedgeOptimization As Boolean
        Public WallIsActive As Boolean
        Public WallBottomActive As Double  '0 fully active, 1 at zero active
        Public WallTopActive As Double   ': the wall is partially active at the top with this ratio
        Public Wedge_ForcePAS As Boolean
        Public Wedge_ForceACT As Boolean
        'Select wedge optimization
        Public Wedge_ACTmin As Double
        Public Wedge_ACTmax As Double
        Public Wedge_PASmin As Double
        Public Wedge_PASmax As Double
        Public Wedge_PAS_DX As Double
        Public Wedge_ACT_DX As Double
        'WATER definition
        Public UseDifferentCenterWaterEL As Boolean
        Public QwaterFlow As Double 'in cfs
        Public WaterIsPluggedLeft As Boolean 'counts as but sets the amount of water flow is nearly zero (values will fail to converge).
        Public WaterIsPluggedRight As Boolean
        Public IncludeWallFrictionForClays As Boolean
        Public SlopeCharacterize As Integer
        '1. test ALL Circles, 2. test circles from borings

        Public FSslopeMinSuggested As Double
        Public Calculate_AxialGEO As Boolean
        Public AxialGeoIsCalculated As Boolean
        Public UseSimpleSpanMoments As Boolean
    End Structure

    ''' <summary>
    ''' Defines a support that is attached to a FE model
    ''' </summary>
    Public Structure Support
        'definition of the support
        Public [Type] As Integer
        ' 0-2  not used or currupt
        ' 3 connected to wall and wall
        ' 4 connected to wall and pile
        ' 5 connected to pile and pile
        ' 6 external support floating
        ' 7 Grounded support
        Public Index As Integer 'segment# location
        Public WallIndex As Integer
        Public WallIndexEnd As Integer 'if connected to Cap or waler at start or End
        Public WaleBeamIndex As Integer
        Public WaleBeamIndexEnd As Integer

        Public Z As Double
        Public X As Double 'used someid now for plotting full section some day remove from everywhere.
        ''' <summary>
        ''' Support is a value type. Copying one shares all of its per-index arrays, such as
        ''' IsActive, Fx and Prestress, with the source.
        ''' </summary>
        Public IsActive() As Boolean
        Public Fx() As Double 'force
        Public FxST() As Double 'force at the start of a multi-stage analysis
        Public FxEND() As Double 'force at the end of a multi-stage that will be removed.
        Public IsPrestressed() As Boolean
        Public Prestress() As Double
        Public IsFixedatWall() As Boolean
        Public IsFixedatEnd() As Boolean
        Public AutoLength() As Boolean 'used when auto adjust is checked.
        Public ResultsExist() As Boolean
        Public Flat() As Double

        Public M() As Double
        Public MxALL() As Double
        Public MxULT() As Double
        Public MyALL() As Double
        Public MyULT() As Double

        'misc geometry
        Public Angle As Double
        Public EI As Double
        Public EA As Double
        'properties
        Public S As Double 'spacing
        Public Lfree As Double
        Public Lfix As Double
        Public Rfix As Double
        Public LuH As Double 'in x direction
        Public LuV As Double  'in y direction
        Public UseCustomUnbraced As Boolean
        Public Kx As Double
        Public wL() As Double
        Public ThermalE() As Double 'force and not strain: force expected
        Public StressCheck() As Double
        Public StressCheckGEO() As Double
        Public StressCheckSTR() As Double

        'Max Calculations
        Public StressCheckMax As Double
        Public StressCheckMaxSTR As Double
        Public StressCheckMaxGEO As Double
        Public Pall() As Double
        Public Pult() As Double
        Public PallSTR() As Double
        Public PallGEO() As Double
        Public PultSTR() As Double
        Public PultGEO() As Double
        Public Rmax As Double
        Public Rmin As Double
        'Global Max
        Public RmaxGlobal As Double
        Public RminGlobal As Double
        Public StressCheckMaxGlobal As Double
        Public StressCheckMaxSTRGlobal As Double
        Public StressCheckMaxGEOGlobal As Double
        Public iSTmaxCHK As Integer
        Public iSTmaxSTR As Integer
        Public iSTmaxGEO As Integer
        '----------------------
        Public AllowTension As Boolean

        Public kROT As Double 'stiffness in plane
        Public FSP_MAX As Double
        Public FSP_MIN As Double 'limits
        Public AnglePlane As Double 'angle between support member and the plane
        Public ename As Double
        Public kT As Double

        Public UseElastoPlastic As Boolean
        Public UseMaterialStiff As Boolean
        Public MatIndex As Integer
        Public MatType As Integer  'defines if strut or pile
        Public ELPL_stiff As Double
        Public IsPile As Boolean  'defines if the support is connected to a pile
        Public IsPermanent As Boolean 'if we can use it as if we let it remain into a second phase
        Public FS_ULT() As Double 'LRFD capacity versus demand calculations for Geotech and Structural
        Public FS_GEO() As Double
        Public ML() As Double 'demand on the left side of the slab
        Public MR() As Double 'demand on the right side of the slab
        Public MCFactored() As Double 'factored demand
        Public MLfactored() As Double 'factored demand
        Public MRfactored() As Double 'factored demand
        Public MxULTtop() As Double
        Public VL() As Double 'shear on left side of the member
        Public VR() As Double 'shear on right side of the member
        Public VLfactored() As Double 'factored demand
        Public VRfactored() As Double 'factored demand
        Public VultL() As Double 'factored demand
        Public VultR() As Double 'factored demand

        Public MomentEffective As Double 'for prop with cantilever effect this is He
        Public DetectPath As MOD_NewDrawingFunctions.DetectionPath 'header for easy loop with faster speed some day
        Public IsHelicalAnchor As Boolean
        Public IsSlave As Boolean
        Public TreatSlabAsPlug() As Boolean
        'VS provide connection between W&B cap or waller with abulance to get for each
        Public uBottom() As Double 'support prestress only affects bottom of wall and ust to neutralize primary stresses

        'GEO STR 
        Public CapGEOcalc() As String
        Public CapSTRcalc() As String
    End Structure

    ''' <summary>
    ''' Class that holds a surcharge elastic load
    ''' </summary>
    Public Structure Surcharge
        ''' <summary>
        ''' Z, qZ and qX are two-dimensional while X is one-dimensional. All four are Nothing until
        ''' ReDim'd, and copies of a Surcharge share them.
        ''' </summary>
        Public IsSurface As Boolean
        Public IsOnWall As Boolean
        Public IsElastic As Boolean
        Public IsActive() As Boolean
        Public IsAtLeft As Boolean
        'Surcharge Definition
        Public Name As String
        Public KeepBehindWall As Boolean
        Public XkeepBack As Double
        Public X() As Double 'distance
        Public Z(,) As Double 'elevation
        Public qZ(,) As Double 'For vertical surcharge Pz or for line pressure P
        Public qX(,) As Double 'For vertical surcharge Pz or for line pressure P
        Public WallIndex As Integer
        Public IsPerm As Boolean    'Surcharge is permanent
        Public IsFieldSurcharge As Boolean 'yes it acts as a barrior
        Public DetectPath As MOD_NewDrawingFunctions.DetectionPath
        Public CutOffAboveElevation As Boolean

    End Structure

    ''' <summary>
    ''' Propeties used to convert Dimension from one unit to another
    ''' all real variables are set to one (1) for direct use with no correction
    ''' </summary>
    Public Structure UnitConversion
        'This defines the unit used in problem solving
        'Default Value = 1 no conversion ingrid units used
        'UnitP = Kip
        'UnitL = in
        'UnitT = deg
        'UnitM = lb
        'pounds per cubic inch
        Public Name As String
        ''' <summary>
        ''' A new UnitConversion has every Double at 0, not 1. A multiplier of 0 would turn every
        ''' converted value into 0, so each field must be set before the instance is used.
        ''' </summary>
        Public L As Double 'Length
        Public D As Double 'deflections
        Public Dx As Double
        Public g As Double 'soil gamma
        Public F As Double 'units of force
        Public E As Double 'units modulus of elasticity
        Public A As Double 'area
        Public fc As Double 'cemenitous
        Public S As Double 'stress
        Public c As Double 'cohesion
        Public M As Double 'units of moment
        Public I As Double
        Public Sx As Double
        Public W As Double 'Joist weight
        'Multipier to use to dimension current unit to Feet or US Gallons
        Public PR As Double ' permiability e=k*i
        'raaf note (reader matches here to correct unit to use)
        Public rL As Integer 'Length
        Public rD As Integer 'deflections
        Public rDx As Integer
        Public rg As Integer 'soil gamma
        Public rF As Integer 'units of force
        Public rE As Integer 'units modulus of elasticity
        Public rA As Integer 'area
        Public rfc As Integer  'cemenitous
        Public rS As Integer 'stress
        Public rc As Integer 'cohesion
        Public rM As Integer 'units of moment
        Public rI As Integer
        Public rSx As Integer
        Public rW As Integer
    End Structure

    ''' <summary>
    ''' this is user defined variable structure that is used as input to define a section
    ''' that is used as the leading beam in a user-defined wall along with the hight, extera flangs
    ''' </summary>
    Public Structure UserBeam
        ''' <summary>
        ''' UserBeam holds only scalars, so copying one gives a fully independent value.
        ''' </summary>
        Public Ztop As Double
        Public Zbot As Double
        Public I As Double
        Public t As Double  'thickness
        Public UserMatIndex As Integer 'Steel Soldier Beam
        Public E As Double
        Public ERC1 As Integer
        Public ERC2 As Integer

    End Structure

    ''' <summary>
    ''' Creates a defintion of a wall within a FE Model
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure Wall
        ''' <summary>
        ''' Wall is a value type with many array fields. Copying a Wall duplicates only its scalars
        ''' and shares every array, so changing one copy's arrays changes the other's.
        ''' </summary>
        Public Name As String
        Public WallType As Integer
        Public WallTypeClassIndex As Integer 'to include deeper classifications
        Public PileType As Integer
        Public PipeIsCustom As Boolean
        Public DELTA As Double 'kips
        'VARIABLES needed at various times
        Public Nd As Integer 'discrete
        Public X As Double  'absolute coordinates must be set when displayed
        Public Y As Double
        Public L As Double
        Public Lb As Double
        Public W As Double 'width
        Public S As Double 'sPACING
        Public Top As Double
        'Elevations For Various points within a wall used for distribution of structures
        Public EL() As Double
        'Spring Model results 
        Public UseElPass As Boolean
        Public ELpass As Double
        Public iPass As Integer
        Public iExc() As Integer
        Public iSur() As Integer
        'UseReinforcement means stiffness is calculated based on cracking etc
        Public EI(,) As Double
        Public MultL(,) As Double
        Public MultR(,) As Double
        Public VultL(,) As Double
        Public VultR(,) As Double
        Public Mcrack() As Double
        Public UseReinforcement As Boolean
        Public StressCheck(,) As Double
        Public StressCheckM(,) As Double
        Public StressCheckV(,) As Double

        Public Sheet As MOD_SheetPiles.SheetPile
        Public Beam As MOD_SteelBeams.SteelBeam
        Public UseDoubleChannel As Boolean
        Public ChannelOffset As Double
        Public BMSTL_Check As MOD_SteelBeams.Beam_Check
        Public Diaphragm() As MOD_Slabs.Slab 'Basic pressure bearing structures
        Public UseMultipleSlabs As Boolean
        Public Lslabsection() As Double
        'for concrete structures
        Public Fc As Double
        Public Econc As Double
        Public FyRebar As Double
        Public Esteel As Double
        Public FySteel As Double
        Public FcTP As Double ' used for crack checking
        Public UsePlainConcrete As Boolean
        Public gConc As Double 'specific weight
        Public gSteel As Double
        Public WI(,) As Double 'reinforcement weight per linear snch of wall stem
        Public WJ(,) As Double
        Public WIL(,) As Double 'reinforcement weight per linear snch of wall stem
        Public WJL(,) As Double
        Public ConcMatIndex As Integer
        Public ConcSteelIndex As Integer
        Public SteelMatIndex As Integer 'used by sheeppiles and soldier beams

        Public vP As Double
        Public Elcut As Double
        'these drive and resistance are added to the pressure envelope for current section
        Public Spass As Double
        Public Sact As Double

        'WATER code definitions or overwrite
        Public Swater As Double
        'in stage analysis this is forced that the first stage is when none of the structures are in place
        Public Nstage As Integer
        Public DoNotUseBaseWall(,) As Boolean
        'Terminations of supports to wall
        Public TpresI(,) As Double
        Public TpresJ(,) As Double
        Public QpresI(,) As Double
        Public QpresJ(,) As Double
        'added 2-19-08 pressures destributed from strongback
        Public WpresL(,) As Double
        Public WpresR(,) As Double
        Public HTL(,) As Double
        Public HTR(,) As Double
        'Net water pressure
        Public Wnet(,) As Double

        'added 3-20-06 to compensate slope stability correction friction
        Public SvTL(,) As Double
        Public SvTR(,) As Double
        Public SvL(,) As Double
        Public SvR(,) As Double
        'This is for the charaterization of structural capacity of a free head wall as external support
        Public Sur(,,) As Double
        'earthquake added 1-19-2010
        Public EQI(,) As Double
        Public EQJ(,) As Double 'dynamic forces due to soil on wall separate from line forces
        Public EQIw(,) As Double
        Public EQJw(,) As Double 'dynamic forces due to water

        Public DXmax As Double
        Public DXmin As Double
        Public iST_DXmax As Integer
        Public iST_DXmin As Integer
        ''' <summary>
        ''' These are arrays of SoilSpring structures. Each element's own arrays (R, x, Fr and so
        ''' on) are Nothing until sized separately, so sizing SpLI alone does not make SpLI(i).R
        ''' usable.
        ''' </summary>
        Public SpLI() As SoilSpring
        Public SpLJ() As SoilSpring
        Public SpRI() As SoilSpring
        Public SpRJ() As SoilSpring
        'these hold the results of the Spring Model from running deep process
        'similar but different from a STAGE in that they must make EI count
        Public EIeff(,) As Double
        'Since EI can change with what is plastic these hold that information
        Public P(,) As Double
        Public M(,) As Double
        Public VI(,) As Double
        Public VJ(,) As Double
        Public dx(,) As Double 'left positive in
        Public dxSlave(,) As Double  '
        Public an(,) As Double
        'after all stages are run these are added here.so we can design the pile or connection to wall
        Public MenvP() As Double
        Public MenvN() As Double
        Public VIenvP() As Double 'these are separte so desing can account for which side it acts
        Public VJenvP() As Double
        Public VIenvN() As Double
        Public VJenvN() As Double
        Public DXenvP() As Double 'these we keep the lowest as the highest is usually low
        Public DXenvN() As Double 'here we keep the largest algebraic deflection
        Public MmaxP As Double
        Public MmaxN As Double
        Public iMaxP As Integer
        Public iMaxN As Integer
        Public McapCritL As Double 'frp=tr
        Public McapCritR As Double
        Public VmaxN As Double
        Public VmaxP As Double
        Public VcapCritL As Double
        Public VcapCritR As Double
        'these are for wall design
        Public DFrictionType As Integer

        Public DFR As Double 'D/F ratio can be used to create a penetration for capacity calcilations
        Public DFRP As Double 
        Public adhesionPer As Double 'this clays only controls the ratio of the adhesion given as a percentage of c
        'this is the reduction in base capacity due to a clay run near the base of the piling or is part of a layer.
        'Cladded pile pergentage is computed here
        'this reduced the F coefficient
        Public nPoissonI() As Double
        Public nPoissonJ() As Double
        Public BL() As Double
        Public BR() As Double

        Public RT_Istem As Integer 'this is the element # in the FE model that represents the center of the wall
        'n-stems and supports are attached to intermediate and not to the center

        'Arbitrary user defined beams for pile and wingwalls for now used in piling only
        Public UserBeams() As UserBeam
        Public SP_ClaysIgnore As Boolean
        Public SP_ClaysM As Double

        Public FillWConcrete As Boolean 'means that when calculating margin of soldier pile only concrete considered minus core
        Public ThreadReduce As Double 'percentage of non-thread area (net area)
        Public UsePipeThread As Boolean

        Public FIX_ROT_top As Boolean
        Public FIX_ROT_bot As Boolean
        Public FIX_TR_top As Boolean
        Public FIX_TR_bot As Boolean

        'LAGGING DEFINITION
        Public LagType As Integer 'conctrete, timber Hyden Miner
        'user defined material structural properties to be used when lagging type =3
        Public LagPosition As Integer 'if -1 under soldier, 0 inbetween,1: over the soldier
        ''' <summary>
        ''' This index is listed as used when the lagging is concrete over the soldiers;
        ''' LagIndex_Timber below plays the same part for timber.
        ''' </summary>
        Public LagIndex_Conc As Integer  'if lagging is concrete over soldiers index into concrete materials
        Public LagIndex_Timber As Integer 'if lagging is timber over soldiers using the index into timber matrtials
        Public LagPositionUser As Double
        'This the lesser of the span capacity, or the capacity of the soldier beam over tributary width
        Public LagMcap() As Double
        Public LagVcap() As Double 'These are not global I couldn't tell.
        Public LagFSm() As Double ' 2-9-2011 this is the lowest FS over all stages original must be over 1
        Public LagFSv() As Double ' 2-9-2011
        Public LagM() As Double 'moment over the center of the lagging
        Public LagV() As Double 'shear over the center of the lagging
        Public LagP() As Double 'distributed load or pressure (might be unified with the wall
        Public LagPressure() As Double
        Public LagSpan As Double
        'STAGE RESULTS STORED IN THE WALL
        Public MmaxST() As Double
        Public MminST() As Double
        Public VmaxST() As Double
        Public VminST() As Double
        'Table Shaped data
        Public MenvPglobal() As Double
        Public MenvNglobal() As Double
        Public MmaxNglobal As Double
        Public MmaxPglobal As Double 'added 8-25-2009
        Public DXenvPglobal() As Double
        Public DXenvNglobal() As Double
        Public VIenvGlobalP() As Double
        Public VJenvGlobalP() As Double
        Public VIenvGlobalN() As Double
        Public VJenvGlobalN() As Double
        Public VmaxGlobal As Double
        Public VminGlobal As Double
        'this stores the Top reinorcement during the life of the project in the stem of the wall
        Public STRmaxM As Double
        Public STRmaxV As Double
        Public STRmax As Double
        Public STRmaxMST() As Double
        Public STRmaxVST() As Double
        Public STRmaxST() As Double
        Public iST_STRmaxM As Integer
        Public iST_STRmaxV As Integer
        Public iST_STRmax As Integer
        Public i_STRmaxM As Integer
        Public i_STRmaxV As Integer
        Public i_STRmax As Integer
        'Added 8-25-2009
        Public iST_MMaxP As Integer
        Public iST_MMaxN As Integer
        Public DetectPath As MOD_NewDrawingFunctions.DetectionPath 'header for easy loop with faster speed some day
        '======================================================================================================
        'this is computed here and can be moved to sub MAxima
        Public ServiceStressesExistB As Boolean
        Public FIC(,) As Double 'concrete stress
        Public FIS(,) As Double 'concrete stress
        Public FICmaxST() As Double
        Public FICmaxENV As Double 'concrete stress
        Public FISmaxST() As Double
        Public FISmaxENV As Double 'concrete stress
        'added 10-20-04
        'added 12-02-05
        Public PmaxST() As Double
        Public PminST() As Double
        Public Pmax As Double
        Public Pmin As Double

        Public iHydL(,) As Double
        Public iHydR(,) As Double
        '=================================================================

        'added 8-25-2009
        'for pipepile only iStem=0
        'barette iStem=3 is stem of the wall and 4 are the flanges or extra plate elements to be used in future
        Public ConcreteEffectI As Double
        Public PipesIncludeConcreteCap As Boolean
        Public Shear_ReinforcementIsChecked As Boolean
        Public Shear_MeetsMinArea As Boolean
        Public Shear_MinShearAreaCode As Double
        Public Shear_ShearAreaProvided As Double
        Public Shear_MaxSpaceV As Double
        Public Shear_MinSpaceV As Double
        Public Shear_MeetsSpacing As Boolean
        Public Shear_MinSize As Double
        Public Shear_MeetsMinSize As Boolean
        '======================================================
        Public LxUnbraced_Subgrade As Double
        'added 3-9-2011 HERE IS THE COMPLETE LIST OF SLABS WHEN YOU HAVE MULTIPLE SLABS THAT CROSS THE SOLDIER
        'BEAM HELP US BROKE DOWN ALL THE SLAB SECTIONS THAT EXIST AT THIS SOLDIER BEAM
        Public SlabIndex() As Integer
        Public Crack_Checked() As Boolean
        Public Crack_Width() As Double
        Public Crack_IsTop() As Double
        Public Crack_Good() As Double
        'LRFD AXIAL geometric cap


        Public PaxialCapCompressionGEO(,) As Double
        Public PaxialCapCompressionGEO_DES(,) As Double
        Public PaxialCapTensionGEO(,) As Double 'sliding resistance against uplift
        Public PaxialCapTensionGEO_DES(,) As Double 'sliding resistance against uplift
        Public PaxialBearingCap() As Double 'in OHBDC
        Public PaxialBearingCap_DES() As Double 'OHBDC

        'added 6-27-2014 for multiple piles spaced more than 1 foot Lpile off set from this end of wall
        Public UsePileOffset As Boolean
        Public PileOffset As Double
        Public PileOffsetRigidBehavior As Boolean 'This is replacing a pile with a rigid or a tie back
        Public PileOffsetStiffnessFactor As Double
        Public adhesionPerSu As Double ' intoducing a separate CLAY ADHESION WITHOUT COVER
        Public UseCover As Boolean 'going back to conventional nomination of s top and s bot to work with complex stresses

        Public IsActive() As Boolean 'how is that this wall is active in which stage
        Public IsSlave As Boolean 'this means that this wall element is just attached
        'WE NEED FOR EACH STAGE, each pile cap (single). This retains the pressure from previous stage
        Public Secant_StressRo() As Double 'residual pressure from previous stage
        Public Secant_StressRi() As Double 'residual pressure from previous stage
        Public Secant_QuCap() As Double 'perhaps allow steadily increasing capacity with depth
        Public Secant_QuCapT() As Double 'perhaps allow steadily increasing tension capacity with depth


        Public PdesignComp(,) As Double
        Public PdesignTension(,) As Double
        Public PileCapIsCalculated() As Boolean
        Public PileCap_Comp() As Double
        Public PileCap_Tension() As Double
        Public PileCap_CompMIN As Double
        Public PileCap_TensionMIN As Double
        Public PileCap_CompGlobal As Double
        Public PileCap_TensionGlobal As Double
        Public RAT_PileComp() As Double
        Public RAT_PileTension() As Double
        Public RAT_PileCompENV As Double
        Public RAT_PileTensionENV As Double
        Public RAT_PileCompGlobal As Double
        Public RAT_PileTensionGlobal As Double
    End Structure

End Module
