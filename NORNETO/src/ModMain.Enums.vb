Partial Module ModMain

    ' Integer codes of Wall.WallType (MOD_DesignSections.WallTypeClass.vb:18, FRM_QuickWall.WallInputValidation.vb, FRM_Wall.GetWall.vb):
    ' 0 soldier pile, 1 sheet pile, 2 secant, 3 tangent, 4 diaphragm, 5 SPTC, 6 custom (UserBeams),
    ' 7 RT (retaining) wall. Codes 8 and up are not wall types the program writes, so the names
    ' below that carry them never match a wall.

    ''' <summary>Wall.WallType codes under the names the callers use.</summary>
    Public Enum WallTypes
        SoldierPileWall = 0
        Soldier_Pile_N_Lagging = 0
        Timber_Lagged = 0           ' soldier piles with timber or concrete lagging (LagType)
        SheetPileWall = 1
        Sheet_Pile = 1
        Sheet = 1
        SecantPileWall = 2
        Secant_Piles = 2
        Berlin = 2                  ' alternating filled and unfilled piles at half spacing
        TangentPileWall = 3
        Tangent_Piles = 3
        RC_Wall = 3                 ' contiguous reinforced piles
        DiaphragmWall = 4
        Diaphragm_Wall = 4
        DiaphramWall = 4
        Diaphragm = 4
        Concrete = 4
        UTrench = 4                 ' left/right slab reinforcement of Diaphragm(0)
        SPTCWall = 5
        Concrete_n_Soldiers = 5     ' soldier pile and tremie concrete wall
        ONGradeU = 5
        CustomWall = 6
        TimberBlock = 6             ' listed by UserBeams
        ArbitaryWall = 7
        RETAININGWALLSHORING = 7
        Retaining_wall_P = 7
        wtContinuousBeam = 8
        FIELD_SURCHARGE = 9
        intLateral_Loading = 10
    End Enum

    ''' <summary>RT wall code of Wall.WallType (MOD_DetectItems: the branch calls Detect_RT_Wall).</summary>
    Public Enum WallType
        RETAINING_WALL = 7
    End Enum

    ''' <summary>Wall.WallType code of the RT wall, the wall with its own drawing routine.</summary>
    Public Enum DinoWallType
        geoWall = 7
    End Enum

    ''' <summary>Wall.WallType codes as read by the wall/soil property table (MOD_DesignSections_3_SoilProperties.vb).</summary>
    Public Enum PileContType
        Diagram = 0
        Sheet = 1
        SoldierDriven = 2
        SoldierVibro = 3
        Secant = 4
        Tangent = 5
        Sectional_ATRIUM = 6
        Combined_ATRIUM = 7
    End Enum

    ''' <summary>Wall.WallType codes of the wall capacity routine (ModMain.TiebackAndMomentCapacity.vb Update_WallCapacity_M).</summary>
    Public Enum MOD_PileShapes
        HSsingle = 0
        HSsheet_pile = 1
        HSdbl_ibeam = 2
        HSdbl_channel = 3
        CIP_slurry = 4
        permanent_pipe = 5
        cellular_cofferdam = 6
        wood_treated = 6
        fiber_reinforced_concrete = 6
        retaining_wall = 7
    End Enum

    ''' <summary>Wall.WallType codes when the wall is drawn (ModMain.DrawWall.vb). 0 is tested as a literal beside btConcretePile.</summary>
    Public Enum enum_BoundaryElementType
        btSheetPile = 1
        btSecantPile = 2
        btConcretePile = 3
        btSlurryWall = 4
        btSoilMixing = 5
        btLysimeter = 6
        btBrace = 7
    End Enum

    ''' <summary>Wall.WallType codes of the design-section capacities (ModMain.DesignSectionWallCapacities.vb).</summary>
    Public Enum DesignWallType
        Lagging_Timber = 0
        SteelSheetPile_X = 1
        SecantPile_X = 2
    End Enum

    ' Integer codes of Support.Type (FRM_ModSupport.GetSupport.vb): 0 tieback/anchor, 1 strut, 2 raker,
    ' 3 slab, 4 fixed support, 5 spring. Codes 6 and up are not support types the program writes.

    ''' <summary>Support.Type codes under the names the callers use.</summary>
    Public Enum SupportType
        TIEBACK = 0
        GroundAnchor = 0
        ActiveGroundAnchor = 0
        Anchor_Active_Area_or_Passive_Rock = 0
        STRUT = 1
        Brace = 1
        RAKER = 2
        Wale = 2
        SLAB = 3
        FloorSlab = 3
        Slab_at_Ground_Line = 3
        FixedEarthSupport = 4
        BoltPlate = 4
        SpringSupport = 5
        Walking_Beam = 5
        All_successive_soil_springs = 5
        TIEROD = 6
        DEADMAN_ANCHOR = 7
        Sheet_Pile = 8
        Sheet_Pile_Wall_at_Pt = 9
        ' the four support kinds with capacities (Pall, PallSTR, PallGEO) in the report (Reports.CapacitiesShadingGraphs.vb)
        Continious_Without_Weirs = 0
        Continious_With_Vertical_Weirs = 1
        Continious_With_Horizon_Weirs = 2
        Vertical_Wall = 3
    End Enum

    ''' <summary>Support.Type codes when supports are printed (ModMain.ExcavationTiebackStrutPrinting.vb) and oriented (ModMain.ReactionPrintWallString.vb).</summary>
    Public Enum enumSupportType
        Tieback = 0
        Anchor = 0
        Strut = 1
        Raker = 2
        RakerBot = 2
        Slab = 3
        FixedSupport = 4
        Rankine = 4
        SpringSupport = 5
        UserSpring = 5
        RakerTop = 6
    End Enum

    ''' <summary>Support.Type codes for the axial wall load (ModMain.TiebackAndMomentCapacity.vb).</summary>
    Public Enum MOD_SupportTypes
        Tieback = 0
        HorizontalStrut = 1
        InclinedStrut = 2
        ConcreteSlab = 3
        Beam = 4
        WaleAnchor = 5
        TemporaryCable = 6
    End Enum

    ''' <summary>Support.Type codes for the support-force factors (ModMain.ConcreteRedesignSafetyFactors.vb).</summary>
    Public Enum eSupportType
        Anchor = 0
        Strut = 1
        BraceWithAnchors = 2
        BraceWithPiles = 3
        TensionPile = 4
        ExternalSpring = 5
    End Enum

    ''' <summary>Support.Type codes of the angle dimensions (ModMain.RatioDiagramsStageDimensions.vb): tiebacks and rakers.</summary>
    Public Enum SUPPORT_TYPE
        HYBRID_ELEMENT_TYPE = 0
        WELL_ELEMENT_TYPE = 2
    End Enum

    ''' <summary>Support.Type codes read by the support loader (ModMain.StringToSupport.vb).</summary>
    Public Enum enumMatSupportType
        isAnchor = 0
        isJoint = 1
    End Enum

    ''' <summary>Support.MatType: index of CBX_MatType (FRM_ModSupport.SupportFormAndResults.vb), 0 = material element.</summary>
    Public Enum enumMatType
        MaterialElement = 0
    End Enum

    ''' <summary>PrescribedLoad.Type: 0 relative, 1 absolute (ModMain.StageTreeText.vb).</summary>
    Public Enum PrescType
        Relative = 0
        Absolute = 1
    End Enum

    ''' <summary>Stage.UndrainedAnalysis: 0 all drained, 1 all undrained, 2 only undrained clays (FRM_Calculations).</summary>
    Public Enum UndrainedConditions
        DrainedCU = 0
        UndrainedFSu = 1
        UndrainedBoth = 2
    End Enum

    ''' <summary>DesignSection.MySteelCode indexes of SteelCodes (DeepMainElegant.UpdateGuiDesignSection.vb).</summary>
    Public Enum DesignCodesHS
        AISC_WSD89 = 0
        AISC_LRFD99 = 1
        MNL_27_WSD = 3
        AISC_LRFD2010 = 6
        BSI_5950_98_2KCL = 8
        AS4600 = 9
    End Enum

    ''' <summary>Item codes of the edit branch in MOD_DetectItems.ItemContextCommands.vb, the same order as its 0-10 branch.</summary>
    Public Enum SoilObjects
        LINELOAD = 0
        VEHICLE = 1
        AREA_SURCHARGE = 2
        SOIL_NAIL = 3
        WALL_SECTION = 4
        WALL_SECTION_DEF = 5
        SN_FACING = 6
        SOIL_REINFORCEMENT = 7
        MOMENTLOAD = 8
        MSE_WALL = 9
        PRESCRIBED_SECTION = 10
    End Enum

    ' ProjectInformation.UnitSystem: 1 = US/English, 2 to 6 = metric systems (MODprojectInfo.vb).

    ''' <summary>ProjectInformation.UnitSystem codes (hit-testing).</summary>
    Public Enum UnitsType
        EnglishUnits = 1
        SIunits = 2
    End Enum

    ''' <summary>ProjectInformation.UnitSystem codes.</summary>
    Public Enum UNIT_SYSTEM
        US = 1
        ENGLISH = 1
        IMPERIAL_UNITS = 1
        SI = 2
        SI_UNITS = 2
    End Enum

    ''' <summary>ProjectInformation.UnitSystem codes.</summary>
    Public Enum enum_UnitSystem
        SI = 2
    End Enum

    ''' <summary>Elastic-foundation method of a stage calculation (ModMain.ConventionalMethod.vb declares a local of this type).</summary>
    Public Enum ELASTIC_FOUNDATION_METHOD
        WINKLER = 0
    End Enum

    Partial Public Structure UnitConversion
        ''' <summary>ProjectInformation.UnitSystem codes: 1 = US (Imperial), 2 = first metric system.</summary>
        Public Enum UnitSystemIndex
            Imperial = 1
            US = 1
            SI = 2
        End Enum
    End Structure

End Module
