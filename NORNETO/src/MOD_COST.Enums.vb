Partial Module MOD_COST

    ''' <summary>ProjectInformation.UnitSystem codes: 1 = English, 2 = metric.</summary>
    Public Enum AvailableUnitSystems
        English = 1
        Metric = 2
    End Enum

    ''' <summary>ProjectInformation.UnitSystem codes: 1 = English (ft), 2 = SI (m).</summary>
    Public Enum UNITS
        English_Ft = 1
        SI_m = 2
    End Enum

    ''' <summary>ProjectInformation.UnitSystem codes: 1 = English, 2 = SI.</summary>
    Public Enum UnitSys
        English = 1
        SI = 2
    End Enum

    ''' <summary>COST_WALL.SP_Type, the index of SP_INST: 0 driven, 1 drilled soldier piles (FRM_COST).</summary>
    Public Enum SOLDIERS
        Driven = 0
        Drilled = 1
    End Enum

    ''' <summary>COST_WALL.SHP_Type: 0 sheet piles left in place, 1 extracted (FRM_COST).</summary>
    Public Enum SHEET_PILES
        Left_In_Place = 0
        Extracted = 1
    End Enum

    ''' <summary>COST_TB.S_Type, the index of SC: 0 soft, 1 medium, 2 hard soil (FRM_COST).</summary>
    Public Enum SOIL_TYPE
        TypeA = 0
        TypeB = 1
        TypeC = 2
    End Enum

    ''' <summary>COST_WALL.SP_Type as set by RB_DrivePiles (0) / RB_DrillPiles (1).</summary>
    Public Enum PILES_TYPE
        BY_DRIVING = 0
        BY_Excavation = 1
    End Enum

    ''' <summary>COST_WALL.SHP_Type as set by RB_SheetDrive (0) / RB_SheetExtract (1).</summary>
    Public Enum OCCURE_TYPE
        BY_INSTALL = 0
        BY_EXCAVATION = 1
    End Enum

    ''' <summary>COST_TB.S_Type / R_Type: 0 soft, 1 medium, 2 hard.</summary>
    Public Enum GEO_TYPE_EX
        SOFT = 0
        MEDIUM = 1
        HARD = 2
    End Enum

End Module
