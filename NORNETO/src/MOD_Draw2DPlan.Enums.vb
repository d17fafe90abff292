Partial Module MOD_Draw2DPlan

    ''' <summary>
    ''' Wall.WallType codes of the 3-D wall perimeters: 0 soldier pile, 1 sheet pile, 2 secant,
    ''' 3 tangent, 4 diaphragm, 5 SPTC (soldier beams in concrete), 6 custom, 7 RT wall (block).
    ''' </summary>
    Public Enum WALL_TYPE
        SPILE = 0
        SHEET_PILE = 1
        SECANT_PILE = 2
        TANGENT_PILE = 3
        DIAPHRAGM = 4
        SOLDIER_BEAM = 5
        CFA_FORM = 6
        EXISTING_BLOCK = 7
    End Enum

    ''' <summary>Segment toe option: 0 use wall L, 1 same toe EL, 2 user L1-L2 (FRM_WallPerimeter Col_TOE).</summary>
    Public Enum TOE_TYPE
        FIXED = 0
        DISTANCE = 2
    End Enum

    ''' <summary>WaleSection.Type: 0 steel beam, 1 concrete.</summary>
    Public Enum enWaleSectionType
        ST_W_BeamSection = 0
        ST_W_RectangularConcreteSection = 1
    End Enum

    ''' <summary>Wall.LagPosition, -2 to 2, in the order of LST_LagPosition (item index - 2).</summary>
    Public Enum LagPosType
        INSIDE = -2
        INSIDE_BC = -1
        CENTER = 0
        OUTSIDE_BF = 1
        OUTSIDE_ON = 2
    End Enum

    ''' <summary>Wall.LagPosition, -2 to 2, in the order of LST_LagPosition (item index - 2).</summary>
    Public Enum BeamLaggingPosition
        Behind = -2
        Lagging_in_front_of_Beam = -1
        Lagging_Skip = 0
        Beam_in_front_of_Lag = 1
        Lagging_Under_W_Shape = 2
    End Enum

    ''' <summary>Wall.LagType: 0 timber, 1 concrete lagging.</summary>
    Public Enum LagTypes
        Timber = 0
        Concrete = 1
    End Enum

    ''' <summary>Wall.LagType: 0 timber, 1 concrete lagging.</summary>
    Public Enum LaggingTypes
        Timber_Lagging = 0
        Concrete_Lagging = 1
    End Enum

    ''' <summary>Slab3D.Type: bottom slab or single-layer surface slab.</summary>
    Public Enum eZoneType
        Bottom = 0
        TopSingle = 1
    End Enum

    ''' <summary>Side of the design section whose ground sets an excavation surface.</summary>
    Public Enum eSIDE
        Left = 0
        Right = 1
    End Enum

    ''' <summary>Support.Type of the support a wale follows for its angle (tiebacks, 0).</summary>
    Public Enum enElementType
        Eltype_BeamLine = 0
    End Enum

    ''' <summary>ProjectInformation.UnitSystem: 1 = English.</summary>
    Public Enum eUnits
        English = 1
    End Enum

    ''' <summary>ProjectInformation.UnitSystem: 1 = English.</summary>
    Public Enum Unit
        English = 1
    End Enum

    ''' <summary>Factors from section units to plan lengths: inches to feet (US), centimetres to metres (metric).</summary>
    Public Class PlanUnitFactors
        Public in2ft As Double = 1.0 / 12.0
        Public cm2m As Double = 0.01
    End Class

    Public MyO As New PlanUnitFactors

End Module
