''' <summary>
''' Holds the project's soil parameter sets and the routines that create, convert, vary, save, load
''' and print them, plus routines that derive values from them. ResetSoils fills the shared Soils
''' array with eight default entries and derives earth-pressure coefficients and spring values from
''' each friction angle. It then scales everything into the project's unit system through
''' ModifyUnits_Soil. SoilToString and StringToSoil write and read one Soil as delimited text, and
''' their field order and version tests must match exactly. SOIL_Statistical fills a varied twin of
''' a soil by sampling selected parameters within spread-based bounds. The Kp/Ka functions and
''' Soil_EST_ correlations compute coefficients and estimates, scaling results from unit system 2
''' into the requested system.
''' </summary>
Module MODsoils
    ''' <summary>
    ''' ResetSoils sets this count to 7 and then dimensions Soils with Nsoils as its upper bound, so
    ''' the array holds Nsoils + 1 entries, index 0 included.
    ''' </summary>
    Public Nsoils As Integer
    ''' <summary>
    ''' Shared soil table. PrintSoils and Print_SoilStatTable start at index 1, so the entry at
    ''' index 0 is filled by ResetSoils but never appears in their output.
    ''' </summary>
    Public Soils() As Soil

    ''' <summary>
    ''' One soil parameter set stored as a value type. Assigning it or passing it ByVal copies every
    ''' field, so routines that must change the caller's soil take it ByRef. Fields declared with
    ''' Dim inside a Structure are public.
    ''' </summary>
    Public Structure Soil
        ''' <summary>
        ''' SoilToString writes this field first and StringToSoil reads it back first. An empty name
        ''' is saved as a single space.
        ''' </summary>
        Dim Name As String

        Dim Description As String

        ''' <summary>
        ''' The four type flags are independent Booleans. IsClay decides where Su is used (printing,
        ''' statistics, the fallback for files below 6.1) and which friction angles
        ''' ResetSoilsToRankine uses.
        ''' </summary>
        Dim IsSand As Boolean
        Dim IsClay As Boolean
        Dim IsSilt As Boolean
        Dim IsRock As Boolean

        ''' <summary>
        ''' Friction angle in degrees. Every coefficient routine converts it with PI/180, and
        ''' ModifyUnits_Soil never scales it.
        ''' </summary>
        Dim FR As Double
        ''' <summary>
        ''' Angle in degrees that ResetSoils subtracts from FR when it derives KaCV and KpCV.
        ''' PrintSoils shows it under the "Dilat." heading.
        ''' </summary>
        Dim yAngle As Double
        ''' <summary>
        ''' ModifyUnits_Soil scales c by the same factor, U.c, as Su, and rounds both to U.rc
        ''' decimals.
        ''' </summary>
        Dim c As Double
        Dim Su As Double

        ''' <summary>
        ''' Total and dry unit weights, labelled "g tot" and "g dry" in PrintSoils and scaled by
        ''' U.g.
        ''' </summary>
        Dim gt As Double
        Dim gd As Double

        Dim UseInVariation As Boolean

        ''' <summary>
        ''' Saved as a signed ARGB integer and rebuilt with Color.FromArgb on load. PrintSoils fills
        ''' the last table column with this colour.
        ''' </summary>
        Dim Color As System.Drawing.Color

        ''' <summary>
        ''' Kx and Kz are scaled by the length factor U.L. When rounding is requested, they are
        ''' rounded only if they exceed 0.1.
        ''' </summary>
        Dim Kx As Double
        Dim Kz As Double

        ''' <summary>
        ''' Spring model selector. PrintSoils shows 0 as Linear, 1 as EXP, 2 as SUB and 3 as SIMC;
        ''' any other value prints "N/A".
        ''' </summary>
        Dim Model As Integer

        ''' <summary>
        ''' IsDrained and IsUndrained appear twice in the text format: once on the flags line and
        ''' again in the 6.01 block. On load, the second pair overwrites the first.
        ''' </summary>
        Dim IsDrained As Boolean
        Dim IsUndrained As Boolean
        ''' <summary>
        ''' SOIL_Statistical keeps the ratio between E and Eur: it takes Eur/E before E is varied
        ''' and applies it to the new E afterwards.
        ''' </summary>
        Dim E As Double
        Dim Eu As Double
        ''' <summary>
        ''' Exponent varied by SOIL_Statistical with a floor of 0.05. ModifyUnits_Soil leaves it
        ''' unscaled.
        ''' </summary>
        Dim m As Double
        Dim v As Double
        Dim vur As Double

        ''' <summary>
        ''' ModifyUnits_Soil scales Pref and Pa as stresses with U.S.
        ''' </summary>
        Dim Pref As Double
        Dim Eoed As Double

        Dim Cv As Double
        Dim Ch As Double
        Dim Cc As Double
        Dim Cr As Double
        Dim e0 As Double
        Dim kReese As Double
        Dim e50 As Double
        ''' <summary>
        ''' Base of several derived springs. ResetSoils sets Kwu and Ks_Nails equal to f and kur to
        ''' three times f. ModifyUnits_Soil scales all four by U.S / U.L, so these ratios survive a
        ''' unit change, and SOIL_Statistical keeps kur / f when f is varied.
        ''' </summary>
        Dim f As Double

        '*****************************************************
        'NEW BEAM ON NON LINEAR SPRINGS MODELLING
        '*****************************************************
        Dim SpringType As Integer
        ''' <summary>
        ''' Stored only in files at version 8.153 or above. Older files load 0.5, the same value
        ''' ResetSoils sets.
        ''' </summary>
        Dim nOCR As Double
        ''' <summary>
        ''' ResetSoils sets this to 1 − sin(FR): FR 30 gives 0.5 and FR 0 gives 1.
        ''' </summary>
        Dim KoNC As Double
        ''' <summary>
        ''' ResetSoils and ResetSoilsToRankine compute these four coefficients from friction angles.
        ''' When FR is varied, SOIL_Statistical rescales the stored values by a formula ratio
        ''' instead of recomputing them, so any hand-entered adjustment on them carries over to the
        ''' varied soil.
        ''' </summary>
        Dim KaCV As Double
        Dim KpCV As Double
        Dim KaP As Double
        Dim KpP As Double
        Dim Kwu As Double
        Dim Eur As Double
        ''' <summary>
        ''' ResetSoils' comment describes the values 0 and 1. Files below version 8.169 load 0.
        ''' </summary>
        Dim SimpleClayType As Integer
        Dim Coefv As Double
        Dim Coefh As Double
        Dim Pa As Double
        ''' <summary>
        ''' ResetSoils sets kur to three times f. When VAR_Rur is set, SOIL_Statistical samples the
        ''' kur / f ratio and applies it to both Eur and kur.
        ''' </summary>
        Dim kur As Double

        '********************************************************
        'PILE TIP SOIL PROPERTIES FOR PILE DRIVING CALCULATIONS
        Dim nSPT As Double
        ''' <summary>
        ''' qC and qS default to -1 in ResetSoils, in ResetSoilTestParameters and when older files
        ''' are loaded. Files at version 8.092 or above store them twice, and the later copy is the
        ''' one kept on load.
        ''' </summary>
        Dim qC As Double
        Dim qS As Double
        ''' <summary>
        ''' Every reset path writes 15 here: ResetSoils, ResetSoilTestParameters and the fallback
        ''' for files below 8.092.
        ''' </summary>
        Dim qNK As Double
        ''' <summary>
        ''' MinSh falls back to 0 for files below version 7.05. MinK is left unchanged when a file
        ''' is below 7.09.
        ''' </summary>
        Dim MinSh As Double
        Dim MinK As Double
        '********************************************************

        'STATISTICAL PARAMETERS FOR EACH SOIL
        Dim STD_Fr As Double
        ''' <summary>
        ''' Spread used by SOIL_Statistical. When Use_Percentages is True it is a percentage of the
        ''' mean; otherwise it is an absolute value in the parameter's own units. For example, c 300
        ''' with STD_c 5 and percentages on gives a spread of 15.
        ''' </summary>
        Dim STD_c As Double
        Dim STD_Su As Double
        Dim STD_E As Double
        Dim STD_mE As Double
        Dim STD_K As Double
        Dim STD_Rur As Double

        Dim LIMmD_Fr As Double 'STD FACTORS FOR LIMITING VALUE
        Dim LIMmU_Fr As Double

        ''' <summary>
        ''' Each lower (D) and upper (U) factor multiplies the spread, and the product is added to
        ''' the mean to give a bound for GetGausse. SoilToString never writes any LIMm field, so
        ''' these factors come only from defaults or from what the Soil already held.
        ''' </summary>
        Dim LIMmD_c As Double
        Dim LIMmU_c As Double

        Dim LIMmD_Su As Double
        Dim LIMmU_Su As Double

        Dim LIMmD_E As Double
        Dim LIMmU_E As Double

        Dim LIMmD_K As Double
        Dim LIMmU_K As Double

        Dim LIMmD_mE As Double
        Dim LIMmU_mE As Double


        Dim LIMmL_Rur As Double
        Dim LIMmD_Rur As Double
        Dim LIMmU_Rur As Double

        ''' <summary>
        ''' A parameter is varied only when UseInVariation is True and its own VAR flag is set. Su
        ''' additionally requires IsClay.
        ''' </summary>
        Dim VAR_FR As Boolean
        Dim VAR_C As Boolean
        Dim VAR_Su As Boolean
        Dim VAR_E As Boolean
        Dim VAR_K As Boolean
        Dim VAR_mE As Boolean
        Dim VAR_Rur As Boolean

        ''' <summary>
        ''' Chooses between the percentage branch and the absolute branch of SOIL_Statistical. Files
        ''' below version 7.07 load True together with the standard spread defaults.
        ''' </summary>
        Dim Use_Percentages As Boolean
        '*****************************************************

        Dim Bond As Double
        Dim UseParatieResistance As Boolean 'TO OVERLOOK SPRING SOIL PERMANENT LOADING
        '*****************************************************
        'CORPS correlation results
        Dim N60 As Double
        ''' <summary>
        ''' ResetSoilTestParameters and the fallback for files below 8.092 set D50 and DR to -1.
        ''' ResetSoils does not set them.
        ''' </summary>
        Dim D50 As Double
        Dim DR As Double
        '*****************************************************

        Dim SVeff As Double
        Dim SVtot As Double '**********OVERBURDEN (VERTICAL STRESS) pressures for El Mohtar soils properties modifications
        Dim PIindex As Double 'Plasticity index for clays
        ''' <summary>
        ''' ResetSoils starts FRcv and FRpeak equal to FR. ResetSoilsToRankine uses them instead of
        ''' FR for clays. Files below version 8.092 load FRcv as FR − yAngle.
        ''' </summary>
        Dim FRcv As Double
        Dim FRpeak As Double
        ''' <summary>
        ''' OCR is reset to 1.0 in ResetSoils, in ResetSoilTestParameters and in the loading
        ''' fallback.
        ''' </summary>
        Dim OCR As Double
        ''' <summary>
        ''' ResetSoils and ResetSoilTestParameters set nHammer to 65. It is the first value of the
        ''' 8.092 block in the text format.
        ''' </summary>
        Dim nHammer As Double

        Dim PL As Double 'LIMIT PRESSURE FROM PRESSUREMETER TEST

        ''' <summary>
        ''' Ks_Nails defaults to f and BondNails to Bond / 1.5, so Bond 30 gives 20.
        ''' ModifyUnits_Soil scales and rounds BondNails the same way as Bond.
        ''' </summary>
        Dim Ks_Nails As Double
        Dim BondNails As Double

        'GRANULOMETRIC parameters
        Dim D10 As Double
        ''' <summary>
        ''' The granular and index values are stored only from version 9.02 on, all on one line.
        ''' ResetSoils sets them to -1, except Cu (4) and gSolids (2.7).
        ''' </summary>
        Dim D30 As Double
        Dim D60 As Double
        Dim Cu As Double
        Dim Ccc As Double

        'Volumetric- Phases Parameters
        Dim eVoid As Double
        Dim gSolids As Double

        'Consistency Limits
        Dim LLlimit As Double
        Dim PLlimit As Double


    End Structure

    ''' <summary>
    ''' Rebuilds Soils as eight default entries (indexes 0 to 7) and discards any existing ones.
    ''' Each entry's values are first assigned in the base unit set. The final loop then derives
    ''' coefficients and spring defaults from FR, f and Bond, and only after that are all entries
    ''' converted to MyI.UnitSystem. The derivations use raw degree angles, which the conversion
    ''' never touches.
    ''' </summary>
    Public Sub ResetSoils(ByRef MyI As ProjectInformation)
        Dim i As Integer
        Nsoils = 7
        ' ReDim without Preserve discards the current contents, so each call replaces every
        ' user-defined soil.
        ReDim Soils(Nsoils)
        'FILL
        Soils(1).IsSand = True
        ' The defaults below are assigned field by field. Su is set only for entry 5 and Eu for
        ' none, so those fields start at 0.
        Soils(1).IsClay = False
        Soils(1).IsSilt = False
        Soils(1).IsRock = False
        Soils(1).Name = "F"
        Soils(1).Description = "Miscellaneous fill"
        Soils(1).c = 0.0
        Soils(1).FR = 30
        Soils(1).yAngle = 0.0

        Soils(1).gt = 120
        Soils(1).gd = 120
        ' The loop at the end overrides this 0 (False) with True for all eight entries.
        Soils(1).UseInVariation = 0
        Soils(1).Color = Color.Khaki

        Soils(1).Kx = 0.1
        Soils(1).Kz = 0.1
        Soils(1).Model = 0

        Soils(1).IsDrained = True
        Soils(1).IsUndrained = False
        Soils(1).E = 300
        Soils(1).Eur = 900
        Soils(1).m = 0.5

        Soils(1).v = 0.35
        Soils(1).vur = 0.2


        Soils(1).Pref = 2.0
        Soils(1).Eoed = 300

        Soils(1).Cv = 100
        Soils(1).Ch = 300
        Soils(1).Cc = 0.5
        Soils(1).Cr = 0.05

        Soils(1).e0 = 0.5
        Soils(1).kReese = 30
        Soils(1).e50 = 0.0
        Soils(1).f = 20
        Soils(1).Bond = 20
        '**********************************

        'MISCELLANEOUS FILL
        Soils(0).IsSand = False
        ' Index 0 is filled here even though the printing and statistics tables start at index 1.
        Soils(0).IsClay = True
        Soils(0).IsSilt = False
        Soils(0).IsRock = False
        Soils(0).Name = "F"
        Soils(0).Description = "Miscellaneous fill"
        Soils(0).c = 0.0
        Soils(0).FR = 30
        Soils(0).yAngle = 0.0

        Soils(0).gt = 120.0
        Soils(0).gd = 120
        Soils(0).UseInVariation = 0
        Soils(0).Color = Color.Coral

        Soils(0).Kx = 0.01
        Soils(0).Kz = 0.01
        Soils(0).Bond = 20

        Soils(0).Model = 0

        Soils(0).IsDrained = True
        Soils(0).IsUndrained = False
        Soils(0).E = 200
        Soils(0).Eur = 600
        Soils(0).m = 0.5

        Soils(0).v = 0.35
        Soils(0).vur = 0.2


        Soils(0).Pref = 2.0
        Soils(0).Eoed = 300

        Soils(0).Cv = 100
        Soils(0).Ch = 300
        Soils(0).Cc = 0.5
        Soils(0).Cr = 0.05

        Soils(0).e0 = 0.5
        Soils(0).kReese = 30
        Soils(0).e50 = 0.01
        Soils(0).f = 20

        'ORGANIC CLAY
        Soils(2).IsSand = False
        Soils(2).IsClay = True
        Soils(2).IsSilt = False
        Soils(2).IsRock = False
        Soils(2).Name = "O1"
        Soils(2).Description = "Soft organic clay/peat"
        ' These numbers are in the unit set passed first to DetermineUnitConvertor below; the
        ' conversion at the end rescales them.
        Soils(2).c = 400.0
        ' With FR 0, the final loop gives this entry Ka = Kp = 1 and KoNC = 1.
        Soils(2).FR = 0
        Soils(2).yAngle = 0.0

        Soils(2).gt = 105
        Soils(2).gd = 90
        Soils(2).UseInVariation = 0
        Soils(2).Color = Color.LightGreen

        Soils(2).Kx = 0.01
        Soils(2).Kz = 0.01
        Soils(2).Model = 0

        Soils(2).IsDrained = True
        Soils(2).IsUndrained = True
        Soils(2).E = 60
        Soils(2).Eur = 180
        Soils(2).m = 0.5

        Soils(2).v = 0.45
        Soils(2).vur = 0.2

        Soils(2).Pref = 2.0
        Soils(2).Eoed = 60

        Soils(2).Cv = 100
        Soils(2).Ch = 300
        Soils(2).Cc = 0.5
        Soils(2).Cr = 0.05

        Soils(2).e0 = 1.5
        Soils(2).kReese = 0
        Soils(2).e50 = 0.02
        Soils(2).f = 20
        Soils(2).Bond = 5
        '**********************************

        'ORGANIC SILT
        i = 3
        ' From entry 3 on, the index is held in i, and the same variable is reused as the loop
        ' counter afterwards.
        Soils(i).IsSand = False
        Soils(i).IsClay = False
        Soils(i).IsSilt = True
        Soils(i).IsRock = False
        Soils(i).Name = "O2"
        Soils(i).Description = "Organic Silt"
        Soils(i).c = 0.0
        Soils(i).FR = 28
        Soils(i).yAngle = 0.0

        Soils(i).gt = 110
        Soils(i).gd = 100
        Soils(i).UseInVariation = 0
        Soils(i).Color = Color.Yellow

        Soils(i).Kx = 0.05
        Soils(i).Kz = 0.05
        Soils(i).Model = 0

        Soils(i).IsDrained = False
        Soils(i).IsUndrained = True
        Soils(i).E = 150
        Soils(i).Eur = 450
        Soils(i).m = 0.5

        Soils(i).v = 0.35
        Soils(i).vur = 0.2


        Soils(i).Pref = 2.0
        Soils(i).Eoed = 150

        Soils(i).Cv = 100
        Soils(i).Ch = 300
        Soils(i).Cc = 0.5
        Soils(i).Cr = 0.05

        Soils(i).e0 = 1.0
        Soils(i).kReese = 30
        Soils(i).e50 = 0.0
        Soils(i).f = 20
        Soils(i).Bond = 20
        '**********************************

        'MEDIUM DENSE SAND***********************************
        i = 4
        Soils(i).IsSand = False
        Soils(i).IsClay = False
        Soils(i).IsSilt = True
        Soils(i).IsRock = False
        Soils(i).Name = "S1"
        Soils(i).Description = "Medium dense sand"
        Soils(i).c = 0.0
        ' In the final loop, FR 34 gives KaP ≈ 0.283, KpP ≈ 3.54 and KoNC ≈ 0.441.
        Soils(i).FR = 34
        Soils(i).yAngle = 0.0

        Soils(i).gt = 125
        Soils(i).gd = 105
        Soils(i).UseInVariation = 0
        Soils(i).Color = Color.SandyBrown

        Soils(i).Kx = 0.01
        Soils(i).Kz = 0.01
        Soils(i).Model = 0

        Soils(i).IsDrained = True
        Soils(i).IsUndrained = False
        Soils(i).E = 400
        Soils(i).Eur = 1200
        Soils(i).m = 0.5

        Soils(i).v = 0.35
        Soils(i).vur = 0.2


        Soils(i).Pref = 2.0
        Soils(i).Eoed = 400


        Soils(i).Cv = 100
        Soils(i).Ch = 300
        Soils(i).Cc = 0.5
        Soils(i).Cr = 0.05

        Soils(i).e0 = 0.6
        Soils(i).kReese = 50
        Soils(i).e50 = 0.0
        Soils(i).f = 30
        Soils(i).Bond = 30
        '**********************************


        'STIFF DENSE CLAY
        i = 5
        Soils(i).IsSand = False
        Soils(i).IsClay = True
        Soils(i).IsSilt = False
        Soils(i).IsRock = False
        Soils(i).Name = "V"
        Soils(i).Description = "Varved clay (glacial)"
        Soils(i).c = 300.0
        ' Only this entry gets a non-zero Su, and PrintSoils shows it because IsClay is True.
        ' SoilToString still writes Su for every soil.
        Soils(i).Su = 1500
        Soils(i).FR = 28

        Soils(i).yAngle = 0.0

        Soils(i).gt = 125
        Soils(i).gd = 105
        Soils(i).UseInVariation = 0
        Soils(i).Color = Color.Tan

        Soils(i).Kx = 0.001
        Soils(i).Kz = 0.001

        Soils(i).Model = 0

        Soils(i).IsDrained = False
        Soils(i).IsUndrained = True
        Soils(i).E = 300
        Soils(i).Eur = 900
        Soils(i).m = 0.5

        Soils(i).v = 0.45
        Soils(i).vur = 0.2


        Soils(i).Pref = 2.0
        Soils(i).Eoed = 300

        Soils(i).Cv = 100
        Soils(i).Ch = 300
        Soils(i).Cc = 0.5
        Soils(i).Cr = 0.05

        Soils(i).e0 = 0.6
        Soils(i).kReese = 0
        Soils(i).e50 = 0.005
        Soils(i).f = 30
        Soils(i).Bond = 30

        '**********************************

        'DENSE GLACIAL TILL
        i = 6
        Soils(i).IsSand = True
        Soils(i).IsClay = False
        Soils(i).IsSilt = False
        Soils(i).IsRock = False
        Soils(i).Name = "GT"
        Soils(i).Description = "Dense glacial till"
        Soils(i).c = 200.0
        Soils(i).FR = 36
        Soils(i).yAngle = 0.0


        Soils(i).gt = 130.0
        Soils(i).gd = 110
        Soils(i).UseInVariation = 0
        Soils(i).Color = Color.Teal

        Soils(i).Kx = 0.01
        Soils(i).Kz = 0.01
        Soils(i).Model = 0

        Soils(i).IsDrained = True
        Soils(i).IsUndrained = False
        Soils(i).E = 300
        Soils(i).Eur = 900
        Soils(i).m = 0.5

        Soils(i).v = 0.45
        Soils(i).vur = 0.2


        Soils(i).Pref = 2.0
        Soils(i).Eoed = 300

        Soils(i).Cv = 100
        Soils(i).Ch = 300
        Soils(i).Cc = 0.5
        Soils(i).Cr = 0.05

        Soils(i).e0 = 0.6
        Soils(i).kReese = 100
        Soils(i).e50 = 0.005
        ' f 70 gives Kwu 70, Ks_Nails 70 and kur 210 in the final loop, all before unit
        ' conversion.
        Soils(i).f = 70
        Soils(i).Bond = 40

        '**********************************

        'ROCK
        i = 7
        Soils(i).IsSand = False
        Soils(i).IsClay = False
        Soils(i).IsSilt = False
        Soils(i).IsRock = True
        Soils(i).Name = "R"
        Soils(i).Description = "Bedrock (good condition)"
        Soils(i).c = 2000.0
        Soils(i).FR = 30
        Soils(i).yAngle = 0.0
        Soils(i).gt = 170.0
        Soils(i).gd = 160
        Soils(i).UseInVariation = 0
        Soils(i).Color = Color.LightGray

        Soils(i).Kx = 0.01
        Soils(i).Kz = 0.01
        Soils(i).Model = 0
        Soils(i).IsDrained = True
        Soils(i).IsUndrained = False
        Soils(i).E = 10000
        Soils(i).Eur = 30000
        Soils(i).m = 0.5

        Soils(i).v = 0.45
        Soils(i).vur = 0.2


        Soils(i).Pref = 2.0
        Soils(i).Eoed = 10000

        Soils(i).Cv = 100
        Soils(i).Ch = 300
        Soils(i).Cc = 0.5
        Soils(i).Cr = 0.05

        Soils(i).e0 = 0.20
        Soils(i).kReese = 300
        Soils(i).e50 = 0.001
        Soils(i).f = 200
        ' In the final loop, Bond 100 gives BondNails ≈ 66.67.
        Soils(i).Bond = 100
        ' The bound 7 matches the ReDim above. This loop runs before the unit conversion. The
        ' conversion scales f, Kwu, kur and Ks_Nails by one shared factor and Bond and BondNails
        ' by another, so the ratios set here are kept.
        For i = 0 To 7
            Soils(i).OCR = 1.0
            ' For FR 30: Ka = (1 − 0.5) / (1 + 0.5) ≈ 0.333 and Kp = 3.0.
            Soils(i).KaP = Rankine_Ka(Soils(i).FR)
            Soils(i).KpP = Rankine_Kp(Soils(i).FR)

            ' Every default entry has yAngle 0, so the constant-volume coefficients equal the peak
            ' ones here.
            Soils(i).KaCV = Rankine_Ka(Soils(i).FR - Soils(i).yAngle)
            Soils(i).KpCV = Rankine_Kp(Soils(i).FR - Soils(i).yAngle)


            Soils(i).Coefh = 0.5
            Soils(i).Coefv = 0.5


            Soils(i).Kwu = Soils(i).f
            Soils(i).kur = Soils(i).f * 3
            Soils(i).nOCR = 0.5
            ' Degrees are converted to radians for Math.Sin; FR 36 gives about 0.412.
            Soils(i).KoNC = 1 - Math.Sin(Soils(i).FR * Math.PI / 180)


            ' This overrides the per-entry False assigned above, so every default soil takes part
            ' in statistical variation.
            Soils(i).UseInVariation = True
            Soils(i).qNK = 15
            Soils(i).nSPT = 0
            ' -1 is written for test-derived values that have no data yet; qNK gets 15 and nSPT
            ' gets 0 instead.
            Soils(i).qS = -1
            Soils(i).qC = -1
            Soils(i).MinK = 0
            Soils(i).MinSh = 0
            Soils(i).UseParatieResistance = False

            'NEW 9.3.06
            Soils(i).FRcv = Soils(i).FR
            Soils(i).FRpeak = Soils(i).FR
            Soils(i).SVeff = -1
            Soils(i).SVtot = -1
            Soils(i).PIindex = -1
            Soils(i).N60 = -1
            Soils(i).nHammer = 65
            Soils(i).PL = -1

            Soils(i).Ks_Nails = Soils(i).f
            Soils(i).SimpleClayType = 0 '0= Clays soft to stiff, 1= stiff to very stiff clays in undrained, <>0

            ' Bond 20 gives 13.33 and Bond 30 gives 20.
            Soils(i).BondNails = Soils(i).Bond / 1.5

            'NEW 19.2.09
            Soils(i).D10 = -1
            Soils(i).D30 = -1
            Soils(i).D60 = -1
            Soils(i).Cu = 4
            Soils(i).Ccc = -1
            Soils(i).eVoid = -1
            Soils(i).gSolids = 2.7
            Soils(i).LLlimit = -1
            Soils(i).PLlimit = -1

        Next

        Dim MyUC As UnitConversion
        ' Builds one converter from the base unit set to the project's system. MyI.UnitSystem is
        ' 1-based while UnitConvert is indexed from 0, hence the − 1.
        MyUC = DetermineUnitConvertor(UnitConvert(0), UnitConvert(MyI.UnitSystem - 1))
        Dim II As Integer

        For II = 0 To Soils.GetUpperBound(0)
            ' DoRound True rounds each converted field to the decimal counts held in the
            ' converter.
            ModifyUnits_Soil(Soils(II), MyUC, True)
        Next II

    End Sub 'LEADS TO DEFAULT SOILS
    ''' <summary>
    ''' Relies on the structure's value Equals, which compares every field. Two soils with the same
    ''' strengths but a different Description, Color, flag or statistical setting are therefore
    ''' reported unequal.
    ''' </summary>
    Public Function CompareSoils(ByVal MyS1 As Soil, ByVal MyS2 As Soil) As Boolean
        Dim Cmp As Boolean

        Cmp = False

        Cmp = MyS1.Equals(MyS2)

        Return Cmp
    End Function
    ''' <summary>
    ''' Draws the soil table onto a print page and returns the height used. Rows come from MySL(1)
    ''' to the last index, so MySL(0) is never printed. Unit labels are taken from
    ''' GeneralInfo.UnitSystem rather than from a parameter, so that global must describe the system
    ''' the values are in.
    ''' </summary>
    Public Function PrintSoils(ByVal MySL() As Soil, ByVal MyXo As Integer, ByVal MyYo As Integer, ByRef ev As System.Drawing.Printing.PrintPageEventArgs) As Integer
        Dim NSo As Integer
        Dim II As Integer
        ' NSo is the entry count. Table rows 2 to NSo hold MySL(1) to MySL(NSo − 1); rows 0 and 1
        ' hold the headings and units.
        NSo = MySL.GetUpperBound(0) + 1
        Dim TmpXYo, TmpXYa As System.Drawing.PointF
        TmpXYo = New System.Drawing.PointF
        TmpXYa = New System.Drawing.PointF

        ' Only the bold font created right after uses this size; the drawing loop replaces FNT
        ' with 8-point fonts.
        Dim Font_Height = 14
        Dim Yo As Double
        Dim Xo As Double

        Yo = MyYo
        Xo = MyXo

        Dim FNT As New System.Drawing.Font("Arial", Font_Height, FontStyle.Bold)
        Dim PEN As New System.Drawing.Pen(System.Drawing.Color.Black)
        Dim rct As Rectangle
        Dim H1, H2 As Double

        Dim W1, W2, XX, YY, YI As Single

        Dim YX1, YX2 As Integer

        Dim SBR As New System.Drawing.SolidBrush(System.Drawing.Color.Black)

        Dim Stitle As String
        ' The first index is the column (1 to 16; 0 is not used) and the second is the row.
        Dim ARR(16, NSo) As String
        Dim I1, I2 As Integer

        Dim LL(16) As Integer

        '*****************************************************
        'TABLE ELEMENTS ASSIGNMENT
        ARR(1, 0) = "Name"
        ARR(2, 0) = "g tot"
        ARR(3, 0) = "g dry"
        ARR(4, 0) = "Frict"
        ARR(5, 0) = "c'"
        ARR(6, 0) = "Su"
        ARR(7, 0) = "Dilat."
        ARR(8, 0) = "Eload"
        ARR(9, 0) = "Eur"
        ARR(10, 0) = "kAp"
        ARR(11, 0) = "kPp"
        ARR(12, 0) = "kAcv"
        ARR(13, 0) = "kPcv"
        ARR(14, 0) = "Vary"
        ARR(15, 0) = "Spring"
        ARR(16, 0) = "Color"

        'UNITS (LINE 2)
        Select Case GeneralInfo.UnitSystem
            ' 1 selects fixed labels. Values 2 and above build labels from GeneralInfo's unit
            ' text. Values below 1 match no case and leave the unit row unassigned.
            Case Is = 1
                ARR(1, 1) = "  "
                ARR(2, 1) = "(pcf)"
                ARR(3, 1) = "(pcf)"
                ARR(4, 1) = "(deg)"
                ARR(5, 1) = "(psf)"
                ARR(6, 1) = "(psf)"
                ARR(7, 1) = "(deg)"
                ARR(8, 1) = "(ksf)"
                ARR(9, 1) = "(ksf)"
                ARR(10, 1) = "Springs"
                ARR(11, 1) = "Springs"
                ARR(12, 1) = "Springs"
                ARR(13, 1) = "Springs"
                ARR(14, 1) = "(True/False)"
                ARR(15, 1) = "Model"
                ARR(16, 1) = " "
            Case Is >= 2
                ARR(1, 1) = "  "
                ARR(2, 1) = "(" & GeneralInfo.UnitDS & ")"
                ARR(3, 1) = "(" & GeneralInfo.UnitDS & ")"
                ARR(4, 1) = "(deg)"
                ARR(5, 1) = "(" & GeneralInfo.UnitC & ")"
                ARR(6, 1) = "(" & GeneralInfo.UnitC & ")"
                ARR(7, 1) = "(deg)"
                ARR(8, 1) = "(" & GeneralInfo.UnitE & ")"
                ARR(9, 1) = "(" & GeneralInfo.UnitE & ")"
                ARR(10, 1) = "Springs"
                ARR(11, 1) = "Springs"
                ARR(12, 1) = "Springs"
                ARR(13, 1) = "Springs"
                ARR(14, 1) = "c,Fr,Su"
                ARR(15, 1) = "Model"
                ARR(16, 1) = " "
        End Select

        ' Numbers are stored into the String array by implicit conversion, so Math.Round(…, 2)
        ' sets the printed digits; for example, 0.33333 prints as 0.33.
        For II = 2 To NSo
            ARR(1, II) = MySL(II - 1).Name
            ARR(2, II) = Math.Round(MySL(II - 1).gt, 2)
            ARR(3, II) = Math.Round(MySL(II - 1).gd, 2)
            ARR(4, II) = Math.Round(MySL(II - 1).FR, 2)
            ARR(5, II) = Math.Round(MySL(II - 1).c, 2)
            ' Su is shown only for clays; every other soil prints "N/A" in that column.
            If MySL(II - 1).IsClay Then ARR(6, II) = Math.Round(MySL(II - 1).Su, 2) Else ARR(6, II) = "N/A"
            ARR(7, II) = Math.Round(MySL(II - 1).yAngle, 2)
            ARR(8, II) = Math.Round(MySL(II - 1).E, 2)
            ARR(9, II) = Math.Round(MySL(II - 1).Eur, 2)
            ARR(10, II) = Math.Round(MySL(II - 1).KaP, 2)
            ARR(11, II) = Math.Round(MySL(II - 1).KpP, 2)
            ARR(12, II) = Math.Round(MySL(II - 1).KaCV, 2)
            ARR(13, II) = Math.Round(MySL(II - 1).KpCV, 2)
            ' The Boolean is converted to the text True or False.
            ARR(14, II) = MySL(II - 1).UseInVariation
            Stitle = "N/A"
            Select Case MySL(II - 1).Model
                Case Is = 0
                    Stitle = "Linear"
                Case Is = 1
                    Stitle = "EXP"
                Case Is = 2
                    Stitle = "SUB"
                Case Is = 3
                    Stitle = "SIMC"
            End Select
            ARR(15, II) = Stitle
            ARR(16, II) = " "
        Next

        ' Column widths in page units: 60 for Name, 50 for the two unit weights and 40 for the
        ' rest.
        LL(1) = 60
        For I1 = 2 To 16
            LL(I1) = 40
        Next

        LL(2) = 50
        LL(3) = 50

        XX = Xo

        YX1 = CInt(Xo)
        ' LL(0) = 0 means the first pass adds nothing, so column 1 starts at Xo. Later columns
        ' start at the running sum; column 4, for example, starts at Xo + 60 + 50 + 50 = Xo + 160.
        LL(0) = 0
        For I2 = 1 To 16
            SBR.Color = Color.Black
            W1 = LL(I2)
            W2 = 40

            YX1 = YX1 + LL(I2 - 1)
            XX = YX1

            YY = Yo

            ' Header box 40 units tall, holding the heading at +10 and the unit text at +25.
            ev.Graphics.DrawRectangle(PEN, XX, YY, W1, W2)

            FNT = New System.Drawing.Font("Times New Roman", 8, FontStyle.Italic)

            ' Approximate centring: half the column width minus 2.5 units per character. A
            ' 4-character heading in a 40-wide column starts at XX + 20 − 10 = XX + 10.
            YX2 = CInt(XX + W1 / 2 - ((ARR(I2, 0).Length) * 2.5))
            ev.Graphics.DrawString(ARR(I2, 0), FNT, SBR, YX2, Yo + 10)

            FNT = New System.Drawing.Font("Times New Roman", 8, FontStyle.Regular)
            YX2 = CInt(XX + W1 / 2 - ((ARR(I2, 1).Length) * 2.5))
            ev.Graphics.DrawString(ARR(I2, 1), FNT, SBR, YX2, Yo + 25)

            For II = 2 To NSo
                ' Data rows are 20 units tall and start under the 40-unit header, so the row for
                ' MySL(3) (II = 4) starts at YY + 80.
                YI = (YY + W2 + 20 * (II - 2))

                ev.Graphics.DrawRectangle(PEN, XX, YI, W1, 20)
                ' Cell text is centred with 3 units per character, wider than the 2.5 used for
                ' headings.
                YX2 = CInt(XX + W1 / 2 - ARR(I2, II).Length * 3)
                ev.Graphics.DrawString(ARR(I2, II), FNT, SBR, YX2, YI + 5)

                ' The last column holds a blank string, so the swatch drawn over it is the only
                ' visible content.
                If I2 = 16 Then
                    SBR.Color = MySL(II - 1).Color
                    ev.Graphics.FillRectangle(SBR, XX + 2, YI + 5, W1 - 5, 15)
                End If
            Next

        Next

        Stitle = "Notes: Su = Undrained Shear Strength used for clays only when undrained modelling is used." & vbCrLf
        Stitle += "Dilatancy & other parameters are used in spring analysis only, some spring parameters are not printed." & vbCrLf
        Stitle += "Spring models: LIN= Linear-Elastic-Perfectly Plastic, EXP: Exponential, SUB: Modulus of Subgrade Reaction " & vbCrLf
        Stitle += "SIMC= Simplified Clay model (not recommended), Suggestion: EXP model provides more realistic modelling."
        SBR.Color = Color.Black
        ' The notes are placed 40 units below the top of the last data row, in the last regular
        ' font created in the loop.
        ev.Graphics.DrawString(Stitle, FNT, SBR, Xo, YI + 40)

        ' Height of the header, rows and notes: 40 + 20 per row + 60. With NSo = 8, as after
        ' ResetSoils, that is 40 + 120 + 60 = 220.
        Return (CInt(W2 + 20 * (NSo - 2) + 60))
    End Function

    ''' <summary>
    ''' Restores the in-situ test inputs to their defaults without touching strengths or
    ''' stiffnesses. PL, FRcv and FRpeak are not reset here.
    ''' </summary>
    Public Sub ResetSoilTestParameters(ByRef S As Soil)
        S.qNK = 15
        S.nSPT = 0
        S.qS = -1
        S.qC = -1
        S.SVeff = -1
        S.SVtot = -1
        S.PIindex = -1
        S.N60 = -1
        S.DR = -1
        S.D50 = -1
        S.OCR = 1.0
        S.nHammer = 65
    End Sub

    ''' <summary>
    ''' Applies SOIL_Statistical pair by pair from iStart to SL1's upper bound. SL2 needs at least
    ''' as many entries, and each SL2 entry should already be a copy of its SL1 soil, since only the
    ''' varied fields and Eur/kur are overwritten.
    ''' </summary>
    Public Sub SOIL_AllSoilsStatistical(ByRef SL1() As Soil, ByRef SL2() As Soil, ByVal iStart As Integer)
        Dim i As Integer
        Dim iEnd As Integer
        iEnd = SL1.GetUpperBound(0)

        For i = iStart To iEnd
            SOIL_Statistical(SL1(i), SL2(i))
        Next i

    End Sub
    ''' <summary>
    ''' Fills S2 with values sampled around S1's means; S1 is only read. Nothing happens unless
    ''' S1.UseInVariation is True. Fields not varied keep what S2 already held, except Eur and kur,
    ''' which are rebuilt from S1's ratios and S2's current E and f.
    ''' </summary>
    Public Sub SOIL_Statistical(ByRef S1 As Soil, ByRef S2 As Soil)
        Dim Vx1, Vx2, s1s, f1s, SUs, SuGauss, KPs, kAs, Ea, kws As Double
        If S1.UseInVariation Then
            If S1.Use_Percentages Then
                If S1.VAR_C Then
                    ' Percentage branch: the spread is STD percent of the mean. With c 300, STD_c
                    ' 5 and limits −5/+5, the spread is 15 and the bounds are 225 and 375.
                    SUs = S1.c * S1.STD_c / 100
                    Vx1 = S1.c + SUs * S1.LIMmD_c
                    ' Bounds are floored at 0, so a wide spread cannot give a negative strength.
                    Vx1 = Math.Max(Vx1, 0)
                    Vx2 = S1.c + SUs * S1.LIMmU_c
                    Vx2 = Math.Max(Vx2, 0)
                    s1s = GetGausse(S1.c, SUs, True, Vx1, Vx2)
                    S2.c = s1s
                End If

                'II.NEW Friction angle STAT

                If S1.VAR_FR Then
                    ' FR 30 with 5% gives a spread of 1.5 degrees and, with the standard ±5
                    ' limits, bounds of 22.5 and 37.5.
                    SUs = S1.FR * S1.STD_Fr / 100
                    Vx1 = S1.FR + SUs * S1.LIMmD_Fr
                    Vx1 = Math.Max(Vx1, 0)
                    Vx2 = S1.FR + SUs * S1.LIMmU_Fr
                    Vx2 = Math.Max(Vx2, 0)
                    f1s = GetGausse(S1.FR, SUs, True, Vx1, Vx2)
                    S2.FR = f1s

                    'Correct coeffs Rankine & CV Friction
                    kAs = (1 - Math.Sin(S2.FR * Math.PI / 180)) / (1 + Math.Sin(S2.FR * Math.PI / 180))
                    ' Despite its name, KPs holds the active formula value for S1's angle here.
                    ' The new-to-old ratio scales the stored KaP. Example: KaP 0.3 at FR 30
                    ' (formula 0.333) with a sampled FR of 32 (formula 0.307) gives 0.3 × 0.307 /
                    ' 0.333 ≈ 0.277.
                    KPs = (1 - Math.Sin(S1.FR * Math.PI / 180)) / (1 + Math.Sin(S1.FR * Math.PI / 180))

                    S2.KaP = S1.KaP * kAs / KPs

                    kAs = (1 - Math.Sin((S2.yAngle + S2.FR) * Math.PI / 180)) / (1 + Math.Sin((S2.yAngle + S2.FR) * Math.PI / 180))
                    ' The constant-volume pair uses yAngle + FR in both formula values and scales
                    ' the stored KaCV by their ratio.
                    KPs = (1 - Math.Sin((S1.yAngle + S1.FR) * Math.PI / 180)) / (1 + Math.Sin((S1.yAngle + S1.FR) * Math.PI / 180))

                    S2.KaCV = S1.KaCV * kAs / KPs

                    kAs = (1 + Math.Sin(S2.FR * Math.PI / 180)) / (1 - Math.Sin(S2.FR * Math.PI / 180))
                    ' For the passive coefficients the sine terms are inverted, and KpP scales by
                    ' the new passive value over the old one.
                    KPs = (1 + Math.Sin(S1.FR * Math.PI / 180)) / (1 - Math.Sin(S1.FR * Math.PI / 180))

                    S2.KpP = S1.KpP * kAs / KPs

                    kAs = (1 + Math.Sin((S2.yAngle + S2.FR) * Math.PI / 180)) / (1 - Math.Sin((S2.yAngle + S2.FR) * Math.PI / 180))
                    KPs = (1 + Math.Sin((S1.yAngle + S1.FR) * Math.PI / 180)) / (1 - Math.Sin((S1.yAngle + S1.FR) * Math.PI / 180))

                    S2.KpCV = S1.KpCV * kAs / KPs
                End If

                'VAR_su----------------------------------------------------
                If S1.VAR_Su And S1.IsClay Then
                    ' This block runs only for clays, since non-clay soils do not use Su.
                    SUs = S1.Su * S1.STD_Su / 100
                    Vx1 = S1.Su + SUs * S1.LIMmD_Su
                    Vx1 = Math.Max(Vx1, 0)
                    Vx2 = S1.Su + SUs * S1.LIMmU_Su
                    Vx2 = Math.Max(Vx2, 0)
                    SuGauss = GetGausse(S1.Su, SUs, True, Vx1, Vx2)
                    S2.Su = SuGauss 'Undrained shear strength actual
                End If

                ' The ratio is taken from S1 before E is replaced, so Eur keeps the same multiple:
                ' E 300 with Eur 900 gives 3, and a sampled E of 330 then yields Eur 990.
                kws = S1.Eur / S1.E

                'NEW Elastic modulus STAT---------------------------------
                If S1.VAR_E Then
                    SUs = S1.E * S1.STD_E / 100
                    Vx1 = S1.E + SUs * S1.LIMmD_E
                    ' Stiffness bounds are floored at 0.1 rather than 0, which keeps the sampled
                    ' modulus positive.
                    Vx1 = Math.Max(Vx1, 0.1)
                    Vx2 = S1.E + SUs * S1.LIMmU_E
                    Vx2 = Math.Max(Vx2, 0.1)

                    Ea = GetGausse(S1.E, SUs, True, Vx1, Vx2)
                    S2.E = Ea
                End If

                ' Runs even when E was not varied, in which case Eur becomes S2's E times S1's
                ' ratio.
                S2.Eur = S2.E * kws

                ' kws is reused for kur / f; the E ratio is no longer needed once S2.Eur is set.
                kws = S1.kur / S1.f

                If S1.VAR_K Then

                    SUs = S1.f * S1.STD_K / 100
                    Vx1 = S1.f + SUs * S1.LIMmD_K
                    Vx1 = Math.Max(Vx1, 0.1)
                    Vx2 = S1.f + SUs * S1.LIMmU_K
                    Vx2 = Math.Max(Vx2, 0.1)

                    Ea = GetGausse(S1.f, SUs, True, Vx1, Vx2)

                    S2.f = Ea
                End If
                ' kur follows the sampled f with S1's ratio; f 30 with kur 90 and a sampled f of
                ' 33 gives 99.
                S2.kur = S2.f * kws

                ' This block samples the kur / f ratio held in kws and applies it to both Eur and
                ' kur, replacing the values set just above. With kws 3 and STD_Rur 5%, the spread
                ' is 0.15 and the bounds are 2.25 and 3.75.
                If S1.VAR_Rur Then
                    SUs = kws * S1.STD_Rur / 100
                    Vx1 = kws + SUs * S1.LIMmD_Rur
                    ' The floor of 1.01 keeps the sampled ratio above 1.
                    Vx1 = Math.Max(Vx1, 1.01)
                    Vx2 = kws + SUs * S1.LIMmU_Rur
                    Vx2 = Math.Max(Vx2, 1.01)

                    Ea = GetGausse(kws, SUs, True, Vx1, Vx2)
                    S2.Eur = Ea * S2.E
                    S2.kur = Ea * S2.f
                End If

                If S1.VAR_mE Then
                    SUs = S1.m * S1.STD_mE / 100
                    Vx1 = S1.m + SUs * S1.LIMmD_mE
                    ' The exponent's bounds are floored at 0.05.
                    Vx1 = Math.Max(Vx1, 0.05)
                    Vx2 = S1.m + SUs * S1.LIMmU_mE
                    Vx2 = Math.Max(Vx2, 0.05)
                    Ea = GetGausse(S1.m, SUs, True, Vx1, Vx2)
                    S2.m = Ea
                End If

            ElseIf Not S1.Use_Percentages Then

                If S1.VAR_C Then
                    ' Absolute branch: each STD value is used directly as the spread in the
                    ' parameter's units. STD_c 20 with limits −5/+5 gives bounds of c − 100 and c
                    ' + 100, floored at 0.
                    SUs = S1.STD_c
                    Vx1 = S1.c + SUs * S1.LIMmD_c
                    Vx1 = Math.Max(Vx1, 0)
                    Vx2 = S1.c + SUs * S1.LIMmU_c
                    Vx2 = Math.Max(Vx2, 0)
                    s1s = GetGausse(S1.c, SUs, True, Vx1, Vx2)
                    S2.c = s1s
                End If

                'NEW Friction angle STAT

                If S1.VAR_FR Then
                    ' A spread of 2 degrees with ±5 limits around FR 30 gives bounds of 20 and 40.
                    SUs = S1.STD_Fr
                    Vx1 = S1.FR + SUs * S1.LIMmD_Fr
                    Vx1 = Math.Max(Vx1, 0)
                    Vx2 = S1.FR + SUs * S1.LIMmU_Fr
                    Vx2 = Math.Max(Vx2, 0)
                    f1s = GetGausse(S1.FR, SUs, True, Vx1, Vx2)
                    S2.FR = f1s

                    'Correct coeffs Rankine & CV Friction
                    kAs = (1 - Math.Sin(S2.FR * Math.PI / 180)) / (1 + Math.Sin(S2.FR * Math.PI / 180))
                    KPs = (1 - Math.Sin(S1.FR * Math.PI / 180)) / (1 + Math.Sin(S1.FR * Math.PI / 180))

                    S2.KaP = S1.KaP * kAs / KPs

                    kAs = (1 - Math.Sin((S2.yAngle + S2.FR) * Math.PI / 180)) / (1 + Math.Sin((S2.yAngle + S2.FR) * Math.PI / 180))
                    KPs = (1 - Math.Sin((S1.yAngle + S1.FR) * Math.PI / 180)) / (1 + Math.Sin((S1.yAngle + S1.FR) * Math.PI / 180))

                    S2.KaCV = S1.KaCV * kAs / KPs

                    kAs = (1 + Math.Sin(S2.FR * Math.PI / 180)) / (1 - Math.Sin(S2.FR * Math.PI / 180))
                    KPs = (1 + Math.Sin(S1.FR * Math.PI / 180)) / (1 - Math.Sin(S1.FR * Math.PI / 180))

                    S2.KpP = S1.KpP * kAs / KPs

                    kAs = (1 + Math.Sin((S2.yAngle + S2.FR) * Math.PI / 180)) / (1 - Math.Sin((S2.yAngle + S2.FR) * Math.PI / 180))
                    KPs = (1 + Math.Sin((S1.yAngle + S1.FR) * Math.PI / 180)) / (1 - Math.Sin((S1.yAngle + S1.FR) * Math.PI / 180))

                    S2.KpCV = S1.KpCV * kAs / KPs
                End If

                'VAR_su----------------------------------------------------
                If S1.VAR_Su And S1.IsClay Then
                    SUs = S1.STD_Su
                    Vx1 = S1.Su + SUs * S1.LIMmD_Su
                    Vx1 = Math.Max(Vx1, 0)
                    Vx2 = S1.Su + SUs * S1.LIMmU_Su
                    Vx2 = Math.Max(Vx2, 0)
                    SuGauss = GetGausse(S1.Su, SUs, True, Vx1, Vx2)
                    S2.Su = SuGauss 'Undrained shear strength actual
                End If

                kws = S1.Eur / S1.E

                'NEW Elastic modulus STAT---------------------------------
                If S1.VAR_E Then
                    ' STD_E is in the same units as E; for example, 50 around E 300 with ±5 limits
                    ' gives bounds of 50 and 550.
                    SUs = S1.STD_E
                    Vx1 = S1.E + SUs * S1.LIMmD_E
                    Vx1 = Math.Max(Vx1, 0.1)
                    Vx2 = S1.E + SUs * S1.LIMmU_E
                    Vx2 = Math.Max(Vx2, 0.1)

                    Ea = GetGausse(S1.E, SUs, True, Vx1, Vx2)
                    S2.E = Ea
                End If

                S2.Eur = S2.E * kws

                kws = S1.kur / S1.f

                If S1.VAR_K Then

                    SUs = S1.STD_K
                    Vx1 = S1.f + SUs * S1.LIMmD_K
                    Vx1 = Math.Max(Vx1, 0.1)
                    Vx2 = S1.f + SUs * S1.LIMmU_K
                    Vx2 = Math.Max(Vx2, 0.1)

                    Ea = GetGausse(S1.f, SUs, True, Vx1, Vx2)

                    S2.f = Ea
                End If
                S2.kur = S2.f * kws

                If S1.VAR_Rur Then
                    ' In this branch STD_Rur is itself a spread of the ratio, so 0.2 around kws 3
                    ' gives bounds of 2.0 and 4.0.
                    SUs = S1.STD_Rur
                    Vx1 = kws + SUs * S1.LIMmD_Rur
                    Vx1 = Math.Max(Vx1, 1.01)
                    Vx2 = kws + SUs * S1.LIMmU_Rur

                    Vx2 = Math.Max(Vx2, 1.01)
                    Ea = GetGausse(kws, SUs, True, Vx1, Vx2)
                    S2.Eur = Ea * S2.E
                    S2.kur = Ea * S2.f

                End If

                If S1.VAR_mE Then
                    ' The spread is applied directly to the dimensionless exponent.
                    SUs = S1.STD_mE
                    Vx1 = S1.m + SUs * S1.LIMmD_mE
                    Vx1 = Math.Max(Vx1, 0.05)
                    Vx2 = S1.m + SUs * S1.LIMmU_mE
                    Vx2 = Math.Max(Vx2, 0.05)
                    Ea = GetGausse(S1.m, SUs, True, Vx1, Vx2)
                    S2.m = Ea
                End If

            End If
        End If
    End Sub
    ''' <summary>
    ''' Appends one soil to e as CRLF-ended lines, with fields on a line separated by DIVS. Each
    ''' block after the first few lines is written only when MyVER reaches its threshold.
    ''' StringToSoil reads the same blocks under the same thresholds, so a new field must go at the
    ''' end with a new threshold in both routines. The LIMm bound factors are not written.
    ''' </summary>
    Public Sub SoilToString(ByRef e As String, ByRef S As Soil, ByRef DIVS As String, ByRef MyVER As Double)
        ' S is ByRef, so turning a blank name or description into a space also changes the
        ' caller's soil.
        If S.Name = "" Then S.Name = " "
        If S.Description = "" Then S.Description = " "
        e &= S.Name & vbCrLf
        ' Description is written only from version 8.136, and StringToSoil reads it under the same
        ' test.
        If MyVER >= 8.136 Then e &= S.Description & vbCrLf

        ' ToArgb gives a signed integer, which StringToSoil turns back into a colour with
        ' Color.FromArgb.
        e &= S.Color.ToArgb & vbCrLf
        e &= S.UseInVariation & vbCrLf
        ' The flags are read back in this order (IsClay, IsRock, IsSand, IsSilt), not in the order
        ' they are declared.
        e &= S.IsClay & DIVS & S.IsRock & DIVS & S.IsSand & DIVS & S.IsSilt & vbCrLf
        e &= S.IsDrained & DIVS & S.IsUndrained & DIVS & S.Model & vbCrLf
        'REORGANIZED
        e &= S.c & DIVS & S.FR & DIVS & S.gd & DIVS & S.gt & DIVS & S.Kx & DIVS & S.Kz & vbCrLf
        ' Fields are read back by position, so the order on each line, here Cc, Ch, Cr, Cv, e0,
        ' must not change.
        e &= S.Cc & DIVS & S.Ch & DIVS & S.Cr & DIVS & S.Cv & DIVS & S.e0 & vbCrLf
        e &= S.E & DIVS & S.Eoed & DIVS & S.Eur & DIVS & S.m & DIVS & S.v & DIVS & S.vur & DIVS & S.yAngle & vbCrLf
        e &= S.e50 & DIVS & S.f & DIVS & S.kReese & vbCrLf
        If MyVER >= 6.01 Then
            ' IsUndrained and IsDrained are written a second time, in reverse order. On load,
            ' these values replace the ones read from the earlier line.
            e &= S.IsUndrained & DIVS & S.IsDrained & DIVS & S.SpringType & vbCrLf 'add isUndrained Isdrained
            e &= S.Coefh & DIVS & S.Coefv & vbCrLf
            e &= S.KaCV & DIVS & S.KaP & DIVS & S.KoNC & DIVS & S.KpCV & DIVS & S.KpP & vbCrLf
            e &= S.kur & DIVS & S.Kwu & DIVS & S.Pa & DIVS & S.Pref & vbCrLf
        End If

        If MyVER >= 6.1 Then
            ' Su gets its own line; files below 6.1 lack it, and the reader derives it instead.
            e &= S.Su & vbCrLf
        End If

        If MyVER >= 6.13 Then
            e &= S.nSPT & DIVS & S.qC & DIVS & S.qS & DIVS & S.qNK & vbCrLf
        End If
        If MyVER >= 7.05 Then e &= S.MinSh & vbCrLf

        If MyVER >= 7.07 Then
            e &= S.Use_Percentages & vbCrLf
            ' The seven spreads are written in alphabetical order of their suffix, and the reader
            ' follows the same order.
            e &= S.STD_c & DIVS & S.STD_E & DIVS & S.STD_Fr & DIVS & S.STD_K & DIVS & S.STD_mE & DIVS & S.STD_Rur & DIVS & S.STD_Su & vbCrLf
            e &= S.VAR_C & DIVS & S.VAR_E & DIVS & S.VAR_FR & DIVS & S.VAR_K & DIVS & S.VAR_mE & DIVS & S.VAR_Rur & DIVS & S.VAR_Su & vbCrLf
        End If
        If MyVER >= 7.09 Then e &= S.MinK & vbCrLf
        If MyVER >= 8.061 Then
            e &= S.Eu & vbCrLf

        End If
        If MyVER >= 8.082 Then
            e &= S.Bond & vbCrLf
        End If
        If MyVER >= 8.089 Then
            e &= S.UseParatieResistance & vbCrLf
        End If
        If MyVER >= 8.092 Then
            ' qC, qS and qNK were already written in the 6.13 block; the reader overwrites them
            ' with these copies. This line ends with DIVS, so the next line continues the same
            ' record.
            e &= S.nHammer & DIVS & S.qC & DIVS & S.qS & DIVS & S.qNK & DIVS & S.OCR & DIVS
            e &= S.DR & DIVS & S.D50 & DIVS & S.FRcv & DIVS & S.FRpeak & DIVS & S.N60 & DIVS & S.SVeff & DIVS & S.SVtot & DIVS & S.PIindex & vbCrLf
        End If
        If MyVER >= 8.095 Then
            e &= S.PL & vbCrLf
        End If
        If MyVER >= 8.153 Then
            e &= S.nOCR & vbCrLf
        End If

        If MyVER >= 8.158 Then
            e &= S.Ks_Nails & vbCrLf
        End If
        If MyVER >= 8.169 Then
            e &= S.SimpleClayType & vbCrLf
        End If
        If MyVER >= 8.18 Then
            e &= S.BondNails & vbCrLf
        End If
        If MyVER >= 9.02 Then
            ' The granular and index values share one line; only the final value ends with CRLF.
            e &= S.D10 & DIVS
            e &= S.D30 & DIVS
            e &= S.D60 & DIVS
            e &= S.Cu & DIVS
            e &= S.Ccc & DIVS
            e &= S.eVoid & DIVS
            e &= S.gSolids & DIVS
            e &= S.LLlimit & DIVS
            e &= S.PLlimit & vbCrLf
        End If
    End Sub
    ''' <summary>
    ''' Parses one soil from e starting at character index nST and returns the index just past it,
    ''' so a caller can read consecutive soils from one string. The reads mirror SoilToString
    ''' exactly. DIVS must be one character, since each separator is skipped by adding 1 to I2 and
    ''' each CRLF by adding 2. Fields missing from a file's version get defaults.
    ''' </summary>
    Public Function StringToSoil(ByRef e As String, ByVal nST As Integer, ByRef S As Soil, ByRef DIVS As String, ByRef MyVER As Double) As Integer
        Dim CODE As String
        Dim EW As String
        Dim II As Integer
        Dim str As String
        ' II is the last valid index and is passed as the scan limit for every read.
        II = e.Length - 1
        Dim I2 As Integer
        I2 = nST
        S.Name = GetTextToChar(e, I2, II, vbCrLf, True)
        EW = S.Name.ToString
        ' I2 advances by the length of the text just read plus the two CRLF characters.
        I2 = I2 + EW.Length + 2
        '''''*********************************************************************
        If MyVER >= 8.136 Then
            CODE = GetTextToChar(e, I2, II, vbCrLf, True)
            S.Description = CODE
            I2 = I2 + CODE.Length + 2

        Else
            ' Files without a description get a single space, the same value SoilToString writes
            ' for a blank one.
            S.Description = " "

        End If

        str = GetTextToChar(e, I2, II, vbCrLf, True)
        Dim N20 As Integer
        ' CInt of the saved ARGB text; a non-numeric line raises an exception that is not caught
        ' here.
        N20 = CInt(str)
        S.Color = Color.FromArgb(N20)
        EW = str.ToString
        I2 = I2 + EW.Length + 2
        'GET USAGE FOR VARIATION
        S.UseInVariation = GetTextToChar(e, I2, II, vbCrLf, True)
        ' From here to kReese, I2 advances by the length of the typed field converted back to
        ' text, not of the raw text read. The stored text therefore has to have the same length as
        ' that conversion, or every later position shifts.
        EW = S.UseInVariation.ToString
        I2 = I2 + EW.Length + 2
        ' The flags on this line are separated by DIVS, so each advance adds 1; the last one,
        ' IsSilt, ends at CRLF and adds 2.
        S.IsClay = GetTextToChar(e, I2, II, DIVS, True)
        EW = S.IsClay.ToString
        I2 = I2 + EW.Length + 1
        S.IsRock = GetTextToChar(e, I2, II, DIVS, True)
        EW = S.IsRock.ToString
        I2 = I2 + EW.Length + 1
        S.IsSand = GetTextToChar(e, I2, II, DIVS, True)
        EW = S.IsSand.ToString
        I2 = I2 + EW.Length + 1
        S.IsSilt = GetTextToChar(e, I2, II, vbCrLf, True)
        EW = S.IsSilt.ToString
        I2 = I2 + EW.Length + 2
        S.IsDrained = GetTextToChar(e, I2, II, DIVS, True)
        EW = S.IsDrained.ToString
        I2 = I2 + EW.Length + 1
        S.IsUndrained = GetTextToChar(e, I2, II, DIVS, True)
        EW = S.IsUndrained.ToString
        I2 = I2 + EW.Length + 1
        ' Model ends the line, so the advance adds 2 for the CRLF.
        S.Model = GetTextToChar(e, I2, II, vbCrLf, True)
        EW = S.Model.ToString
        I2 = I2 + EW.Length + 2

        ' Strength and weight line: c, FR, gd, gt, Kx and Kz in the order SoilToString writes
        ' them.
        S.c = GetTextToChar(e, I2, II, DIVS, True)
        EW = S.c.ToString
        I2 = I2 + EW.Length + 1
        S.FR = GetTextToChar(e, I2, II, DIVS, True)
        EW = S.FR.ToString
        I2 = I2 + EW.Length + 1
        S.gd = GetTextToChar(e, I2, II, DIVS, True)
        EW = S.gd.ToString
        I2 = I2 + EW.Length + 1
        S.gt = GetTextToChar(e, I2, II, DIVS, True)
        EW = S.gt.ToString
        I2 = I2 + EW.Length + 1
        S.Kx = GetTextToChar(e, I2, II, DIVS, True)
        EW = S.Kx.ToString
        I2 = I2 + EW.Length + 1
        S.Kz = GetTextToChar(e, I2, II, vbCrLf, True)
        EW = S.Kz.ToString
        I2 = I2 + EW.Length + 2


        S.Cc = GetTextToChar(e, I2, II, DIVS, True)
        EW = S.Cc.ToString
        I2 = I2 + EW.Length + 1
        S.Ch = GetTextToChar(e, I2, II, DIVS, True)
        EW = S.Ch.ToString
        I2 = I2 + EW.Length + 1
        S.Cr = GetTextToChar(e, I2, II, DIVS, True)
        EW = S.Cr.ToString
        I2 = I2 + EW.Length + 1
        S.Cv = GetTextToChar(e, I2, II, DIVS, True)
        EW = S.Cv.ToString
        I2 = I2 + EW.Length + 1
        S.e0 = GetTextToChar(e, I2, II, vbCrLf, True)
        EW = S.e0.ToString
        I2 = I2 + EW.Length + 2

        S.E = GetTextToChar(e, I2, II, DIVS, True)
        EW = S.E.ToString
        I2 = I2 + EW.Length + 1
        S.Eoed = GetTextToChar(e, I2, II, DIVS, True)
        EW = S.Eoed.ToString
        I2 = I2 + EW.Length + 1
        S.Eur = GetTextToChar(e, I2, II, DIVS, True)
        EW = S.Eur.ToString
        I2 = I2 + EW.Length + 1
        S.m = GetTextToChar(e, I2, II, DIVS, True)
        EW = S.m.ToString
        I2 = I2 + EW.Length + 1
        S.v = GetTextToChar(e, I2, II, DIVS, True)
        EW = S.v.ToString
        I2 = I2 + EW.Length + 1
        S.vur = GetTextToChar(e, I2, II, DIVS, True)
        EW = S.vur.ToString
        I2 = I2 + EW.Length + 1
        S.yAngle = GetTextToChar(e, I2, II, vbCrLf, True)
        EW = S.yAngle.ToString
        I2 = I2 + EW.Length + 2


        S.e50 = GetTextToChar(e, I2, II, DIVS, True)
        EW = S.e50.ToString
        I2 = I2 + EW.Length + 1
        S.f = GetTextToChar(e, I2, II, DIVS, True)
        EW = S.f.ToString
        I2 = I2 + EW.Length + 1
        S.kReese = GetTextToChar(e, I2, II, vbCrLf, True)
        EW = S.kReese.ToString
        I2 = I2 + EW.Length + 2

        ' From this block on, I2 advances by the raw text length (CODE.Length), so number
        ' formatting no longer affects positions.
        If MyVER >= 6.01 Then
            CODE = GetTextToChar(e, I2, II, DIVS, True)
            S.IsUndrained = CBool(CODE)
            I2 = I2 + CODE.Length + 1
            CODE = GetTextToChar(e, I2, II, DIVS, True)
            S.IsDrained = CBool(CODE)
            I2 = I2 + CODE.Length + 1

            CODE = GetTextToChar(e, I2, II, vbCrLf, True)
            ' SpringType ends its line, so 2 is added after it.
            S.SpringType = CInt(CODE)
            I2 = I2 + CODE.Length + 2

            CODE = GetTextToChar(e, I2, II, DIVS, True)
            S.Coefh = CDbl(CODE)
            I2 = I2 + CODE.Length + 1
            CODE = GetTextToChar(e, I2, II, vbCrLf, True)
            S.Coefv = CDbl(CODE)
            I2 = I2 + CODE.Length + 2

            CODE = GetTextToChar(e, I2, II, DIVS, True)
            S.KaCV = CDbl(CODE)
            I2 = I2 + CODE.Length + 1
            CODE = GetTextToChar(e, I2, II, DIVS, True)
            S.KaP = CDbl(CODE)
            I2 = I2 + CODE.Length + 1
            CODE = GetTextToChar(e, I2, II, DIVS, True)
            S.KoNC = CDbl(CODE)
            I2 = I2 + CODE.Length + 1
            CODE = GetTextToChar(e, I2, II, DIVS, True)
            S.KpCV = CDbl(CODE)
            I2 = I2 + CODE.Length + 1
            CODE = GetTextToChar(e, I2, II, vbCrLf, True)
            S.KpP = CDbl(CODE)
            I2 = I2 + CODE.Length + 2

            CODE = GetTextToChar(e, I2, II, DIVS, True)
            S.kur = CDbl(CODE)
            I2 = I2 + CODE.Length + 1
            CODE = GetTextToChar(e, I2, II, DIVS, True)
            S.Kwu = CDbl(CODE)
            I2 = I2 + CODE.Length + 1
            CODE = GetTextToChar(e, I2, II, DIVS, True)
            S.Pa = CDbl(CODE)
            I2 = I2 + CODE.Length + 1
            CODE = GetTextToChar(e, I2, II, vbCrLf, True)
            S.Pref = CDbl(CODE)
            I2 = I2 + CODE.Length + 2
        End If

        If MyVER >= 6.1 Then
            CODE = GetTextToChar(e, I2, II, vbCrLf, True)
            S.Su = CDbl(CODE)
            I2 = I2 + CODE.Length + 2
        Else
            ' Files below 6.1 have no Su field. For clays, the value found in c is moved into Su
            ' and c becomes 0; other soils get Su 0.
            If S.IsClay Then
                S.Su = S.c
                S.c = 0
            Else
                S.Su = 0
            End If
        End If

        If MyVER >= 6.13 Then
            CODE = GetTextToChar(e, I2, II, DIVS, True)
            ' nSPT, qC, qS and qNK share one line in files at 6.13 or above; for older files these
            ' fields keep what S already held.
            S.nSPT = CDbl(CODE)
            I2 = I2 + CODE.Length + 1
            CODE = GetTextToChar(e, I2, II, DIVS, True)
            S.qC = CDbl(CODE)
            I2 = I2 + CODE.Length + 1
            CODE = GetTextToChar(e, I2, II, DIVS, True)
            S.qS = CDbl(CODE)
            I2 = I2 + CODE.Length + 1
            CODE = GetTextToChar(e, I2, II, vbCrLf, True)

            S.qNK = CDbl(CODE)
            I2 = I2 + CODE.Length + 2

        End If

        If MyVER >= 7.05 Then
            CODE = GetTextToChar(e, I2, II, vbCrLf, True)
            S.MinSh = CDbl(CODE)
            I2 = I2 + CODE.Length + 2
        Else
            ' Files below 7.05 fall back to 0.
            S.MinSh = 0
        End If

        ' The spread settings are read only from version 7.07 on. The LIMm bound factors are never
        ' read, so for these files they keep whatever S held before the call.
        If MyVER >= 7.07 Then
            CODE = GetTextToChar(e, I2, II, vbCrLf, True)

            S.Use_Percentages = CBool(CODE)
            I2 = I2 + CODE.Length + 2
            CODE = GetTextToChar(e, I2, II, DIVS, True)
            S.STD_c = CDbl(CODE)
            I2 = I2 + CODE.Length + 1
            CODE = GetTextToChar(e, I2, II, DIVS, True)
            S.STD_E = CDbl(CODE)
            I2 = I2 + CODE.Length + 1
            CODE = GetTextToChar(e, I2, II, DIVS, True)
            S.STD_Fr = CDbl(CODE)
            I2 = I2 + CODE.Length + 1
            CODE = GetTextToChar(e, I2, II, DIVS, True)
            S.STD_K = CDbl(CODE)
            I2 = I2 + CODE.Length + 1
            CODE = GetTextToChar(e, I2, II, DIVS, True)
            S.STD_mE = CDbl(CODE)
            I2 = I2 + CODE.Length + 1
            CODE = GetTextToChar(e, I2, II, DIVS, True)
            S.STD_Rur = CDbl(CODE)
            I2 = I2 + CODE.Length + 1
            CODE = GetTextToChar(e, I2, II, vbCrLf, True)
            S.STD_Su = CDbl(CODE)
            I2 = I2 + CODE.Length + 2

            CODE = GetTextToChar(e, I2, II, DIVS, True)
            S.VAR_C = CBool(CODE)
            I2 = I2 + CODE.Length + 1
            CODE = GetTextToChar(e, I2, II, DIVS, True)
            S.VAR_E = CBool(CODE)
            I2 = I2 + CODE.Length + 1
            CODE = GetTextToChar(e, I2, II, DIVS, True)
            S.VAR_FR = CBool(CODE)
            I2 = I2 + CODE.Length + 1
            CODE = GetTextToChar(e, I2, II, DIVS, True)
            S.VAR_K = CBool(CODE)
            I2 = I2 + CODE.Length + 1
            CODE = GetTextToChar(e, I2, II, DIVS, True)
            S.VAR_mE = CBool(CODE)
            I2 = I2 + CODE.Length + 1
            CODE = GetTextToChar(e, I2, II, DIVS, True)
            S.VAR_Rur = CBool(CODE)
            I2 = I2 + CODE.Length + 1
            CODE = GetTextToChar(e, I2, II, vbCrLf, True)
            S.VAR_Su = CBool(CODE)
            I2 = I2 + CODE.Length + 2

        Else
            ' Same defaults as Statistical_SetStandardSoilParam: percentage spreads of 5 (10 for E
            ' and K), bounds at −5 and +5 spreads, and every parameter switched on.
            S.Use_Percentages = True
            S.STD_Fr = 5
            S.STD_c = 5
            S.STD_Su = 5
            S.STD_E = 10
            S.STD_K = 10
            S.STD_Rur = 5
            S.STD_mE = 5
            S.LIMmD_c = -5
            S.LIMmD_E = -5
            S.LIMmD_Fr = -5
            S.LIMmD_K = -5
            S.LIMmD_mE = -5
            S.LIMmD_Rur = -5
            S.LIMmD_Su = -5
            S.LIMmU_c = 5
            S.LIMmU_E = 5
            S.LIMmU_Fr = 5
            S.LIMmU_K = 5
            S.LIMmU_mE = 5
            S.LIMmU_Rur = 5
            S.LIMmU_Su = 5
            S.VAR_C = True
            S.VAR_E = True
            S.VAR_FR = True
            S.VAR_K = True
            S.VAR_mE = True
            S.VAR_Rur = True
            S.VAR_Su = True

        End If
        If MyVER >= 7.09 Then
            CODE = GetTextToChar(e, I2, II, vbCrLf, True)
            ' Files below 7.09 leave MinK unchanged.
            S.MinK = CDbl(CODE)
            I2 = I2 + CODE.Length + 2
        End If
        If MyVER >= 8.061 Then
            CODE = GetTextToChar(e, I2, II, vbCrLf, True)
            S.Eu = CDbl(CODE)
            I2 = I2 + CODE.Length + 2
        Else
            ' Without a stored Eu, the undrained modulus copies E.
            S.Eu = S.E
        End If
        If MyVER >= 8.082 Then
            CODE = GetTextToChar(e, I2, II, vbCrLf, True)
            S.Bond = CDbl(CODE)
            I2 = I2 + CODE.Length + 2
        Else
            ' Files below 8.082 get a bond of 20, read as a number in the soil's current units.
            S.Bond = 20
        End If
        If MyVER >= 8.089 Then
            CODE = GetTextToChar(e, I2, II, vbCrLf, True)
            S.UseParatieResistance = CBool(CODE)
            I2 = I2 + CODE.Length + 2
        Else
            S.UseParatieResistance = False
        End If
        S.UseParatieResistance = False

        If MyVER >= 8.092 Then

            CODE = GetTextToChar(e, I2, II, DIVS, True)
            ' nHammer is the first value of this line; the qC, qS and qNK read next replace the
            ' copies from the 6.13 block.
            S.nHammer = CDbl(CODE)
            I2 = I2 + CODE.Length + 1
            CODE = GetTextToChar(e, I2, II, DIVS, True)
            S.qC = CDbl(CODE)
            I2 = I2 + CODE.Length + 1
            CODE = GetTextToChar(e, I2, II, DIVS, True)
            S.qS = CDbl(CODE)
            I2 = I2 + CODE.Length + 1
            CODE = GetTextToChar(e, I2, II, DIVS, True)
            S.qNK = CDbl(CODE)
            I2 = I2 + CODE.Length + 1
            CODE = GetTextToChar(e, I2, II, DIVS, True)
            S.OCR = CDbl(CODE)
            I2 = I2 + CODE.Length + 1
            CODE = GetTextToChar(e, I2, II, DIVS, True)
            S.DR = CDbl(CODE)
            I2 = I2 + CODE.Length + 1
            CODE = GetTextToChar(e, I2, II, DIVS, True)
            S.D50 = CDbl(CODE)
            I2 = I2 + CODE.Length + 1
            CODE = GetTextToChar(e, I2, II, DIVS, True)
            S.FRcv = CDbl(CODE)
            I2 = I2 + CODE.Length + 1
            CODE = GetTextToChar(e, I2, II, DIVS, True)
            S.FRpeak = CDbl(CODE)
            I2 = I2 + CODE.Length + 1
            CODE = GetTextToChar(e, I2, II, DIVS, True)
            S.N60 = CDbl(CODE)
            I2 = I2 + CODE.Length + 1
            CODE = GetTextToChar(e, I2, II, DIVS, True)
            S.SVeff = CDbl(CODE)
            I2 = I2 + CODE.Length + 1
            CODE = GetTextToChar(e, I2, II, DIVS, True)
            S.SVtot = CDbl(CODE)
            I2 = I2 + CODE.Length + 1
            CODE = GetTextToChar(e, I2, II, vbCrLf, True)
            S.PIindex = CDbl(CODE)
            I2 = I2 + CODE.Length + 2
        Else
            S.DR = -1
            S.D50 = -1
            ' The constant-volume angle falls back to FR − yAngle and the peak angle to FR.
            S.FRcv = S.FR - S.yAngle
            S.FRpeak = S.FR
            S.N60 = -1
            S.SVeff = -1
            S.SVtot = -1
            S.PIindex = -1
            S.OCR = 1.0
            S.qNK = 15
            S.qC = -1
            S.qS = -1


        End If

        If MyVER >= 8.095 Then
            CODE = GetTextToChar(e, I2, II, vbCrLf, True)
            ' Limit pressure, or -1 for files below 8.095.
            S.PL = CDbl(CODE)
            I2 = I2 + CODE.Length + 2
        Else
            S.PL = -1
        End If

        If MyVER >= 8.153 Then
            CODE = GetTextToChar(e, I2, II, vbCrLf, True)
            S.nOCR = CDbl(CODE)
            I2 = I2 + CODE.Length + 2
        Else
            S.nOCR = 0.5
        End If
        If MyVER >= 8.158 Then
            CODE = GetTextToChar(e, I2, II, vbCrLf, True)
            S.Ks_Nails = CDbl(CODE)
            I2 = I2 + CODE.Length + 2
        Else
            ' Without a stored value, the nail spring copies f.
            S.Ks_Nails = S.f
        End If
        If MyVER >= 8.169 Then
            CODE = GetTextToChar(e, I2, II, vbCrLf, True)
            S.SimpleClayType = CInt(CODE)
            I2 = I2 + CODE.Length + 2
        Else
            S.SimpleClayType = 0
        End If
        If MyVER >= 8.18 Then
            CODE = GetTextToChar(e, I2, II, vbCrLf, True)
            S.BondNails = CDbl(CODE)
            I2 = I2 + CODE.Length + 2
        Else
            ' Bond 20 gives 13.33.
            S.BondNails = Math.Round(S.Bond / 1.5, 2)
        End If
        If MyVER >= 9.02 Then
            ' Unlike the earlier reads, I2 is not advanced here after each value; the position
            ' passed to GetTextToCharNew is the only cursor.
            S.D10 = GetTextToCharNew(e, I2, DIVS)
            S.D30 = GetTextToCharNew(e, I2, DIVS)
            S.D60 = GetTextToCharNew(e, I2, DIVS)
            S.Cu = GetTextToCharNew(e, I2, DIVS)
            S.Ccc = GetTextToCharNew(e, I2, DIVS)
            S.eVoid = GetTextToCharNew(e, I2, DIVS)
            S.gSolids = GetTextToCharNew(e, I2, DIVS)
            S.LLlimit = GetTextToCharNew(e, I2, DIVS)
            S.PLlimit = GetTextToCharNew(e, I2, vbCrLf)
        End If
        ' The returned index is just after this soil's last field, where the next record begins.
        Return I2
    End Function

    ''' <summary>
    ''' Sets the standard statistical defaults: percentage spreads of 5 for FR, c, Su, mE and Rur
    ''' and 10 for E and K, bounds at −5 and +5 spreads, and every variation switch on. For FR 30
    ''' this gives a spread of 1.5 degrees and bounds of 22.5 and 37.5. UseInVariation itself is not
    ''' changed.
    ''' </summary>
    Public Sub Statistical_SetStandardSoilParam(ByRef S As Soil)
        S.Use_Percentages = True
        S.STD_Fr = 5.0
        S.STD_c = 5.0
        S.STD_Su = 5.0
        S.STD_E = 10.0
        S.STD_K = 10.0
        S.STD_Rur = 5.0
        S.STD_mE = 5.0
        S.LIMmD_c = -5.0
        S.LIMmD_E = -5.0
        S.LIMmD_Fr = -5.0
        S.LIMmD_K = -5.0
        S.LIMmD_mE = -5.0
        S.LIMmD_Rur = -5.0
        S.LIMmD_Su = -5.0
        S.LIMmU_c = 5.0
        S.LIMmU_E = 5.0
        S.LIMmU_Fr = 5.0
        S.LIMmU_K = 5.0
        S.LIMmU_mE = 5.0
        S.LIMmU_Rur = 5.0
        S.LIMmU_Su = 5.0
        S.VAR_C = True
        S.VAR_E = True
        S.VAR_FR = True
        S.VAR_K = True
        S.VAR_mE = True
        S.VAR_Rur = True
        S.VAR_Su = True
    End Sub

    '*******************************************************************
    Public Function Rankine_Ka(ByRef Fr As Double) As Double
        ' Active coefficient (1 − sin φ) / (1 + sin φ) for an angle in degrees; Fr is ByRef but
        ' not modified. FR 30 gives 0.333 and FR 0 gives 1.
        Dim kA As Double
        Dim RAD As Double

        kA = 0
        RAD = Fr * Math.PI / 180
        Try
            kA = (1 - Math.Sin(RAD)) / (1 + Math.Sin(RAD))
            Return kA
        Catch ex As Exception
            Return 0
        End Try

    End Function
    ''' <summary>
    ''' Same formula, but the flag decides the unit: with IsRad True the angle is used as radians,
    ''' otherwise it is converted from degrees.
    ''' </summary>
    Public Function Rankine_Ka(ByRef Fr As Double, ByRef IsRad As Boolean) As Double
        Dim kA As Double
        Dim RAD As Double

        kA = 0
        RAD = Fr
        If Not IsRad Then RAD *= (Math.PI / 180)
        Try
            kA = (1 - Math.Sin(RAD)) / (1 + Math.Sin(RAD))
            Return kA
        Catch ex As Exception
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Passive coefficient (1 + sin φ) / (1 − sin φ), the reciprocal of Rankine_Ka for the same
    ''' angle; FR 30 gives 3.0.
    ''' </summary>
    Public Function Rankine_Kp(ByRef Fr As Double) As Double
        Dim KP As Double
        Dim RAD As Double

        KP = 0
        RAD = Fr * Math.PI / 180
        Try
            KP = (1 + Math.Sin(RAD)) / (1 - Math.Sin(RAD))
            Return KP
        Catch ex As Exception
            Return 0
        End Try

    End Function
    ''' <summary>
    ''' Passive overload with the radian flag; ResetSoilsToRankine calls it with False.
    ''' </summary>
    Public Function Rankine_Kp(ByRef Fr As Double, ByRef IsRad As Boolean) As Double
        Dim KP As Double
        Dim RAD As Double

        KP = 0
        RAD = Fr
        If Not IsRad Then RAD *= (Math.PI / 180)
        Try
            KP = (1 + Math.Sin(RAD)) / (1 - Math.Sin(RAD))
            Return KP
        Catch ex As Exception
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Coulomb-type active coefficient. Angles are degrees unless IsRad is True, and all arguments
    ''' are ByVal, so the clamps below stay local. Bwall is the wall-soil angle. With Bwall 90, DFR
    ''' 0 and aSUR 0 the expression reduces to the Rankine value, e.g. 0.333 for FR 30.
    ''' </summary>
    Public Function Coulomb_Ka(ByVal FR As Double, ByVal Bwall As Double, ByVal aSUR As Double, ByVal DFR As Double, ByVal IsRad As Boolean, ByVal ToHorizontalB As Boolean) As Double
        Dim ka As Double
        If IsRad = False Then
            FR *= (Math.PI / 180) 'Soil friction angle
            DFR *= (Math.PI / 180) 'Friction between soil and wall
            Bwall *= (Math.PI / 180) 'Wall-soil angle
            aSUR *= (Math.PI / 180) 'Surface inclination angle
        End If
        ' The slope is limited to ±FR, which keeps sin(FR − aSUR) under the square root from going
        ' negative.
        If aSUR < 0 Then
            aSUR = Math.Max(aSUR, -FR)
        Else
            aSUR = Math.Min(aSUR, FR)
        End If
        DFR = Math.Min(DFR, FR) 'Maximum interface friction
        ka = Math.Sin(Bwall + FR) * Math.Sin(Bwall + FR) / (Math.Sin(Bwall) * Math.Sin(Bwall) * Math.Sin(Bwall - DFR) * (1 + (Math.Sqrt(Math.Sin(FR + DFR) * Math.Sin(FR - aSUR) / (Math.Sin(Bwall - DFR) * Math.Sin(Bwall + aSUR))))) ^ 2)
        ' Multiplying by sin(Bwall − DFR) gives the horizontal component; for a vertical wall
        ' (Bwall 90) that is cos DFR.
        If ToHorizontalB Then ka = ka * Math.Sin(Bwall - DFR)

        Return ka
    End Function

    ''' <summary>
    ''' Passive coefficient with acceleration terms. Awall is the wall angle from horizontal (90 for
    ''' vertical) and becomes BETA = 90° − Awall. Ax and Ay enter through atan(|Ax / (1 − Ay)|) and
    ''' a final (1 − Ay) factor. With Awall 90, DFR 0, Asur 0 and no acceleration it reduces to (1 +
    ''' sin φ) / (1 − sin φ), 3.0 for FR 30. Inputs are copied to locals before clamping.
    ''' </summary>
    Public Function Coulomb_Kp(ByRef MyFR As Double, ByRef Asur As Double, ByRef Awall As Double, ByRef DFR As Double, ByRef IsRad As Boolean, ByRef GetToHorizontal As Boolean, ByRef Ax As Double, ByRef Ay As Double) As Double
        'FR= SOIL INTERNAL FRICTION ANGLE
        'ASUR= SURFACE INCLINATION ANGLE
        'Awall= Vertical wall angle from horizontal
        'DFR= WALL FRICTION ANGLE
        'BETA=WALL-SOIL ANGLE IN RADIANS
        Dim kP As Double
        Dim FR, SurA, BETA, WallFr As Double
        FR = MyFR
        SurA = Asur
        WallFr = DFR
        Dim tanE As Double
        Try
            ' Ax 0.2 with Ay 0 gives atan(0.2) ≈ 0.197 rad.
            tanE = Math.Atan(Math.Abs(Ax / (1 - Ay)))
        Catch ex As Exception
            tanE = 0
        End Try
        ' This BETA is for radian input; the degree branch below recomputes it with the
        ' conversion.
        BETA = Math.PI / 2 - Awall
        If IsRad = False Then
            BETA = Math.PI / 2 - Awall * Math.PI / 180
            FR *= (Math.PI / 180) 'Soil friction angle
            SurA *= (Math.PI / 180) 'Surface inclination angle
            WallFr *= (Math.PI / 180) 'Friction between soil and wall
        End If

        If SurA < 0 Then
            SurA = Math.Max(SurA, -FR)
        Else
            SurA = Math.Min(SurA, FR)
        End If

        WallFr = Math.Min(WallFr, FR) 'Maximum interface friction

        kP = Math.Cos(BETA + FR - tanE) ^ 2 / (Math.Cos(BETA) ^ 2 * Math.Cos(tanE) ^ 2 * Math.Cos(WallFr - BETA + tanE) * (1 - (Math.Sqrt(Math.Sin(FR + WallFr) * Math.Sin(FR + SurA - tanE) / (Math.Cos(WallFr - BETA + tanE) * Math.Cos(SurA - BETA))))) ^ 2)
        ' A NaN, for example from a negative square-root argument, is replaced by 1.
        If Double.IsNaN(kP) Then kP = 1
        If Ay = 0 Then
            kP = kP
        Else
            ' With a vertical acceleration the coefficient is scaled by (1 − Ay), so Ay 0.1
            ' multiplies it by 0.9.
            kP *= (1 - Ay)
        End If

        ' The horizontal component uses cos(WallFr − BETA), which for a vertical wall is the
        ' cosine of the wall friction.
        If GetToHorizontal = True Then kP = kP * Math.Cos(-BETA + WallFr)

        Return kP
    End Function
    '***********************************************************************************************************
    '***********************************************************************************************************
    Public Function Caquot_Kp(ByRef Fr As Double, ByRef d As Double, ByVal beta As Double, ByVal IsRad As Boolean, ByRef GetToHorizontalB As Boolean) As Double

        ' Passes all arguments straight to Kp_CaquotKerisel.
        Return Kp_CaquotKerisel(Fr, d, beta, IsRad, GetToHorizontalB)
    End Function 'CALLS MORE EXACT FORMULA OF KERISEL & ABSI AS SUGGESTED IN CHAPTER 23

    ''' <summary>
    ''' Returns a multiplier for Kp that accounts for a sloping ground surface. The slope is clamped
    ''' to ±FR and divided by FR, giving a ratio between −1 and 1. That ratio feeds a sixth-degree
    ''' polynomial whose seven coefficients are themselves sixth-degree polynomials of the friction
    ''' angle in degrees. At zero slope the result is a6 alone, about 0.998 for 30 degrees.
    ''' </summary>
    Public Function Caquot_KpCorrectForBetaSurface(ByRef FR As Double, ByRef Bsurface As Double, ByVal IsRad As Boolean) As Double
        Dim N As Double

        Dim MyFY2, MyBSur, MyBSur3 As Double
        Dim a0, a1, a2, a3, a4, a5, a6 As Double

        Dim A99 As Double

        Dim BSUR, Fr2 As Double

        Dim FY, BP As Double

        '*********************************************************************
        'READ ACTUAL VALUES, DEGREES
        '*********************************************************************

        FY = FR
        Fr2 = FR
        MyBSur = Bsurface
        BSUR = Bsurface

        If IsRad Then
            ' MyFY2 must be in degrees because the coefficient polynomials are fitted in degrees;
            ' Fr2 and MyBSur stay in radians for the ratio.
            FY *= 180 / Math.PI
        Else
            MyBSur = Bsurface * Math.PI / 180
            Fr2 = FY * Math.PI / 180
        End If

        ' The clamp tests the raw input's sign, then limits the radian slope to the radian
        ' friction angle.
        If Bsurface > 0 Then
            MyBSur = Math.Min(Fr2, MyBSur)

        ElseIf Bsurface < 0 Then
            MyBSur = Math.Max(MyBSur, -Fr2)

        End If

        MyFY2 = FY

        '*********************************************************************
        'USE CORRECTION FACTOR AS GIVEN BY CAQUOT & KERISEL FOR INCLINED SURFACES
        '*********************************************************************

        If FR > 0 Then
            ' A slope of 15 degrees with FR 30 gives BP 0.5. A non-positive FR falls back to the
            ' arctangent of the slope instead of dividing by zero.
            BP = MyBSur / Fr2
        Else
            BP = Math.Atan(MyBSur)
        End If
        MyBSur3 = BP


        a0 = 4.541E-11 * MyFY2 ^ 6 - 8.600316E-08 * MyFY2 ^ 5 + _
        0.00001172420977 * MyFY2 ^ 4 - 0.00066912684305 * MyFY2 ^ 3 + 0.01835887300003 * MyFY2 ^ 2 - _
        0.23552460330458 * MyFY2 + 1.30259789749584

        a1 = 3.27909E-09 * MyFY2 ^ 6 - 4.4133282E-07 * MyFY2 ^ 5 + _
        0.00001965440054 * MyFY2 ^ 4 - 0.00026442513222 * MyFY2 ^ 3 - _
         0.00286328067879 * MyFY2 ^ 2 + 0.08524287035693 * MyFY2 - 0.64563946762888

        a2 = 2.0649E-10 * MyFY2 ^ 6 + 9.203991E-08 * MyFY2 ^ 5 - _
        0.00001549333758 * MyFY2 ^ 4 + 0.00094818316932 * MyFY2 ^ 3 - 0.02722169505764 * MyFY2 ^ 2 + _
        0.36854907502548 * MyFY2 - 2.01042415021932

        a3 = -6.02948E-09 * MyFY2 ^ 6 + 8.0719858E-07 * MyFY2 ^ 5 - _
        0.00003495266605 * MyFY2 ^ 4 + 0.00045257211529 * MyFY2 ^ 3 + _
        0.00484550567036 * MyFY2 ^ 2 - 0.14464707446248 * MyFY2 + 1.00601955646536

        a4 = -4.12923E-09 * MyFY2 ^ 6 + 5.7654282E-07 * MyFY2 ^ 5 - _
        0.00002836033375 * MyFY2 ^ 4 + 0.00058225443163 * MyFY2 ^ 3 - _
        0.00263504889796 * MyFY2 ^ 2 - 0.05774409184039 * MyFY2 + 0.42958261322385

        a5 = -2.4871E-10 * MyFY2 ^ 6 + 2.099645E-08 * MyFY2 ^ 5 + _
        4.42638E-08 * MyFY2 ^ 4 - 0.00004451044562 * MyFY2 ^ 3 + _
        0.00207032595232 * MyFY2 ^ 2 - 0.00641872254348 * MyFY2 + 0.08307030416303

        a6 = 2.595E-10 * MyFY2 ^ 6 - 4.610119E-08 * MyFY2 ^ 5 + _
        0.00000302215523 * MyFY2 ^ 4 - 0.00008951493514 * MyFY2 ^ 3 + _
        0.00114220335299 * MyFY2 ^ 2 - 0.00368971839732 * MyFY2 + 0.98108639258786

        A99 = MyBSur3

        ' The outer polynomial is evaluated in the slope ratio A99.
        N = a0 * A99 ^ 6 + a1 * A99 ^ 5 + a2 * A99 ^ 4 + a3 * A99 ^ 3 + a4 * A99 ^ 2 + a5 * A99 + _
        a6

        Caquot_KpCorrectForBetaSurface = N
    End Function


    ''' <summary>
    ''' Passive coefficient built from a Coulomb base value, a wall-friction correction and a slope
    ''' correction. Angles are degrees unless IsRAD is True, in which case x, d and b are converted
    ''' to degrees first. With d 0 the base value is used directly. Otherwise d is capped at x and b
    ''' at ±x, and either a table lookup or a polynomial factor in d/x is applied.
    ''' </summary>
    Public Function Kp_CaquotKerisel(ByVal x As Double, ByVal d As Double, ByVal b As Double, ByVal IsRAD As Boolean, ByRef GetToHorizontalB As Boolean) As Double
        'x= soil internal friction angle
        'd= wall friction angle
        'b= surface angle

        Dim kP As Double
        Dim A1, A2, BETA As Double
        Dim CaquotLimit As Double
        Dim bVertical As Boolean
        Dim tanE As Boolean
        Dim Ax, Ay As Double
        Dim EPS90, EPS As Double
        ' Friction angles below this limit are looked up in Kp_ButteeTable instead of using the
        ' polynomial fit.
        CaquotLimit = 10

        If IsRAD Then
            x = x * 180 / Math.PI
            b = b * 180 / Math.PI
            d = d * 180 / Math.PI
        End If
        'Output kP .. Coeff of passive earth pressure
        If d = 0 Then
            A1 = 0
            A2 = 90
            BETA = 0
            ' bVertical and tanE are passed to Coulomb_Kp as its IsRad and GetToHorizontal
            ' arguments: degrees in, no horizontal projection.
            bVertical = False
            tanE = False
            Ax = 0
            Ay = 0

            ' Vertical wall (A2 = 90), no wall friction, flat surface, no acceleration: the
            ' Rankine passive value, e.g. 3.0 for x 30. The slope correction below is still
            ' applied when b is not zero.
            kP = Coulomb_Kp(x, A1, A2, BETA, bVertical, tanE, Ax, Ay)
        Else  'Non-zero soil - wall friction angle cases
            d = Math.Min(d, x) 'Wall friction must be less or equal to the soil internal friction
            If b >= 0 Then
                b = Math.Min(b, x)
            Else    'b < 0
                b = Math.Max(b, -x)
            End If
            Dim B2 As Double
            ' Wall friction ratio. After the cap it is at most 1, and it is negative only when d
            ' is negative.
            B2 = d / x
            ' 90 degrees wall
            Dim A90, Bx90, Ax90, Cx90, Dx90 As Double
            Ay = 0
            Ax = 0
            bVertical = False
            tanE = False
            A1 = 0
            A2 = 90
            BETA = 0
            kP = Coulomb_Kp(x, A1, A2, BETA, bVertical, tanE, Ax, Ay)
            'Calculate new Kp only if B2 >= 0
            If B2 >= 0.0# Then
                If x >= 0 And x < CaquotLimit Then
                    'Obtain kP from data table AND DO NOT APPLY TO HORIZONTAL
                    kP = Kp_ButteeTable(b, d, x, False, False)
                    ' The table already accounts for slope and wall friction, so the jump skips
                    ' both the polynomial factor and the slope correction; only the horizontal
                    ' projection at go10 is still applied.
                    GoTo go10
                End If

                A90 = -0.0000015382 * B2 ^ 4 + 0.0000081871 * B2 ^ 3 + _
                 0.0000003963 * B2 ^ 2 + 0.0000006167 * B2 - 0.0000000743

                Bx90 = 0.0003593689 * B2 ^ 4 - 0.0010542323 * B2 ^ 3 + _
                0.0001767172 * B2 ^ 2 - 0.0000729831 * B2 + 0.0000093026

                Ax90 = -0.0172618319 * B2 ^ 4 + 0.0422789695 * B2 ^ 3 - _
                 0.0105393332 * B2 ^ 2 + 0.0038295457 * B2 - 0.0003798247

                Cx90 = 0.2663709673 * B2 ^ 4 - 0.6128676471 * B2 ^ 3 + 0.1679924879 * B2 ^ 2 - _
                0.0353455285 * B2 + 0.0059899845

                Dx90 = -1.7435939015 * B2 ^ 4 + 3.5965396573 * B2 ^ 3 - _
                1.1721894842 * B2 ^ 2 + 0.2931687971 * B2 + 0.9667260496

                ' EPS90 is a quartic in x whose coefficients are quartics in B2; it multiplies the
                ' frictionless value.
                EPS90 = A90 * x ^ 4 + Bx90 * x ^ 3 + Ax90 * x ^ 2 + Cx90 * x + Dx90
            Else 'B2 < 0
                ' A negative ratio applies no wall-friction correction.
                EPS90 = 1.0#
            End If


            kP = kP * EPS90
            A1 = 0
            A2 = 90
            bVertical = False
            tanE = False
            Ax = 0
            Ay = 0
            BETA = Coulomb_Kp(x, A1, A2, d, bVertical, tanE, Ax, Ay)
        End If

        '*********************************************************************
        'CORRECTION FOR INCLINATION OF SURFACE
        '*********************************************************************
        EPS = 1
        If b <> 0 Then
            ' The slope correction is computed only for a non-zero b, passed in degrees.
            EPS = Caquot_KpCorrectForBetaSurface(x, b, False)
        End If
        kP = kP * EPS
go10:

        ' cos(d) gives the horizontal component. d is in degrees here in both input modes because
        ' of the conversion at the start.
        If GetToHorizontalB = True Then kP *= Math.Cos(d * Math.PI / 180)

        Return kP

    End Function

    ''' <summary>
    ''' Passive coefficient using the acceleration angle e = atan(|Ax| / |1 − Ay|). Inputs are
    ''' copied to locals, converted to radians unless IsRad is True, and the slope and wall friction
    ''' are clamped to the friction angle. With no slope, wall friction or acceleration the
    ''' exponential term is 1 and the value reduces to (1 + sin φ) / (1 − sin φ), 3.0 for FR 30.
    ''' </summary>
    Public Function Lancellota_Kp(ByRef MyFR As Double, ByRef Asur As Double, ByRef DFR As Double, ByRef IsRad As Boolean, ByRef GetToHorizontal As Boolean, ByRef Ax As Double, ByRef Ay As Double) As Double
        'FR= SOIL INTERNAL FRICTION ANGLE
        'ASUR= SURFACE INCLINATION ANGLE
        'DFR= WALL FRICTION ANGLE
        Dim kP, alphaEQ, PsiP, ExpPsi As Double
        Dim FR, SurA, WallFr, e As Double
        FR = MyFR
        SurA = Asur
        WallFr = DFR
        e = Math.Atan(Math.Abs(Ax) / Math.Abs(1 - Ay))
        If Not IsRad Then
            FR *= (Math.PI / 180) 'Soil friction angle
            SurA *= (Math.PI / 180) 'Surface inclination angle
            WallFr *= (Math.PI / 180) 'Friction between soil and wall
        End If
        If SurA < 0 Then
            SurA = Math.Max(SurA, -FR)
        Else
            SurA = Math.Min(SurA, FR)
        End If
        WallFr = Math.Min(WallFr, FR) 'Maximum interface friction
        PsiP = Math.Asin(Math.Sin(WallFr) / Math.Sin(FR)) + Math.Asin(Math.Sin(SurA - e) / Math.Sin(FR)) + (WallFr + (SurA - e) + 2 * e)
        ExpPsi = Math.Exp(PsiP * Math.Tan(FR))
        ' A NaN from the arcsine or the exponent falls back to 1; a NaN coefficient is likewise
        ' replaced by 1 below.
        If Double.IsNaN(ExpPsi) Then ExpPsi = 1
        kP = (Math.Cos(WallFr) * (Math.Cos(WallFr) + Math.Sqrt(Math.Sin(FR) ^ 2 - Math.Sin(WallFr) ^ 2))) / (Math.Cos(SurA - e) - Math.Sqrt(Math.Sin(FR) ^ 2 - Math.Sin(SurA - e) ^ 2)) * ExpPsi
        If Double.IsNaN(kP) Then kP = 1
        ' Scales by the length of the combined acceleration vector; with Ax 0 and Ay 0 the factor
        ' is 1.
        kP *= (Math.Sqrt((1 - Ay) ^ 2 + Ax ^ 2))
        kP *= Math.Cos(SurA - e)
        If GetToHorizontal = False Then kP *= (1 / Math.Cos(-alphaEQ + WallFr))
        Return kP

    End Function

    ''' <summary>
    ''' Builds a one-line description of a Kp calculation for reports. METHOD comes first, then
    ''' "Kp", then an "h" when IsHorizontal is True, then the rounded angles; Ax and Ay appear only
    ''' when non-zero. For "Coulomb", FR 30, DFR 20 and Asur 0, horizontal with no acceleration:
    ''' "CoulombKph(deg FR= 30, DFR= 20, Asur= 0)".
    ''' </summary>
    Public Function GetKpString(ByRef METHOD As String, ByRef FR As Double, ByRef DFR As Double, ByRef Asur As Double, ByRef Ax As Double, _
                           ByRef Ay As Double, ByRef IsHorizontal As Boolean) As String
        Dim SAx, SAy, SD As String
        Dim TMPStr As String
        Try
            ' SD, SAx and SAy stay Nothing when their condition is false, and concatenating
            ' Nothing adds no text.
            If IsHorizontal Then SD = "h"
            If Ax <> 0 Then SAx = ", Ax= " & Math.Round(Ax, 3) & "g"
            If Ay <> 0 Then SAy = ", Ay= " & Math.Round(Ay, 3) & "g"
            TMPStr = METHOD & "Kp" & SD & "(deg FR= " & Math.Round(FR, 3) & ", DFR= " & Math.Round(DFR, 3) & ", Asur= " & Math.Round(Asur, 3) & SAx & SAy & ")"
            ' Both values are rounded to three decimals before the comparison, so 30.0004 against
            ' 30 does not trigger the warning.
            If Math.Round(Math.Abs(Asur), 3) > Math.Round(FR, 3) Then
                TMPStr &= "(WARNING: SURFACE ANGLE EXCEEDS SOIL FRICTION. EQUATION MAY BE UNCONSERVATIVE)"
            End If
        Catch ex As Exception

        End Try
        GetKpString = TMPStr
    End Function
    ''' <summary>
    ''' Active counterpart of GetKpString, with "Ka" in the label and the same warning rule.
    ''' </summary>
    Public Function GetKaString(ByRef METHOD As String, ByRef FR As Double, ByRef DFR As Double, ByRef Asur As Double, ByRef Ax As Double, _
                           ByRef Ay As Double, ByRef IsHorizontal As Boolean) As String
        Dim SAx, SAy, SD As String
        Dim TMPStr As String
        Try
            If IsHorizontal Then SD = "h"
            If Ax <> 0 Then SAx = ", Ax= " & Math.Round(Ax, 3) & "g"
            If Ay <> 0 Then SAy = ", Ay= " & Math.Round(Ay, 3) & "g"
            TMPStr = METHOD & "Ka" & SD & "(deg FR= " & Math.Round(FR, 3) & ", DFR= " & Math.Round(DFR, 3) & ", Asur= " & Math.Round(Asur, 3) & SAx & SAy & ")"
            If Math.Round(Math.Abs(Asur), 3) > Math.Round(FR, 3) Then
                TMPStr &= "(WARNING: SURFACE ANGLE EXCEEDS SOIL FRICTION. EQUATION MAY BE UNCONSERVATIVE)"
            End If
        Catch ex As Exception

        End Try
        GetKaString = TMPStr
    End Function

    ''' <summary>
    ''' Recomputes the four coefficients of every soil from its angles. Non-clays use FR for both
    ''' peak and constant-volume values; clays use FRpeak and FRcv, which must be filled before the
    ''' call. A failure on one soil is caught inside the loop, and the remaining soils are still
    ''' processed.
    ''' </summary>
    Public Sub ResetSoilsToRankine(ByRef SL() As Soil)
        Dim II As Integer
        Try

            For II = 0 To SL.GetUpperBound(0)
                Try
                    If SL(II).IsClay = False Then
                        SL(II).KaP = Rankine_Ka(SL(II).FR, False)
                        SL(II).KaCV = SL(II).KaP
                    Else
                        SL(II).KaP = Rankine_Ka(SL(II).FRpeak, False)
                        SL(II).KaCV = Rankine_Ka(SL(II).FRcv, False)
                    End If
                    If SL(II).IsClay = False Then
                        SL(II).KpP = Rankine_Kp(SL(II).FR, False)
                        SL(II).KpCV = SL(II).KpP
                    Else
                        SL(II).KpP = Rankine_Kp(SL(II).FRpeak, False)
                        SL(II).KpCV = Rankine_Kp(SL(II).FRcv, False)
                    End If

                Catch ex As Exception

                End Try
            Next II
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Returns a passive coefficient read from the tab-separated file TXTdata\TABBUTEE_Table.TXT
    ''' under ModMain.ParentDirectory. It interpolates in friction angle, in slope ratio B/fr and in
    ''' wall-friction ratio |d/fr|. Angles are degrees unless IsRad is True. Any exception before
    ''' the final assignments leaves the initial result of 1, and fr = 0 also returns 1.
    ''' </summary>
    Public Function Kp_ButteeTable(ByRef Bval As Double, ByRef Dval As Double, ByRef FRval As Double, ByRef IsRad As Boolean, ByRef GetToHorizontalB As Boolean) As Double
        Dim B, d, fr As Double
        B = Bval
        d = Dval
        fr = FRval
        If IsRad Then
            B *= 180 / Math.PI
            d *= 180 / Math.PI
            fr *= 180 / Math.PI
        End If

        'Reads table as provided by GEOGUIDE in page 108
        'SOIL FRICTION
        'fr as a multiple of 5 (25, 30, 35, 40...)
        'Surface angle as a multiple of 10 (0, 10.. 90)
        'Wall friction angle d as defined by d= (dfr/fr) as 0, .2 , .4 ... 1
        Dim MyFilePath, DIR As String
        Dim FN As Integer
        Dim II As Integer
        Dim rangeFr, dFr1 As Double
        Dim PosB, LN1B, LN2B, LN1D, LN2D, IB1, IB2, ID1, ID2 As Integer
        Dim Fr1a, Fr2a As Double
        Dim DFA, DFB, BA, BB As Double
        Dim ARR() As String
        Dim Nn As Integer
        Dim Dial, Kp1, Kp2, FR3b As Double
        Dim Bb1, Bb2 As Double
        Dim DD1, DD2 As Double

        Kp_ButteeTable = 1.0#

        '*********************************************************************
        'SPECIFY DIRECTORY PATH AND OPEN FILE TO READ CAQUOT & KERISEL TABLE
        '*********************************************************************
        Try

            If fr <> 0 Then
                ' The ratio is an absolute value, so wall friction of either sign selects the same
                ' table block.
                dFr1 = Math.Abs(-d / fr)
            Else
                dFr1 = 0
            End If


            FN = 11

            MyFilePath = ModMain.ParentDirectory
            MyFilePath &= "TXTdata\TABBUTEE_Table.TXT"

            Try
                ' Any earlier handle on file number 11 is closed first, since FileOpen fails on a
                ' number that is still open.
                FileClose(FN)
            Catch ex As Exception
            End Try

            ' A trailing tab is appended to each line, so the last column is tab-terminated like
            ' the others when GetString_SkipChar splits the line.
            FileOpen(FN, MyFilePath, OpenMode.Input)
            II = -1
            Do While EOF(FN) = False
                II += 1
                ReDim Preserve ARR(II)
                ARR(II) = LineInput(FN) & (vbTab)
                Smart_DecimalStringReplace(ARR(II), ".") 'CORRECT FOR EURO SETTING
                ' With no wall friction only the first block is needed, so reading stops at line
                ' index 23 and rows 2 to 22 are used.
                If dFr1 = 0 And II = 23 Then
                    LN1B = 2 : LN2B = 22
                    Exit Do
                End If
            Loop
            FileClose(FN)

            '*********************************************************************
            'CHECK IF BETA=0-----------------------------------------
            '*********************************************************************


            If fr = 0.0# Then
                rangeFr = 0.0#
            Else
                ' Slope as a fraction of the friction angle, then clipped to −1..1; B 15 with fr
                ' 30 gives 0.5.
                rangeFr = B / fr
            End If
            'Restrict rangeFr to the -1 to 1 range
            rangeFr = Math.Max(rangeFr, -1.0#)
            rangeFr = Math.Min(rangeFr, 1.0#)

            'FIND DOWN BOUNDS: As multiple of 0.1
            IB1 = CInt(Math.Floor(dFr1 / 0.1))
            ' IB1 above is rounded down to the lower step, so |d/fr| = 0.67
            ' gives IB1 6, DFA 0.6 and DFB 0.7. Both are capped at step 10 (ratio 1), where DFA
            ' equals DFB and only the first block's value is used.
            IB2 = IB1 + 1
            IB1 = Math.Min(IB1, 10)
            IB2 = Math.Min(IB2, 10)

            DFA = 0.1 * IB1
            DFB = 0.1 * IB2

            ' Friction columns are 2 degrees apart. fr 31 gives ID1 15 (30 degrees) and ID2 16 (32
            ' degrees), passed as column positions 17 and 18. The caps keep ID2 at 25, which is 50
            ' degrees.
            ID1 = CInt(Math.Floor(fr / 2))
            ID1 = Math.Min(ID1, 24)

            Fr1a = ID1 * 2

            ID2 = ID1 + 1
            ID2 = Math.Min(ID2, 25)
            Fr2a = ID2 * 2

            '*********************************************************************
            'DIRECTION FOR ACTIVE CASE IS WITH SIGN CHANGED
            '*********************************************************************

            LN1D = LN1B
            ' With no wall friction LN1D equals LN1B, and that skips the second-block pass later.
            LN2D = LN2B
            If dFr1 > 0 Then
                LN1B = 2 + (IB1 * 23)
                LN2B = LN1B + 20

                LN1D = 2 + (IB2 * 23)
                LN2D = LN1D + 20
            End If

            For Nn = LN1B To LN2B - 1

                ' Rows Nn and Nn + 1 bracket the slope ratio, and BA and BB are their ratios. A
                ' ratio of exactly −1 is caught by the first pair.
                BA = -1 + ((Nn - LN1B) * 0.1)
                BB = -1 + ((Nn + 1 - LN1B) * 0.1)

                If rangeFr >= BA And rangeFr <= BB Then
                    DIR = GetString_SkipChar(ARR(Nn), 0, vbTab, vbTab, ID1 + 2, PosB)
                    DD1 = CDbl(DIR)
                    DIR = GetString_SkipChar(ARR(Nn), 0, vbTab, vbTab, ID2 + 2, PosB)
                    DD2 = CDbl(DIR)

                    'Repeat the procedure starting with NN + 1
                    DIR = GetString_SkipChar(ARR(Nn + 1), 0, vbTab, vbTab, ID1 + 2, PosB)
                    Bb1 = CDbl(DIR)
                    DIR = GetString_SkipChar(ARR(Nn + 1), 0, vbTab, vbTab, ID2 + 2, PosB)
                    Bb2 = CDbl(DIR)

                    ' Only the first matching pair is used, so a ratio that falls exactly on a row
                    ' boundary takes the lower pair.
                    Exit For
                End If
            Next Nn

            ' Rounding to one decimal removes the floating-point error from the repeated 0.1 steps
            ' before interpolating.
            BA = Math.Round(BA, 1)
            BB = Math.Round(BB, 1)

            '*********************************************************************

            Dial = Find_VALinBetweenX(fr, Fr1a, DD1, Fr2a, DD2)
            ' Dial and Kp1 interpolate each bracketing row between the two friction columns; Kp2
            ' then interpolates between those rows at the actual slope ratio.
            Kp1 = Find_VALinBetweenX(fr, Fr1a, Bb1, Fr2a, Bb2)
            Kp2 = Find_VALinBetweenX(rangeFr, BA, Dial, BB, Kp1)
            FR3b = Kp2
            '*********************************************************************
            'CHECK WITH SECOND WALL FRICTION RATIO
            '*********************************************************************
            If LN1D <> LN1B Then

                ' Repeats the search in the block for the next wall-friction step, giving FR3b.
                For Nn = LN1D To LN2D - 1

                    BA = -1 + ((Nn - LN1D) * 0.1)
                    BB = -1 + ((Nn + 1 - LN1D) * 0.1)

                    If rangeFr >= BA And rangeFr <= BB Then
                        DIR = GetString_SkipChar(ARR(Nn), 0, vbTab, vbTab, ID1 + 2, PosB)
                        DD1 = CDbl(DIR)
                        DIR = GetString_SkipChar(ARR(Nn), 0, vbTab, vbTab, ID2 + 2, PosB)
                        DD2 = CDbl(DIR)

                        'Repeat the procedure starting with NN + 1
                        DIR = GetString_SkipChar(ARR(Nn + 1), 0, vbTab, vbTab, ID1 + 2, PosB)
                        Bb1 = CDbl(DIR)
                        DIR = GetString_SkipChar(ARR(Nn + 1), 0, vbTab, vbTab, ID2 + 2, PosB)
                        Bb2 = CDbl(DIR)

                        Exit For
                    End If
                Next Nn
                Dial = Find_VALinBetweenX(fr, Fr1a, DD1, Fr2a, DD2)
                Kp1 = Find_VALinBetweenX(fr, Fr1a, Bb1, Fr2a, Bb2)

                BA = Math.Round(BA, 1)
                BB = Math.Round(BB, 1)
                FR3b = Find_VALinBetweenX(rangeFr, BA, Dial, BB, Kp1)

            End If
            DFA = Math.Round(DFA, 1)
            DFB = Math.Round(DFB, 1)
            ' Final interpolation over the wall-friction ratio between the two blocks. With no
            ' wall friction FR3b still equals Kp2, so the result is Kp2.
            If DFA <> DFB Then
                Kp_ButteeTable = Find_VALinBetweenX(dFr1, DFA, Kp2, DFB, FR3b)
            Else
                Kp_ButteeTable = Kp2
            End If

            If GetToHorizontalB Then
                ' cos(d), in degrees, gives the horizontal component.
                Kp_ButteeTable *= Math.Cos(d * Math.PI / 180)
            End If

            If fr = 0.0# Then

                ' A zero friction angle overrides any table value with 1.
                Kp_ButteeTable = 1.0#

            End If

            '*********************************************************************
            '*********************************************************************
        Catch ex As Exception
        End Try
    End Function 'READ ALRAY TABLE 1
    '*********************************************************************
    '*********************************************************************
    Public Function Soil_EST_E_RandolphNSPT(ByRef Nspt As Double, ByRef v As Double, ByRef MyU As Integer) As Double
        ' Estimates a modulus from the blow count as N × 2(1 + v) × 1000 in unit system 2; N 10
        ' with v 0.3 gives 26000. Other systems are scaled by the ratio of S factors, and the
        ' result is rounded to one decimal.
        Dim E0 As Double
        E0 = Nspt * (2 * (1 + v)) * 1000
        ' UnitConvert is indexed from 0 while MyU starts at 1, so UnitConvert(1) is system 2, the
        ' base of these formulas.
        If MyU <> 2 Then
            E0 = E0 * UnitConvert(1).S / UnitConvert(MyU - 1).S
        End If
        Soil_EST_E_RandolphNSPT = Math.Round(E0, 1)
    End Function
    '*********************************************************************
    '*********************************************************************
    Public Function Soil_EST_E_DApollonia1970(ByRef Nspt As Double, ByVal MyU As Integer) As Double
        Dim E0 As Double
        ' N 10 gives (18 + 7.5) × 1000 = 25500 in unit system 2.
        E0 = (18 + 0.75 * Nspt) * 1000
        If MyU <> 2 Then
            E0 = E0 * UnitConvert(1).S / UnitConvert(MyU - 1).S
        End If
        Soil_EST_E_DApollonia1970 = Math.Round(E0, 1)
    End Function
    '*********************************************************************
    '*********************************************************************
    Public Function Soil_EST_E_BowlesSandGravel1(ByRef Nspt As Double, ByVal MyU As Integer) As Double
        Dim E0 As Double
        ' N 10 gives 1.2 × 16 × 1000 = 19200.
        E0 = 1.2 * (Nspt + 6) * 1000
        If MyU <> 2 Then
            E0 = E0 * UnitConvert(1).S / UnitConvert(MyU - 1).S
        End If
        Soil_EST_E_BowlesSandGravel1 = Math.Round(E0, 1)
    End Function
    '*********************************************************************
    '*********************************************************************
    Public Function Soil_EST_E_BowlesSandGravel2(ByRef Nspt As Double, ByVal MyU As Integer) As Double
        Dim E0 As Double
        ' Below 15 blows the formula is 0.6(N + 6) × 1000; from 15 on, 2000 is added. N 14 gives
        ' 12000 and N 15 gives 14600.
        If Nspt < 15 Then
            E0 = 0.6 * (Nspt + 6) * 1000
        Else

            E0 = (0.6 * (Nspt + 6) + 2) * 1000
        End If

        If MyU <> 2 Then
            E0 = E0 * UnitConvert(1).S / UnitConvert(MyU - 1).S
        End If
        Soil_EST_E_BowlesSandGravel2 = Math.Round(E0, 1)
    End Function
    '*********************************************************************
    '*********************************************************************
    Public Function Soil_EST_E_BowlesSiltySand(ByRef Nspt As Double, ByVal MyU As Integer) As Double
        Dim E0 As Double
        ' N 10 gives 0.3 × 16 × 1000 = 4800.
        E0 = 0.3 * (Nspt + 6) * 1000
        If MyU <> 2 Then E0 = E0 * UnitConvert(1).S / UnitConvert(MyU - 1).S
        Soil_EST_E_BowlesSiltySand = Math.Round(E0, 1)

    End Function
    '*********************************************************************
    '*********************************************************************
    Public Function Soil_EST_E_25NSPT(ByRef Nspt As Double, ByRef MyU As Integer) As Double
        Dim E0 As Double
        ' N 10 gives 25000.
        E0 = Nspt * 2.5 * 1000
        If MyU <> 2 Then
            E0 = E0 * UnitConvert(1).S / UnitConvert(MyU - 1).S
        End If
        Soil_EST_E_25NSPT = Math.Round(E0, 1)

    End Function
    Public Function Soil_EST_E_qC(ByRef qC As Double, ByRef v As Double, ByRef MyU As Integer) As Double
        Dim E0 As Double
        ' 5.5 × qC × 1000, returned without the rounding the other estimates apply.
        E0 = 5.5 * qC * 1000
        If MyU <> 2 Then E0 = E0 * UnitConvert(1).S / UnitConvert(MyU - 1).S

        Return E0
    End Function

    Public Function Soil_EST_DR_Sand_Nspt(ByRef N As Double) As Double
        Dim kN As Double
        kN = 1000
        Dim DRpct As Double
        ' A cubic in N, divided by 1000 and capped at 100; N 10 gives 30769.2 / 1000 = 30.77.
        DRpct = 0.1748 * N ^ 3 - 39.801 * N ^ 2 + 3213.8 * N + 2436.5
        Soil_EST_DR_Sand_Nspt = Math.Min(DRpct / kN, 100)
    End Function
    Public Function Soil_EST_DR_Sand_Qc_Jamiolkowski1988(ByRef qC As Double, ByRef SVE As Double, ByRef MyU As Integer) As Double
        'SOURCE GEOGUIDE DESIGN MANUAL
        Dim DR As Double
        Dim Pa As Double
        ' Reference pressure in unit system 2, scaled like a stress for other systems.
        Pa = 98.07
        Try
            If MyU <> 2 Then Pa = Pa * UnitConvert(1).S / UnitConvert(MyU - 1).S
            ' qC 10000 and SVE 100 in system-2 units give log10(10000 / 99.03) ≈ 2.004 and DR ≈
            ' 68.3. The result is then clamped to 0..100 and rounded to two decimals.
            DR = 68 * ((Math.Log10(qC / Math.Sqrt(Pa * SVE))) - 1)

        Catch ex As Exception
            DR = 0
        End Try
        DR = Math.Max(DR, 0)
        DR = Math.Min(DR, 100)
        Soil_EST_DR_Sand_Qc_Jamiolkowski1988 = Math.Round(DR, 2)

    End Function
    '*********************************************************************
    '*********************************************************************
    Public Function Soil_EST_Su_Nspt(ByRef N As Double, ByRef MyU As Double) As Double
        Dim Kpa, MinV As Double
        ' Constants for unit system 1. For MyU above 1, the system-2 constants are converted with
        ' the c factors; MyU is a Double here.
        Kpa = 2116
        MinV = 200
        If MyU > 1 Then
            MinV = 10
            Kpa = 101.3
            MinV = MinV * UnitConvert(1).c / UnitConvert(MyU - 1).c
            Kpa = Kpa * UnitConvert(1).c / UnitConvert(MyU - 1).c
        End If

        ' 0.06 × N × Kpa with a floor at MinV; N 10 in unit system 1 gives 1269.6.
        Soil_EST_Su_Nspt = Math.Max(0.06 * N * Kpa, MinV)

    End Function
    '*********************************************************************
    '*********************************************************************
    Public Function Soil_EST_Su_qCNK(ByRef SVT As Double, ByRef Nk As Double, ByRef qC As Double) As Double
        ' Nk = 2+0.45I_P 'CLAY PLASTICITY INDEX
        Try
            ' (qC − SVT) / Nk; for example, qC 2000, SVT 200 and Nk 15 give 120. A zero Nk in
            ' Double arithmetic yields an infinite or NaN value, not an exception.
            Soil_EST_Su_qCNK = (qC - SVT) / Nk
        Catch ex As Exception
            Soil_EST_Su_qCNK = 0
        End Try

    End Function
    '*********************************************************************
    '*********************************************************************
    Public Function Soil_EST_Su_PI_OCR(ByRef OCR As Double, ByRef SVE As Double, ByRef PIindex As Double, ByRef RATIO As Double) As Double
        'SOURCE GEOGUIDE DESIGN MANUAL
        Dim Su As Double
        Try
            ' RATIO is also returned through ByRef. PI 20 and OCR 1 give 0.184, so SVE 100 gives
            ' Su 18.4. OCR 2 multiplies the ratio by 2^0.8 ≈ 1.74, to about 0.320.
            RATIO = (0.11 + 0.0037 * PIindex) * (OCR ^ 0.8)
            Su = RATIO * SVE
        Catch ex As Exception
            Su = 0
            RATIO = 0
        End Try
        Soil_EST_Su_PI_OCR = Math.Max(Su, 0)
    End Function
    '*********************************************************************
    '*********************************************************************
    Public Function Soil_EST_FR_Sand_Nspt(ByRef N As Double) As Double
        Dim kN, A1 As Double
        kN = 1000000
        ' A quartic in N divided by 10^6 gives degrees; N 10 gives about 29.94.
        A1 = -0.336 * N ^ 4 + 60.427 * N ^ 3 - 5064 * N ^ 2 + 438724 * N + 26000000
        Soil_EST_FR_Sand_Nspt = A1 / kN
    End Function
    '*********************************************************************
    '*********************************************************************
    Public Function Soil_EST_GT_Nspt(ByRef Nspt As Double, ByVal [Type] As Integer, ByRef MyU As Double) As Double
        '0 glacial, 1 Sand 'Sandy',  2 peats 'peat free'
        Dim gMax, gMin, A1 As Double
        Dim Dec As Integer

        Dec = 0
        ' Types 0 and 1 scale by N / 30; type 2 uses the estimated relative density as a fraction.
        If [Type] <> 2 Then
            A1 = Nspt / 30
        Else
            A1 = Soil_EST_DR_Sand_Nspt(Nspt) / 100
        End If
        If MyU >= 2 Then
            ' Systems 2 and above keep one decimal; unit system 1 rounds to whole numbers.
            Dec = 1

            Select Case [Type]
                Case Is = 0 'GLACIAL
                    gMax = 22
                    gMin = 18
                    A1 = Math.Min(A1, 1.1)
                Case Is = 1 'SANDY
                    gMax = 22
                    gMin = 18
                    A1 = Math.Min(A1, 1)
                Case Is = 2 'PEATS PEAT FREE
                    gMax = 24
                    gMin = 17
                    A1 = Math.Min(A1, 1)
            End Select

            gMax = gMax * UnitConvert(1).g / UnitConvert(MyU - 1).g
            gMin = gMin * UnitConvert(1).g / UnitConvert(MyU - 1).g
        End If

        If MyU = 1 Then

            Select Case [Type]
                Case Is = 0 'GLACIAL
                    gMax = 130
                    gMin = 105
                    A1 = Math.Min(A1, 1.1)
                Case Is = 1 'SANDY
                    gMax = 140
                    gMin = 100
                    A1 = Math.Min(A1, 1)
                Case Is = 2 'PEATS PEAT FREE
                    gMax = 140
                    gMin = 105
                    A1 = Math.Min(A1, 1)
            End Select
        End If
        ' Interpolates between gMin and gMax. Type 0 with N 15 in unit system 1 gives 0.5 × 25 +
        ' 105 = 117.5, which Math.Round (round half to even) makes 118. MyU values matching
        ' neither branch leave both limits at 0.
        Soil_EST_GT_Nspt = Math.Round(A1 * (gMax - gMin) + gMin, Dec)

    End Function
    ''' <summary>
    ''' Normalised blow count N × (nEFF / 60) × (PA / sve)^0.58. The reference PA is returned
    ''' through the ByRef argument. N 20 with nEFF 60 and sve equal to PA gives 20.
    ''' </summary>
    Public Function Soil_EST_N60_LiaoWhitman(ByRef Nspt As Double, ByRef sve As Double, ByRef nEFF As Double, ByRef MyU As Integer, ByRef PA As Double) As Double
        'SOURCE GEOGUIDE DESIGN MANUAL
        Dim PA0, Cii As Double
        PA0 = 98
        Cii = 1.0
        If MyU <> 2 Then Cii = UnitConvert(1).S / UnitConvert(MyU - 1).S
        PA = PA0 * Cii
        Try
            Soil_EST_N60_LiaoWhitman = Nspt * (nEFF / 60) * (PA / sve) ^ 0.58
        Catch ex As Exception
            Soil_EST_N60_LiaoWhitman = 0
        End Try
    End Function
    ''' <summary>
    ''' Uses the same expression and reference pressure as Soil_EST_N60_LiaoWhitman.
    ''' </summary>
    Public Function Soil_EST_N60_Jamiolkowski(ByRef Nspt As Double, ByRef sve As Double, ByRef nEFF As Double, ByRef MyU As Integer, ByRef PA As Double) As Double
        'SOURCE GEOGUIDE DESIGN MANUAL
        Dim PA0, Cii As Double
        PA0 = 98
        Cii = 1.0
        If MyU <> 2 Then Cii = UnitConvert(1).S / UnitConvert(MyU - 1).S
        PA = PA0 * Cii
        Try
            Soil_EST_N60_Jamiolkowski = Nspt * (nEFF / 60) * (PA / sve) ^ 0.58
        Catch ex As Exception
            Soil_EST_N60_Jamiolkowski = 0
        End Try
    End Function
    ''' <summary>
    ''' Bond 14 × PPL × (6 − PPL), floored at 0: PPL 2 gives 112, the peak is 126 at PPL 3, and from
    ''' PPL 6 on the result is 0. PL is first converted into system 2's fc units. The result is
    ''' converted to MyU and rounded to its rS decimals; a caught exception leaves RES at 0.
    ''' </summary>
    Public Function Soil_EST_BondPL_FHWA2003(ByRef PL As Double, ByVal MyU As Integer) As Double
        Dim PPL As Double 'PREBORED PRESSUREMETER LIMIT PRESSURE IN TSF
        Dim RES As Double
        Try
            PPL = PL
            If MyU <> 2 Then PPL = PPL * UnitConvert(MyU - 1).fc / UnitConvert(1).fc
            RES = 14 * PPL * (6 - PPL)
            RES = Math.Max(RES, 0)
            If MyU > 2 Then
                RES *= UnitConvert(1).S / UnitConvert(MyU - 1).S
                ' System 5 gets an extra factor of 0.0001; system 1 gets × 1000 and ÷ 144 after
                ' the S scaling.
                If MyU = 5 Then RES *= 0.0001
            ElseIf MyU = 1 Then
                RES *= UnitConvert(1).S / UnitConvert(MyU - 1).S
                RES *= 1000.0#
                RES *= (1 / 144)
            End If
        Catch ex As Exception

        End Try
        Soil_EST_BondPL_FHWA2003 = Math.Round(RES, UnitConvert(MyU - 1).rS)
    End Function
    ''' <summary>
    ''' Bond from limit pressure for seven curves. Curves 1 to 4 rise along a parabola to a plateau
    ''' of 0.04 × GraphNumber, reached at PPL = 1 + 0.5 × GraphNumber. Curves 5 and 6 take the lower
    ''' of two straight lines, and curve 7 is a single line. Any other number leaves RES at 0. The
    ''' result is multiplied by 1000 and converted to MyU.
    ''' </summary>
    Public Function Soil_EST_BondPL_FranceProject62(ByRef PL As Double, ByVal MyU As Integer, ByVal GraphNumber As Integer) As Double

        Dim PPL As Double 'PREBORED PRESSUREMETER LIMIT PRESSURE IN TSF
        Dim RES, Xmin, Xmax, N As Double
        Dim NN As Integer
        NN = GraphNumber
        Try
            PPL = PL
            If MyU <> 2 Then PPL = PPL * UnitConvert(MyU - 1).fc / UnitConvert(1).fc
            If GraphNumber >= 1 And GraphNumber <= 4 Then
                'Limit= 40 tsf for quartz , 20 tsf for calcareous or argullaceous or weathered rocks
                N = GraphNumber * 0.04
                Dim I2 As Double
                I2 = 1 + 0.5 * GraphNumber
                If PPL / I2 < 1 Then
                    ' Curve 2 has N 0.08 and I2 2: PPL 1 gives 0.08 × 0.5 × 1.5 = 0.06, and PPL 2
                    ' or more gives 0.08.
                    RES = N * (PPL / I2) * (2 - PPL / I2)
                Else
                    RES = N
                End If
            ElseIf GraphNumber = 5 Then
                'note: Xmin and Xmax in Kg per sqcm
                PPL = Math.Max(0.2, PPL)

                'GRAPH 6: clay
                Xmin = (PPL - 0.2) / 9
                Xmax = (PPL + 3.3) / 32
                ' PPL 3 gives min(2.8 / 9, 6.3 / 32) = min(0.311, 0.197) = 0.197.
                RES = Math.Min(Xmin, Xmax)

            ElseIf GraphNumber = 6 Then
                PPL = Math.Max(1.0, PPL)
                'GRAPH 7: sand, GRAVEL
                Xmin = (PPL + 0.4) / 9
                ' PPL is floored at 1 first; at PPL 1, min(1.4 / 9, 5 / 32) = min(0.156, 0.156)
                ' gives 0.156.
                Xmax = (PPL + 4) / 32
                RES = Math.Min(Xmin, Xmax)
            ElseIf GraphNumber = 7 Then
                'GRAPH 8: COHESIONLESS BLOCKY SOIL
                RES = Math.Max((PPL + 0.4) / 10, 0)
            End If

            ' Systems 1 and 2 are scaled by 1000. Systems above 2 are then converted with the PR
            ' factors; system 1 gets × 0.001 and then the fc ratio × 1000.
            RES *= 1000
            If MyU > 2 Then
                RES *= UnitConvert(1).PR / UnitConvert(MyU - 1).PR 'CONVERT MPa to kN/m2
            ElseIf MyU = 1 Then
                RES *= 0.001
                RES *= UnitConvert(1).fc / UnitConvert(MyU - 1).fc * 1000
            End If
        Catch ex As Exception

        End Try

        Return (Math.Round(RES, UnitConvert(MyU - 1).rS))


    End Function

    ''' <summary>
    ''' Bond from limit pressure using eight curves chosen by GraphNumber; any other number leaves
    ''' RES at 0. Curve 1 with PPL 2 gives 0.25, which is 250 after the × 1000 scaling in unit
    ''' system 2.
    ''' </summary>
    Public Function Soil_EST_BondPL_Bustamante(ByRef PL As Double, ByVal MyU As Integer, ByVal GraphNumber As Integer) As Double
        'Bustamante (1993) Pressuremeter Based Method:
        Dim PPL As Double 'PREBORED PRESSUREMETER LIMIT PRESSURE IN TSF
        Dim RES As Double
        Dim CurveNumber As Integer
        CurveNumber = GraphNumber
        'Graph numbers has to match the graph number of DeepPAL calculations.
        Try
            PPL = PL
            If MyU <> 2 Then PPL = PPL * UnitConvert(MyU - 1).fc / UnitConvert(1).fc

            Select Case GraphNumber
                Case Is = 1
                    RES = 0.1 * PPL + 0.05
                Case Is = 2
                    RES = 0.1 * PPL
                Case Is = 3
                    RES = (-0.014617 * (PPL ^ 4)) + (0.094583 * (PPL ^ 3)) - (0.223903 * (PPL ^ 2)) + (0.319505 * PPL) + 0.000231
                Case Is = 4
                    RES = (-0.0025 * (PPL ^ 4)) + (0.021574 * (PPL ^ 3)) - (0.068403 * (PPL ^ 2)) + (0.149239 * PPL) - 0.00001
                Case Is = 5
                    RES = 0.0821 * PPL + 0.1179
                Case Is = 6
                    RES = 0.0471 * PPL + 0.1029
                Case Is = 7
                    RES = 0.119 * PPL + 0.081
                Case Is = 8
                    RES = 0.0974 * PPL + 0.0626
            End Select

            'cite: ASCE GSP No. 44, "Schmertmann Suggestions", 1994.
            'cite: from Schmertmann and Hayes (1997), "Review of Shaft Capacity Correlations to PMTs", PMT International '97, Columbus, Ohio.

            RES *= 1000
            If MyU > 2 Then
                RES *= UnitConvert(1).PR / UnitConvert(MyU - 1).PR 'CONVERT MPa to kN/m2
            ElseIf MyU = 1 Then
                RES *= 0.001
                RES *= UnitConvert(1).fc / UnitConvert(MyU - 1).fc * 1000
            End If
        Catch ex As Exception

        End Try

        Return (Math.Round(RES, UnitConvert(MyU - 1).rS))

    End Function

    ''' <summary>
    ''' Six quadratic curves, each with PPL first capped at the curve's maximum. Curve 1 stops
    ''' rising at PPL 3.6 with 0.6405. Curve numbers outside 1..6 give 0.
    ''' </summary>
    Public Function Soil_EST_BondPL_Xp_P_94_240(ByRef PL As Double, ByVal MyU As Integer, ByVal GraphNumber As Integer) As Double
        'Bustamante (1993) Pressuremeter Based Method:
        Dim PPL As Double 'PREBORED PRESSUREMETER LIMIT PRESSURE IN TSF
        Dim RES As Double
        Dim CurveNumber As Integer
        CurveNumber = GraphNumber
        'Graph numbers has to match the graph number of DeepPAL calculations.
        Try
            PPL = PL
            If MyU <> 2 Then PPL = PPL * UnitConvert(MyU - 1).fc / UnitConvert(1).fc

            Select Case GraphNumber
                Case Is = 1
                    PPL = Math.Min(PPL, 3.6)
                    RES = -0.0168 * (PPL ^ 2) + 0.2384 * PPL

                Case Is = 2
                    PPL = Math.Min(PPL, 5)
                    RES = -0.0032 * (PPL ^ 2) + 0.1127 * PPL

                Case Is = 3
                    PPL = Math.Min(PPL, 4)
                    RES = -0.0134 * (PPL ^ 2) + 0.108 * PPL

                Case Is = 4
                    PPL = Math.Min(PPL, 3)
                    RES = -0.016 * (PPL ^ 2) + 0.0915 * PPL

                Case Is = 5
                    PPL = Math.Min(PPL, 3)
                    RES = -0.0082 * (PPL ^ 2) + 0.0598 * PPL

                Case Is = 6
                    PPL = Math.Min(PPL, 4)
                    RES = -0.0029 * (PPL ^ 2) + 0.0267 * PPL

            End Select

            'cite: ASCE GSP No. 44, "Schmertmann Suggestions", 1994.
            'cite: from Schmertmann and Hayes (1997), "Review of Shaft Capacity Correlations to PMTs", PMT International '97, Columbus, Ohio.

            RES *= 1000
            If MyU > 2 Then
                RES *= UnitConvert(1).PR / UnitConvert(MyU - 1).PR 'CONVERT MPa to kN/m2
            ElseIf MyU = 1 Then
                RES *= 0.001
                RES *= UnitConvert(1).fc / UnitConvert(MyU - 1).fc * 1000
            End If
        Catch ex As Exception

        End Try

        Return (Math.Round(RES, UnitConvert(MyU - 1).rS))

    End Function

    ''' <summary>
    ''' Builds a statistics table for SL(1) through the last soil and passes it to DrawTableGR;
    ''' SL(0) is skipped. Rows 0 and 1 hold two-line headings, and soil II goes in row II + 1.
    ''' </summary>
    Public Sub Print_SoilStatTable(ByRef SL() As Soil, ByRef g As System.Drawing.Graphics, ByRef MyXo As Integer, ByRef MyYo As Integer,
                                   ByVal MyFontTitle As Font, ByVal MyFontCells As Font)
        Dim ARR(,) As String
        Dim II As Integer
        Dim numRows, NC As Integer
        Dim dia As String
        Dim TMPfont As System.Drawing.Font
        '''''''''''''
        numRows = SL.GetUpperBound(0)

        ReDim ARR(9, numRows + 2)
        ReDim ARR(9, numRows + 1)

        ARR(0, 0) = "Soil"
        ARR(1, 0) = "Used" 'SOIL PARAMETERS INCLUDED IN VARIATION
        ARR(2, 0) = "Stat"
        ARR(3, 0) = "STD"
        ARR(4, 0) = "STD"
        ARR(5, 0) = "STD"
        ARR(6, 0) = "STD"
        ARR(7, 0) = "STD"
        ARR(8, 0) = "STD"
        ARR(9, 0) = "STD"

        ARR(0, 1) = "Type"
        ARR(1, 1) = "Vary"
        ARR(2, 1) = "Type"
        ARR(3, 1) = "Fr" 'SOIL INTERNAL FRICTION IN DEGREES
        ARR(4, 1) = "c'"
        ARR(5, 1) = "Su"
        ARR(6, 1) = "E" 'SOIL MODULUS OF ELASITCITY
        ARR(7, 1) = "K"
        ARR(8, 1) = "EXP" 'EXPONENT M FROM DUNCAN & CHANG EQUATION
        ARR(9, 1) = "Rur" 'ELASTIC REUNLOAD MODULUS Eur

        For II = 1 To numRows
            NC = II + 1
            ' An empty name is shown as a space.
            If Not SL(II).Name = "" Then ARR(0, NC) = SL(II).Name Else ARR(0, NC) = " "

            If SL(II).UseInVariation Then ARR(1, NC) = "Yes" Else ARR(1, NC) = "No"
            If SL(II).Use_Percentages Then ARR(2, NC) = "%" Else ARR(2, NC) = "VAL."

            If SL(II).UseInVariation Then

                ' Each cell reads "spread, lower+upper"; the standard settings print as "5, -5+5".
                ARR(3, NC) = Math.Round(SL(II).STD_Fr, 2) & ", " & Math.Round(SL(II).LIMmD_Fr, 2) & "+" & Math.Round(SL(II).LIMmU_Fr, 2)
                ARR(4, NC) = Math.Round(SL(II).STD_c, 2) & ", " & Math.Round(SL(II).LIMmD_c, 2) & "+" & Math.Round(SL(II).LIMmU_c, 2)
                ARR(5, NC) = Math.Round(SL(II).STD_Su, 2) & ", " & Math.Round(SL(II).LIMmD_Su, 2) & "+" & Math.Round(SL(II).LIMmU_Su, 2)
                ARR(6, NC) = Math.Round(SL(II).STD_E, 2) & ", " & Math.Round(SL(II).LIMmD_E, 2) & "+" & Math.Round(SL(II).LIMmU_E, 2)
                ARR(7, NC) = Math.Round(SL(II).STD_K, 2) & ", " & Math.Round(SL(II).LIMmD_K, 2) & "+" & Math.Round(SL(II).LIMmU_K, 2)
                ARR(8, NC) = Math.Round(SL(II).STD_mE, 2) & ", " & Math.Round(SL(II).LIMmD_mE, 2) & "+" & Math.Round(SL(II).LIMmU_mE, 2)
                ARR(9, NC) = Math.Round(SL(II).STD_Rur, 2) & ", " & Math.Round(SL(II).LIMmD_Rur, 2) & "+" & Math.Round(SL(II).LIMmU_Rur, 2)
            Else
                ARR(3, NC) = "N/A"
                ARR(4, NC) = "N/A"
                ARR(5, NC) = "N/A"
                ARR(6, NC) = "N/A"
                ARR(7, NC) = "N/A"
                ARR(8, NC) = "N/A"
                ARR(9, NC) = "N/A"
            End If

        Next II
        dia = "Table: Statistical Parameters for Soils"
        ' NC is left at the last row index from the loop, numRows + 1, and is passed as the
        ' table's row count.
        DrawTableGR(g, True, 0, NC, 1, MyXo, MyYo, ARR, True, dia, 8, 700, MyFontTitle, MyFontCells, False)

        Dim b1 As New SolidBrush(Color.Black)
        TMPfont = New System.Drawing.Font("Arial", 10, FontStyle.Regular)
        dia = "Notation: STD= Standard Deviation, - min Factor x STD + max factor x STD"
        ' The notation line is placed 20 units per row below MyYo, past the heading rows and the
        ' soil rows.
        g.DrawString(dia, TMPfont, b1, MyXo, MyYo + ((numRows + 3) * 20))

    End Sub
    ''' <summary>
    ''' Multiplies every dimensioned field by the matching factor of U: strengths by c, unit weights
    ''' by g, lengths by L, stresses and moduli by S, spring moduli by S / L, bonds by PR and the
    ''' limit pressure by fc. Angles, ratios and exponents are left as they are. ResetSoils calls it
    ''' with a converter from the base set to the project's system.
    ''' </summary>
    Public Sub ModifyUnits_Soil(ByRef S As Soil, ByVal U As UnitConversion, ByVal DoRound As Boolean)
        S.c *= U.c
        S.Su *= U.c
        S.gd *= U.g
        S.gt *= U.g
        S.Kx *= U.L
        S.Kz *= U.L
        S.Pa *= U.S
        S.E *= U.S
        S.Eoed *= U.S
        S.Eu *= U.S
        S.Eur *= U.S
        S.Pref *= U.S
        S.f *= (U.S / U.L)
        S.Kwu *= (U.S / U.L)
        S.kur *= (U.S / U.L)
        S.Ks_Nails *= (U.S / U.L)
        S.Bond *= U.PR
        S.BondNails *= U.PR
        S.qC *= U.S
        S.qS *= U.S
        S.SVeff *= U.S
        S.SVtot *= U.S
        S.PL *= U.fc

        If DoRound Then
            S.c = Math.Round(S.c, U.rc)
            S.Su = Math.Round(S.Su, U.rc)
            S.gd = Math.Round(S.gd, U.rg)
            S.gt = Math.Round(S.gt, U.rg)
            ' Values at or below 0.1 keep full precision, so small entries such as 0.001 are not
            ' cut by the rD decimals.
            If S.Kx > 0.1 Then S.Kx = Math.Round(S.Kx, U.rD)
            If S.Kz > 0.1 Then S.Kz = Math.Round(S.Kz, U.rD)
            S.Pa = Math.Round(S.Pa, U.rS)
            S.Pref = Math.Round(S.Pref, U.rS)
            S.E = Math.Round(S.E, U.rS)
            S.Eu = Math.Round(S.Eu, U.rS)
            S.Eur = Math.Round(S.Eur, U.rS)
            ' When DoRound is set, the spring moduli keep two decimals in every system.
            S.f = Math.Round(S.f, 2) 'THIS MUST BE DONE IN rS FOR ACCURACY
            S.Ks_Nails = Math.Round(S.Ks_Nails, 2)
            S.Kwu = Math.Round(S.Kwu, 2)
            S.kur = Math.Round(S.kur, 2)
            S.Bond = Math.Round(S.Bond, U.rfc)
            S.BondNails = Math.Round(S.BondNails, U.rfc)
            S.PL = Math.Round(S.PL, U.rfc)
        End If
    End Sub
    ''' <summary>
    ''' Fills X1 and Y1 with one of nine fixed 51-point curves chosen by DR. Select Case compares
    ''' exact Double values, so DR must equal one of 0.2, 0.3 … 1.0 exactly. A computed 0.1 × 3
    ''' (0.30000000000000004) matches nothing, and X1 and Y1 are then left as passed in before the
    ''' scaling loops run.
    ''' </summary>
    Public Sub SetBaldiDRgraphs(ByRef DR As Double, ByRef X1() As Double, ByRef Y1() As Double, ByRef MyU As Integer)
        Dim U As UnitConversion
        Dim I As Integer
        Select Case DR
            Case Is = 0.2
                ReDim Y1(50)
                ReDim X1(50)

                ' In every case the Y values run from 50 to 550 in steps of 10.
                Y1(0) = 50
                Y1(1) = 60
                Y1(2) = 70
                Y1(3) = 80
                Y1(4) = 90
                Y1(5) = 100
                Y1(6) = 110
                Y1(7) = 120
                Y1(8) = 130
                Y1(9) = 140
                Y1(10) = 150
                Y1(11) = 160
                Y1(12) = 170
                Y1(13) = 180
                Y1(14) = 190
                Y1(15) = 200
                Y1(16) = 210
                Y1(17) = 220
                Y1(18) = 230
                Y1(19) = 240
                Y1(20) = 250
                Y1(21) = 260
                Y1(22) = 270
                Y1(23) = 280
                Y1(24) = 290
                Y1(25) = 300
                Y1(26) = 310
                Y1(27) = 320
                Y1(28) = 330
                Y1(29) = 340
                Y1(30) = 350
                Y1(31) = 360
                Y1(32) = 370
                Y1(33) = 380
                Y1(34) = 390
                Y1(35) = 400
                Y1(36) = 410
                Y1(37) = 420
                Y1(38) = 430
                Y1(39) = 440
                Y1(40) = 450
                Y1(41) = 460
                Y1(42) = 470
                Y1(43) = 480
                Y1(44) = 490
                Y1(45) = 500
                Y1(46) = 510
                Y1(47) = 520
                Y1(48) = 530
                Y1(49) = 540
                Y1(50) = 550

                X1(0) = 3.699
                X1(1) = 3.939
                X1(2) = 4.153
                X1(3) = 4.349
                X1(4) = 4.528
                X1(5) = 4.696
                X1(6) = 4.852
                X1(7) = 5.0
                X1(8) = 5.139
                X1(9) = 5.272
                X1(10) = 5.399
                X1(11) = 5.52
                X1(12) = 5.636
                X1(13) = 5.748
                X1(14) = 5.856
                X1(15) = 5.96
                X1(16) = 6.061
                X1(17) = 6.159
                X1(18) = 6.254
                X1(19) = 6.346
                X1(20) = 6.436
                X1(21) = 6.524
                X1(22) = 6.609
                X1(23) = 6.692
                X1(24) = 6.773
                X1(25) = 6.853
                X1(26) = 6.931
                X1(27) = 7.007
                X1(28) = 7.081
                X1(29) = 7.154
                X1(30) = 7.226
                X1(31) = 7.297
                X1(32) = 7.366
                X1(33) = 7.434
                X1(34) = 7.5
                X1(35) = 7.566
                X1(36) = 7.63
                X1(37) = 7.694
                X1(38) = 7.757
                X1(39) = 7.818
                X1(40) = 7.879
                X1(41) = 7.939
                X1(42) = 7.998
                X1(43) = 8.056
                X1(44) = 8.113
                X1(45) = 8.17
                X1(46) = 8.226
                X1(47) = 8.281
                X1(48) = 8.335
                X1(49) = 8.389
                X1(50) = 8.442

            Case Is = 0.3
                ReDim Y1(50)
                ReDim X1(50)

                Y1(0) = 50
                Y1(1) = 60
                Y1(2) = 70
                Y1(3) = 80
                Y1(4) = 90
                Y1(5) = 100
                Y1(6) = 110
                Y1(7) = 120
                Y1(8) = 130
                Y1(9) = 140
                Y1(10) = 150
                Y1(11) = 160
                Y1(12) = 170
                Y1(13) = 180
                Y1(14) = 190
                Y1(15) = 200
                Y1(16) = 210
                Y1(17) = 220
                Y1(18) = 230
                Y1(19) = 240
                Y1(20) = 250
                Y1(21) = 260
                Y1(22) = 270
                Y1(23) = 280
                Y1(24) = 290
                Y1(25) = 300
                Y1(26) = 310
                Y1(27) = 320
                Y1(28) = 330
                Y1(29) = 340
                Y1(30) = 350
                Y1(31) = 360
                Y1(32) = 370
                Y1(33) = 380
                Y1(34) = 390
                Y1(35) = 400
                Y1(36) = 410
                Y1(37) = 420
                Y1(38) = 430
                Y1(39) = 440
                Y1(40) = 450
                Y1(41) = 460
                Y1(42) = 470
                Y1(43) = 480
                Y1(44) = 490
                Y1(45) = 500
                Y1(46) = 510
                Y1(47) = 520
                Y1(48) = 530
                Y1(49) = 540
                Y1(50) = 550

                X1(0) = 4.371
                X1(1) = 4.695
                X1(2) = 4.989
                X1(3) = 5.258
                X1(4) = 5.508
                X1(5) = 5.741
                X1(6) = 5.96
                X1(7) = 6.167
                X1(8) = 6.365
                X1(9) = 6.553
                X1(10) = 6.733
                X1(11) = 6.906
                X1(12) = 7.073
                X1(13) = 7.234
                X1(14) = 7.39
                X1(15) = 7.54
                X1(16) = 7.686
                X1(17) = 7.828
                X1(18) = 7.966
                X1(19) = 8.101
                X1(20) = 8.232
                X1(21) = 8.36
                X1(22) = 8.485
                X1(23) = 8.607
                X1(24) = 8.727
                X1(25) = 8.844
                X1(26) = 8.959
                X1(27) = 9.072
                X1(28) = 9.182
                X1(29) = 9.291
                X1(30) = 9.397
                X1(31) = 9.502
                X1(32) = 9.605
                X1(33) = 9.706
                X1(34) = 9.806
                X1(35) = 9.904
                X1(36) = 10.001
                X1(37) = 10.096
                X1(38) = 10.19
                X1(39) = 10.282
                X1(40) = 10.374
                X1(41) = 10.464
                X1(42) = 10.553
                X1(43) = 10.64
                X1(44) = 10.727
                X1(45) = 10.813
                X1(46) = 10.897
                X1(47) = 10.981
                X1(48) = 11.063
                X1(49) = 11.145
                X1(50) = 11.226

            Case Is = 0.4
                ReDim X1(50)
                ReDim Y1(50)

                Y1(0) = 50
                Y1(1) = 60
                Y1(2) = 70
                Y1(3) = 80
                Y1(4) = 90
                Y1(5) = 100
                Y1(6) = 110
                Y1(7) = 120
                Y1(8) = 130
                Y1(9) = 140
                Y1(10) = 150
                Y1(11) = 160
                Y1(12) = 170
                Y1(13) = 180
                Y1(14) = 190
                Y1(15) = 200
                Y1(16) = 210
                Y1(17) = 220
                Y1(18) = 230
                Y1(19) = 240
                Y1(20) = 250
                Y1(21) = 260
                Y1(22) = 270
                Y1(23) = 280
                Y1(24) = 290
                Y1(25) = 300
                Y1(26) = 310
                Y1(27) = 320
                Y1(28) = 330
                Y1(29) = 340
                Y1(30) = 350
                Y1(31) = 360
                Y1(32) = 370
                Y1(33) = 380
                Y1(34) = 390
                Y1(35) = 400
                Y1(36) = 410
                Y1(37) = 420
                Y1(38) = 430
                Y1(39) = 440
                Y1(40) = 450
                Y1(41) = 460
                Y1(42) = 470
                Y1(43) = 480
                Y1(44) = 490
                Y1(45) = 500
                Y1(46) = 510
                Y1(47) = 520
                Y1(48) = 530
                Y1(49) = 540
                Y1(50) = 550

                X1(0) = 5.804
                X1(1) = 6.244
                X1(2) = 6.642
                X1(3) = 7.007
                X1(4) = 7.345
                X1(5) = 7.662
                X1(6) = 7.96
                X1(7) = 8.243
                X1(8) = 8.511
                X1(9) = 8.768
                X1(10) = 9.013
                X1(11) = 9.249
                X1(12) = 9.477
                X1(13) = 9.696
                X1(14) = 9.909
                X1(15) = 10.114
                X1(16) = 10.314
                X1(17) = 10.508
                X1(18) = 10.697
                X1(19) = 10.881
                X1(20) = 11.06
                X1(21) = 11.235
                X1(22) = 11.406
                X1(23) = 11.574
                X1(24) = 11.738
                X1(25) = 11.898
                X1(26) = 12.055
                X1(27) = 12.21
                X1(28) = 12.361
                X1(29) = 12.51
                X1(30) = 12.656
                X1(31) = 12.8
                X1(32) = 12.941
                X1(33) = 13.08
                X1(34) = 13.217
                X1(35) = 13.351
                X1(36) = 13.484
                X1(37) = 13.615
                X1(38) = 13.744
                X1(39) = 13.871
                X1(40) = 13.997
                X1(41) = 14.12
                X1(42) = 14.243
                X1(43) = 14.363
                X1(44) = 14.482
                X1(45) = 14.6
                X1(46) = 14.716
                X1(47) = 14.831
                X1(48) = 14.945
                X1(49) = 15.057
                X1(50) = 15.168

            Case Is = 0.5
                ReDim X1(50)
                ReDim Y1(50)

                Y1(0) = 50
                Y1(1) = 60
                Y1(2) = 70
                Y1(3) = 80
                Y1(4) = 90
                Y1(5) = 100
                Y1(6) = 110
                Y1(7) = 120
                Y1(8) = 130
                Y1(9) = 140
                Y1(10) = 150
                Y1(11) = 160
                Y1(12) = 170
                Y1(13) = 180
                Y1(14) = 190
                Y1(15) = 200
                Y1(16) = 210
                Y1(17) = 220
                Y1(18) = 230
                Y1(19) = 240
                Y1(20) = 250
                Y1(21) = 260
                Y1(22) = 270
                Y1(23) = 280
                Y1(24) = 290
                Y1(25) = 300
                Y1(26) = 310
                Y1(27) = 320
                Y1(28) = 330
                Y1(29) = 340
                Y1(30) = 350
                Y1(31) = 360
                Y1(32) = 370
                Y1(33) = 380
                Y1(34) = 390
                Y1(35) = 400
                Y1(36) = 410
                Y1(37) = 420
                Y1(38) = 430
                Y1(39) = 440
                Y1(40) = 450
                Y1(41) = 460
                Y1(42) = 470
                Y1(43) = 480
                Y1(44) = 490
                Y1(45) = 500
                Y1(46) = 510
                Y1(47) = 520
                Y1(48) = 530
                Y1(49) = 540
                Y1(50) = 550

                X1(0) = 7.55
                X1(1) = 8.112
                X1(2) = 8.62
                X1(3) = 9.086
                X1(4) = 9.518
                X1(5) = 9.921
                X1(6) = 10.301
                X1(7) = 10.66
                X1(8) = 11.002
                X1(9) = 11.328
                X1(10) = 11.64
                X1(11) = 11.94
                X1(12) = 12.229
                X1(13) = 12.507
                X1(14) = 12.777
                X1(15) = 13.038
                X1(16) = 13.291
                X1(17) = 13.537
                X1(18) = 13.776
                X1(19) = 14.009
                X1(20) = 14.236
                X1(21) = 14.458
                X1(22) = 14.674
                X1(23) = 14.886
                X1(24) = 15.094
                X1(25) = 15.297
                X1(26) = 15.496
                X1(27) = 15.691
                X1(28) = 15.882
                X1(29) = 16.07
                X1(30) = 16.255
                X1(31) = 16.436
                X1(32) = 16.615
                X1(33) = 16.79
                X1(34) = 16.963
                X1(35) = 17.133
                X1(36) = 17.301
                X1(37) = 17.466
                X1(38) = 17.628
                X1(39) = 17.789
                X1(40) = 17.947
                X1(41) = 18.103
                X1(42) = 18.257
                X1(43) = 18.409
                X1(44) = 18.56
                X1(45) = 18.708
                X1(46) = 18.854
                X1(47) = 18.999
                X1(48) = 19.142
                X1(49) = 19.284
                X1(50) = 19.424

            Case Is = 0.6
                ReDim X1(50)
                ReDim Y1(50)

                Y1(0) = 50
                Y1(1) = 60
                Y1(2) = 70
                Y1(3) = 80
                Y1(4) = 90
                Y1(5) = 100
                Y1(6) = 110
                Y1(7) = 120
                Y1(8) = 130
                Y1(9) = 140
                Y1(10) = 150
                Y1(11) = 160
                Y1(12) = 170
                Y1(13) = 180
                Y1(14) = 190
                Y1(15) = 200
                Y1(16) = 210
                Y1(17) = 220
                Y1(18) = 230
                Y1(19) = 240
                Y1(20) = 250
                Y1(21) = 260
                Y1(22) = 270
                Y1(23) = 280
                Y1(24) = 290
                Y1(25) = 300
                Y1(26) = 310
                Y1(27) = 320
                Y1(28) = 330
                Y1(29) = 340
                Y1(30) = 350
                Y1(31) = 360
                Y1(32) = 370
                Y1(33) = 380
                Y1(34) = 390
                Y1(35) = 400
                Y1(36) = 410
                Y1(37) = 420
                Y1(38) = 430
                Y1(39) = 440
                Y1(40) = 450
                Y1(41) = 460
                Y1(42) = 470
                Y1(43) = 480
                Y1(44) = 490
                Y1(45) = 500
                Y1(46) = 510
                Y1(47) = 520
                Y1(48) = 530
                Y1(49) = 540
                Y1(50) = 550

                X1(0) = 9.515
                X1(1) = 10.277
                X1(2) = 10.969
                X1(3) = 11.605
                X1(4) = 12.197
                X1(5) = 12.753
                X1(6) = 13.277
                X1(7) = 13.774
                X1(8) = 14.247
                X1(9) = 14.701
                X1(10) = 15.135
                X1(11) = 15.554
                X1(12) = 15.957
                X1(13) = 16.347
                X1(14) = 16.725
                X1(15) = 17.092
                X1(16) = 17.448
                X1(17) = 17.794
                X1(18) = 18.131
                X1(19) = 18.46
                X1(20) = 18.781
                X1(21) = 19.095
                X1(22) = 19.402
                X1(23) = 19.702
                X1(24) = 19.997
                X1(25) = 20.285
                X1(26) = 20.568
                X1(27) = 20.846
                X1(28) = 21.119
                X1(29) = 21.387
                X1(30) = 21.65
                X1(31) = 21.91
                X1(32) = 22.165
                X1(33) = 22.416
                X1(34) = 22.663
                X1(35) = 22.907
                X1(36) = 23.147
                X1(37) = 23.384
                X1(38) = 23.618
                X1(39) = 23.848
                X1(40) = 24.076
                X1(41) = 24.3
                X1(42) = 24.522
                X1(43) = 24.741
                X1(44) = 24.958
                X1(45) = 25.172
                X1(46) = 25.383
                X1(47) = 25.592
                X1(48) = 25.799
                X1(49) = 26.004
                X1(50) = 26.206

            Case Is = 0.7
                ReDim X1(50)
                ReDim Y1(50)

                Y1(0) = 50
                Y1(1) = 60
                Y1(2) = 70
                Y1(3) = 80
                Y1(4) = 90
                Y1(5) = 100
                Y1(6) = 110
                Y1(7) = 120
                Y1(8) = 130
                Y1(9) = 140
                Y1(10) = 150
                Y1(11) = 160
                Y1(12) = 170
                Y1(13) = 180
                Y1(14) = 190
                Y1(15) = 200
                Y1(16) = 210
                Y1(17) = 220
                Y1(18) = 230
                Y1(19) = 240
                Y1(20) = 250
                Y1(21) = 260
                Y1(22) = 270
                Y1(23) = 280
                Y1(24) = 290
                Y1(25) = 300
                Y1(26) = 310
                Y1(27) = 320
                Y1(28) = 330
                Y1(29) = 340
                Y1(30) = 350
                Y1(31) = 360
                Y1(32) = 370
                Y1(33) = 380
                Y1(34) = 390
                Y1(35) = 400
                Y1(36) = 410
                Y1(37) = 420
                Y1(38) = 430
                Y1(39) = 440
                Y1(40) = 450
                Y1(41) = 460
                Y1(42) = 470
                Y1(43) = 480
                Y1(44) = 490
                Y1(45) = 500
                Y1(46) = 510
                Y1(47) = 520
                Y1(48) = 530
                Y1(49) = 540
                Y1(50) = 550

                X1(0) = 12.195
                X1(1) = 13.221
                X1(2) = 14.156
                X1(3) = 15.018
                X1(4) = 15.823
                X1(5) = 16.579
                X1(6) = 17.294
                X1(7) = 17.974
                X1(8) = 18.623
                X1(9) = 19.245
                X1(10) = 19.842
                X1(11) = 20.418
                X1(12) = 20.974
                X1(13) = 21.512
                X1(14) = 22.033
                X1(15) = 22.54
                X1(16) = 23.033
                X1(17) = 23.512
                X1(18) = 23.98
                X1(19) = 24.436
                X1(20) = 24.882
                X1(21) = 25.319
                X1(22) = 25.746
                X1(23) = 26.164
                X1(24) = 26.574
                X1(25) = 26.976
                X1(26) = 27.371
                X1(27) = 27.759
                X1(28) = 28.14
                X1(29) = 28.514
                X1(30) = 28.883
                X1(31) = 29.246
                X1(32) = 29.603
                X1(33) = 29.955
                X1(34) = 30.302
                X1(35) = 30.644
                X1(36) = 30.981
                X1(37) = 31.313
                X1(38) = 31.641
                X1(39) = 31.965
                X1(40) = 32.285
                X1(41) = 32.601
                X1(42) = 32.913
                X1(43) = 33.222
                X1(44) = 33.527
                X1(45) = 33.828
                X1(46) = 34.126
                X1(47) = 34.421
                X1(48) = 34.713
                X1(49) = 35.002
                X1(50) = 35.288

            Case Is = 0.8
                ReDim X1(50)
                ReDim Y1(50)

                Y1(0) = 50
                Y1(1) = 60
                Y1(2) = 70
                Y1(3) = 80
                Y1(4) = 90
                Y1(5) = 100
                Y1(6) = 110
                Y1(7) = 120
                Y1(8) = 130
                Y1(9) = 140
                Y1(10) = 150
                Y1(11) = 160
                Y1(12) = 170
                Y1(13) = 180
                Y1(14) = 190
                Y1(15) = 200
                Y1(16) = 210
                Y1(17) = 220
                Y1(18) = 230
                Y1(19) = 240
                Y1(20) = 250
                Y1(21) = 260
                Y1(22) = 270
                Y1(23) = 280
                Y1(24) = 290
                Y1(25) = 300
                Y1(26) = 310
                Y1(27) = 320
                Y1(28) = 330
                Y1(29) = 340
                Y1(30) = 350
                Y1(31) = 360
                Y1(32) = 370
                Y1(33) = 380
                Y1(34) = 390
                Y1(35) = 400
                Y1(36) = 410
                Y1(37) = 420
                Y1(38) = 430
                Y1(39) = 440
                Y1(40) = 450
                Y1(41) = 460
                Y1(42) = 470
                Y1(43) = 480
                Y1(44) = 490
                Y1(45) = 500
                Y1(46) = 510
                Y1(47) = 520
                Y1(48) = 530
                Y1(49) = 540
                Y1(50) = 550

                X1(0) = 15.273
                X1(1) = 16.636
                X1(2) = 17.882
                X1(3) = 19.038
                X1(4) = 20.118
                X1(5) = 21.137
                X1(6) = 22.103
                X1(7) = 23.023
                X1(8) = 23.903
                X1(9) = 24.748
                X1(10) = 25.562
                X1(11) = 26.347
                X1(12) = 27.107
                X1(13) = 27.843
                X1(14) = 28.558
                X1(15) = 29.253
                X1(16) = 29.93
                X1(17) = 30.589
                X1(18) = 31.234
                X1(19) = 31.863
                X1(20) = 32.479
                X1(21) = 33.081
                X1(22) = 33.672
                X1(23) = 34.251
                X1(24) = 34.819
                X1(25) = 35.377
                X1(26) = 35.925
                X1(27) = 36.463
                X1(28) = 36.993
                X1(29) = 37.515
                X1(30) = 38.028
                X1(31) = 38.533
                X1(32) = 39.032
                X1(33) = 39.523
                X1(34) = 40.007
                X1(35) = 40.485
                X1(36) = 40.956
                X1(37) = 41.421
                X1(38) = 41.881
                X1(39) = 42.334
                X1(40) = 42.783
                X1(41) = 43.226
                X1(42) = 43.664
                X1(43) = 44.097
                X1(44) = 44.525
                X1(45) = 44.949
                X1(46) = 45.368
                X1(47) = 45.783
                X1(48) = 46.194
                X1(49) = 46.6
                X1(50) = 47.003

            Case Is = 0.9
                ReDim X1(50)
                ReDim Y1(50)

                Y1(0) = 50
                Y1(1) = 60
                Y1(2) = 70
                Y1(3) = 80
                Y1(4) = 90
                Y1(5) = 100
                Y1(6) = 110
                Y1(7) = 120
                Y1(8) = 130
                Y1(9) = 140
                Y1(10) = 150
                Y1(11) = 160
                Y1(12) = 170
                Y1(13) = 180
                Y1(14) = 190
                Y1(15) = 200
                Y1(16) = 210
                Y1(17) = 220
                Y1(18) = 230
                Y1(19) = 240
                Y1(20) = 250
                Y1(21) = 260
                Y1(22) = 270
                Y1(23) = 280
                Y1(24) = 290
                Y1(25) = 300
                Y1(26) = 310
                Y1(27) = 320
                Y1(28) = 330
                Y1(29) = 340
                Y1(30) = 350
                Y1(31) = 360
                Y1(32) = 370
                Y1(33) = 380
                Y1(34) = 390
                Y1(35) = 400
                Y1(36) = 410
                Y1(37) = 420
                Y1(38) = 430
                Y1(39) = 440
                Y1(40) = 450
                Y1(41) = 460
                Y1(42) = 470
                Y1(43) = 480
                Y1(44) = 490
                Y1(45) = 500
                Y1(46) = 510
                Y1(47) = 520
                Y1(48) = 530
                Y1(49) = 540
                Y1(50) = 550

                X1(0) = 20.44
                X1(1) = 22.255
                X1(2) = 23.914
                X1(3) = 25.452
                X1(4) = 26.89
                X1(5) = 28.245
                X1(6) = 29.529
                X1(7) = 30.753
                X1(8) = 31.923
                X1(9) = 33.046
                X1(10) = 34.127
                X1(11) = 35.171
                X1(12) = 36.18
                X1(13) = 37.158
                X1(14) = 38.107
                X1(15) = 39.03
                X1(16) = 39.929
                X1(17) = 40.805
                X1(18) = 41.66
                X1(19) = 42.496
                X1(20) = 43.313
                X1(21) = 44.113
                X1(22) = 44.896
                X1(23) = 45.665
                X1(24) = 46.419
                X1(25) = 47.159
                X1(26) = 47.886
                X1(27) = 48.6
                X1(28) = 49.303
                X1(29) = 49.995
                X1(30) = 50.676
                X1(31) = 51.346
                X1(32) = 52.007
                X1(33) = 52.658
                X1(34) = 53.3
                X1(35) = 53.933
                X1(36) = 54.558
                X1(37) = 55.175
                X1(38) = 55.784
                X1(39) = 56.386
                X1(40) = 56.98
                X1(41) = 57.568
                X1(42) = 58.148
                X1(43) = 58.722
                X1(44) = 59.29
                X1(45) = 59.852
                X1(46) = 60.407
                X1(47) = 60.957
                X1(48) = 61.501
                X1(49) = 62.04
                X1(50) = 62.573

            Case Is = 1.0
                ReDim X1(50)
                ReDim Y1(50)

                Y1(0) = 50
                Y1(1) = 60
                Y1(2) = 70
                Y1(3) = 80
                Y1(4) = 90
                Y1(5) = 100
                Y1(6) = 110
                Y1(7) = 120
                Y1(8) = 130
                Y1(9) = 140
                Y1(10) = 150
                Y1(11) = 160
                Y1(12) = 170
                Y1(13) = 180
                Y1(14) = 190
                Y1(15) = 200
                Y1(16) = 210
                Y1(17) = 220
                Y1(18) = 230
                Y1(19) = 240
                Y1(20) = 250
                Y1(21) = 260
                Y1(22) = 270
                Y1(23) = 280
                Y1(24) = 290
                Y1(25) = 300
                Y1(26) = 310
                Y1(27) = 320
                Y1(28) = 330
                Y1(29) = 340
                Y1(30) = 350
                Y1(31) = 360
                Y1(32) = 370
                Y1(33) = 380
                Y1(34) = 390
                Y1(35) = 400
                Y1(36) = 410
                Y1(37) = 420
                Y1(38) = 430
                Y1(39) = 440
                Y1(40) = 450
                Y1(41) = 460
                Y1(42) = 470
                Y1(43) = 480
                Y1(44) = 490
                Y1(45) = 500
                Y1(46) = 510
                Y1(47) = 520
                Y1(48) = 530
                Y1(49) = 540
                Y1(50) = 550

                X1(0) = 27.203
                X1(1) = 29.622
                X1(2) = 31.834
                X1(3) = 33.883
                X1(4) = 35.8
                X1(5) = 37.606
                X1(6) = 39.319
                X1(7) = 40.95
                X1(8) = 42.51
                X1(9) = 44.008
                X1(10) = 45.449
                X1(11) = 46.841
                X1(12) = 48.186
                X1(13) = 49.491
                X1(14) = 50.757
                X1(15) = 51.988
                X1(16) = 53.186
                X1(17) = 54.355
                X1(18) = 55.496
                X1(19) = 56.61
                X1(20) = 57.7
                X1(21) = 58.767
                X1(22) = 59.813
                X1(23) = 60.837
                X1(24) = 61.843
                X1(25) = 62.83
                X1(26) = 63.8
                X1(27) = 64.754
                X1(28) = 65.691
                X1(29) = 66.614
                X1(30) = 67.522
                X1(31) = 68.417
                X1(32) = 69.298
                X1(33) = 70.167
                X1(34) = 71.024
                X1(35) = 71.869
                X1(36) = 72.703
                X1(37) = 73.526
                X1(38) = 74.339
                X1(39) = 75.142
                X1(40) = 75.935
                X1(41) = 76.718
                X1(42) = 77.493
                X1(43) = 78.259
                X1(44) = 79.017
                X1(45) = 79.766
                X1(46) = 80.507
                X1(47) = 81.241
                X1(48) = 81.967
                X1(49) = 82.686
                X1(50) = 83.398

        End Select
        ' After selection, X values are multiplied by 1000; because X1 and Y1 have the same size,
        ' one index serves both.
        For I = 0 To X1.GetUpperBound(0)
            X1(I) *= 1000
        Next I
        If MyU <> 2 Then
            ' For systems other than 2, both axes are scaled by the S factor of a converter from
            ' system 2 to MyU, with Y1 scaled in the same loop as X1.
            U = DetermineUnitConvertor(UnitConvert(1), UnitConvert(MyU - 1))
            For I = 0 To X1.GetUpperBound(0)
                X1(I) *= U.S
                Y1(I) *= U.S
            Next I
        End If

    End Sub 'SET BALDI GRAPHS
    ''' <summary>
    ''' Limit pressure from the blow count: sand and gravel divide N by 20 and clay by 15, while
    ''' peat and any other type return 0. N 30 in sand gives 1.5 in system 2, before the fc
    ''' conversion.
    ''' </summary>
    Public Function EstimatePLfromSPT(ByRef Nspt As Double, ByRef MyU As Integer, ByVal SoilType As Integer) As Double
        Dim P1, UC As Double
        Select Case SoilType
            Case Is = 1 'SAND
                P1 = Nspt / 20
            Case Is = 2 'CLAY
                P1 = Nspt / 15
            Case Is = 3 'GRAVEL
                P1 = Nspt / 20
            Case Is = 4 'PEAT
        End Select
        UC = 1
        If MyU <> 2 Then
            UC = UnitConvert(1).fc / UnitConvert(MyU - 1).fc
            P1 *= UC
        End If
        Return P1
    End Function

    Public Sub UsedSoilsInAllDesignSections(ByRef DS() As DesignSection, ByRef B() As Boring, ByRef Iused() As Integer)
        'Performs a scan for all soils used in all design sections.
        'Soil indexes are returned in Iused, without duplicates and without unassigned (-1) entries.
        Dim I3, I4 As Integer

        Dim I2 As Integer

        I3 = DS.GetUpperBound(0)

        I4 = DS.GetUpperBound(0)
        ' Each design section appends its layers to Iused; the list keeps growing across sections
        ' and is cleaned up only afterwards.
        For I2 = 0 To I4
            UsedSoils(DS(I2), B, Iused)
        Next I2

        'Eliminate sequenced numbers
        I4 = Array_removeDuplicates(Iused)
        ' The loop runs backwards so that removing an entry does not shift entries not yet
        ' visited.
        For I2 = Iused.GetUpperBound(0) To 0 Step -1

            If Iused(I2) = -1 Then Array_RemoveItem(Iused, I2)
        Next I2

    End Sub
    ''' <summary>
    ''' Appends the soil indexes of one design section, unordered, to Iused, growing it with ReDim
    ''' Preserve. Layers come from the assigned boring, skipping layer index 0, unless custom line
    ''' mode is on and LayerLines exists; then every layer line's Index is used. A Nothing Iused
    ''' starts a new array at index 0.
    ''' </summary>
    Public Sub UsedSoils(ByRef DS As DesignSection, ByRef B() As Boring, ByRef Iused() As Integer)
        Dim NL As Integer
        Dim II As Integer
        Dim SL As Integer
        If Iused Is Nothing Then
            SL = -1
        Else
            SL = Iused.GetUpperBound(0)
        End If

        'Iused() AT RETURN, CONTAINS the soil types NOT ORDERED that are used in the design section
        If DS.UseCustomLineMode = False Or DS.LayerLines Is Nothing Then
            'USE Borings to obtain number of layers
            NL = B(DS.BoringIndex).Layers.GetUpperBound(0)
            'Add the new NL number of layers
            ReDim Preserve Iused(SL + NL)
            ' With three entries already (SL 2) and a boring whose layer upper bound is 4, Iused
            ' grows to upper bound 6, and positions 3 to 6 receive Layers(1) to Layers(4).
            For II = 1 To NL
                Iused(SL + II) = B(DS.BoringIndex).Layers(II)
            Next II

        Else

            NL = DS.LayerLines.GetUpperBound(0)
            'Add the new NL number of layers
            ReDim Preserve Iused(SL + NL + 1)
            ' Layer lines start at index 0, so NL + 1 entries are appended, one more slot than in
            ' the boring branch.
            For II = 0 To NL
                Iused(SL + II + 1) = DS.LayerLines(II).Index
            Next II

        End If


    End Sub

    ''' <summary>
    ''' Pairs a soil with where and when it was sampled, saved as one record. The constructor copies
    ''' Soils(1), so Soils must already hold at least two entries, for example after ResetSoils.
    ''' </summary>
    Public Class DataBaseSoil
        Public City As String
        Public Country As String
        Public State As String
        Public Zip As String
        Public MyDate As String
        Public Coordinate As Dpoint

        Public SampleDepth As Double

        Public UnitSystem As Integer
        Public MySoil As Soil
        Public Sub New()
            City = "New city"
            Country = "New country"
            State = " "
            ' Zip is a String, so the number is stored as "1".
            Zip = 1
            Coordinate.X = 0
            Coordinate.Y = 0
            SampleDepth = 1
            MyDate = Today.ToString
            ' Assigning a structure copies it, so later edits to MySoil do not affect Soils(1).
            MySoil = Soils(1)
        End Sub

        ''' <summary>
        ''' Writes a location line, with fields separated by D and ended by CRLF, followed by the
        ''' soil in SoilToString's format. MyVER arrives as text and is converted to a number for
        ''' SoilToString.
        ''' </summary>
        Public Function ToString(ByRef MyVER As String, ByRef D As String) As String
            Dim Str As String
            Str = ""

            Str &= City & D &
                Country & D &
                State & D &
                Zip & D &
                Coordinate.X & D &
                Coordinate.Y & D &
                SampleDepth & D &
                MyDate & D &
                UnitSystem & vbCrLf
            ' The soil lines use the same version tests as any other soil record, so the reader
            ' must be given the same version value.
            SoilToString(Str, MySoil, D, MyVER)

            Return Str
        End Function

    End Class
End Module
