Partial Module Reports

    ''' <summary>
    ''' Wall.WallType codes of the general summary table (Reports.WallSummaryTable.vb): 0 soldier piles in drilled
    ''' shafts (beam, or reinforced / plain concrete), 1 sheet pile, 2 secant (bored piles),
    ''' 3 tangent (bored wall), 4 diaphragm, 5 SPTC (soldier beams, Sxx only), 7 RT wall (heel and
    ''' toe checks, bearing).
    ''' </summary>
    Public Enum enumWT
        DrilledShaft = 0
        SheetPile = 1
        BoredPile = 2
        BoredWall = 3
        Diaphragm = 4
        SoldierPile = 5
        TieBack = 7
    End Enum

    ''' <summary>
    ''' Report section ids as createReportFromTemplate (Reports.ReportFromTemplate.vb) names them; the same ids
    ''' as ReportTemplate.SectionsCollection.sectionToIndex and the plain numbers of Reports.WordExportSelectedSections.vb.
    ''' SCOPE, BASICS_AND_UNITS, DIAGRAM and SLURRY_TRENCH are the empty placeholder cases: they take
    ''' ids 1 to 4, which no template offers, so they never shadow SECTION_SCOPE (61) or
    ''' SECTION_BASICS_AND_UNITS (60) that the global pass builds.
    ''' </summary>
    Public Enum REPORT_SECTION As Integer
        SCOPE = 1
        BASICS_AND_UNITS = 2
        DIAGRAM = 3
        SLURRY_TRENCH = 4
        DESIGN_CODES = 5
        SOIL_LAYERS = 6
        SOIL_TYPES = 7
        MATERIALS = 8
        WALL_SECTIONS = 9
        STRUTS = 12
        SLABS = 13
        TIEBACKS = 14
        FOOTINGS = 17
        BUILDINGS = 18
        VEHICLES = 19
        POINT_LOADS = 20
        AREA_LOADS = 21
        DESIGN_SECTION = 24
        STAGE_SKETCH = 25
        STAGE_ASSUMPTIONS = 26
        SUPPORT_PROPERTIES = 27
        QUICK_SUMMARY = 28
        TOE_STABILITY = 29
        DetailResults = 30
        STAGE_GRAPHS = 31
        LINELOADS = 33
        SURCHARGES = 34
        PRESCRIBED_CONDITIONS = 35
        REACTIONS = 37
        STRESS_CHECKS = 38
        CAPACITIES = 39
        SHADING_GRAPHS_1 = 41
        SHADING_GRAPHS_2 = 42
        SHADING_GRAPHS_3 = 43
        SHADING_GRAPHS_4 = 44
        SHADING_GRAPHS_5 = 45
        SHADING_GRAPHS_6 = 46
        Slope_Assumptions = 48
        STAGE_SKETCH_SLOPE = 49
        DetailedSlopeResults = 50
        INDEX = 58
        SUMMARY_PAGE = 59
        SECTION_BASICS_AND_UNITS = 60
        SECTION_SCOPE = 61
        SECTION_REFERENCES = 62
        SECTION_CODES = 63
        SECTION_GENERAL_ASSUMPTIONS = 64
        SECTION_DESIGN_PARAMETERS = 65
        Seismic_Parameters = 66
        DetailedSoilNailResults = 67
        WALES = 68
        DetailedWaleBeamsECM11Results = 69
        SoilNaildetailResultsOneNail = 70
        Helicals = 71
        Settlement_Contour_Plot = 72
        CloughDXH_Basal_FoS_ES = 73
        CloughDX_Basal_FoS_ES = 74
        DetailedSoilNailResultGraphs = 75
        MomentLoads = 76
        SLURRY_TRENCH_FS_HEADING = 77
        SLURRY_TRENCH_CRITICAL_ANGLE_FS_HEADING = 78
        SLURRY_TRENCH_DETAILED_HEADING = 79
    End Enum

    Partial Public Class SubReport
        ''' <summary>Wall.WallType code 7, the RT wall (same test as ModMain.DinoWallType.geoWall).</summary>
        Private Enum cbiWallType
            KDP = 7
        End Enum
    End Class

End Module
