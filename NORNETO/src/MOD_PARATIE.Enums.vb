Partial Module MOD_PARATIE

    ''' <summary>Support.Type codes 0-5 read as concentrated forces/moments on the wall, in order.</summary>
    Public Enum SupportForce_Orientation_Type
        Conc_Down_Force = 0
        Conc_Up_Force = 1
        Conc_General_Angle = 2
        Daily_General_Angle = 3
        Conc_Moment_Right = 4
        Conc_Moment_Left = 5
    End Enum

    ''' <summary>
    ''' Wall.WallType codes for the wall material of the solver file: 4 diaphragm (concrete),
    ''' 6 custom (user beams, WUSER as in PAR_ADD_WALLMAT), the others steel unless reinforced.
    ''' </summary>
    Public Enum MWALLTYPE
        SHEETPILES = 1
        DIAPHRAGM_WALL = 2
        CONTIGUOUS_ROW = 3
        CONCRETE = 4
        USER = 6
    End Enum

    ''' <summary>ProjectInformation.UnitSystem codes: 1 = English, 2 and up = metric (MKS).</summary>
    Public Enum UnitSystemID
        ENGLISH = 1
        MKS = 2
    End Enum

    ''' <summary>DesignSection.ProblemType codes read when the user sets the driving side.</summary>
    Public Enum DesignTypes
        D_Brace_Basal = 0
        D_Brace_Cant_Rctl = 1
        D_Brace_Cant_Simp = 2
        D_Brace_Top_Only = 3
    End Enum

    ''' <summary>Wall.DFrictionType: 0 ignore, 1 percentage of soil friction, 2 set value (FRM_Wall).</summary>
    Public Enum WallFRICTION
        noFriction = 0
        fullSoilFriction = 1
        Custom = 2
    End Enum

    ''' <summary>Soil.SimpleClayType: 0 soft to stiff clays, 1 stiff to very stiff clays (MODsoils.vb).</summary>
    Public Enum SoilMechanicalCharacteristic
        SoilMSE = 0
        SoilSEC = 1
    End Enum

    ''' <summary>
    ''' Stage.EQ_Method: 0 semi-rigid, 1 Richards-Shi, 2 building code, 3 user, 4 Wood automatic,
    ''' 5 Mononobe-Okabe (the Coulomb wedge), 6 Wood manual (FRM_SeismicNew.Update_CalcForm); 6 is
    ''' also what the solver-file import sets with Kh on a flexible wall.
    ''' </summary>
    Public Enum EQ_METHOD
        Coulomb_External = 5
        MakdisiSeed_Semplified = 6
    End Enum

End Module
