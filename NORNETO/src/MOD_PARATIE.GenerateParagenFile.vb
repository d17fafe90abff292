' Builds, as one text string, the complete command script that the wall-analysis engine reads for
' one design section, covering a left wall and, optionally, a right wall. It first does pre-passes
' that change shared data: equivalent borings in custom-line mode, water pressures and support
' design per stage, and driving sides. It then appends global sections in a fixed order: settings,
' walls, surfaces, soil layers, Ka/Kp parameters, materials, beams, supports, nodes, surcharges
' and strips. A final loop writes one "step ... ENDSTEP" block per stage. The arrays filled early
' (support lists, per-layer parameters, wall-section indexes) are what the stage loop reads, so
' the early calls must stay ahead of it. Module-level flags such as OptionIgnoreParatieCommentsB
' decide which comment lines are emitted.
Option Strict Off
Option Explicit On
Partial Module MOD_PARATIE

    ''' <summary>
    ''' Returns the script by appending every piece to the function name itself, so text order in
    ''' the result equals call order below. MyW(0) is the left wall and MyW(1), when present, the
    ''' right wall; ST holds the left-wall stages and DS.StagesR the right-wall stages. Several
    ''' ByRef inputs are changed as side effects: stage flags and soil-code settings in DS, MyB's
    ''' top elevation in custom-line mode, and every soil's SpringType. UseIB, LoadWindexB, qBase,
    ''' xBase, ZItop, ZIbot, PIbot and ImpactF are indexed by stage number.
    ''' </summary>
    Public Function Generate_PARAGEN_FILE_NEW _
    (ByRef MyW() As Wall, _
     ByRef ST() As Stage, _
     ByRef SP() As Support, _
       ByVal GWT As GroundWater, _
       ByVal MyI As ProjectInformation, _
       ByVal MyB As boring, _
     ByVal UseZeroStage As Boolean, _
     ByRef MySoils() As Soil, _
     ByVal SoilCodeIndex1 As Integer, _
     ByRef DS As DesignSection,
     ByRef UseIB() As Boolean,
     ByRef LoadWindexB() As Integer,
     ByRef ZItop() As Double,
     ByRef ZIbot() As Double,
     ByRef PIbot() As Double,
     ByRef MC() As StructuralMaterial, _
     ByRef MST() As StructuralMaterial, _
    ByRef MREB() As StructuralMaterial, _
     ByRef MUSER() As StructuralMaterial,
     ByRef DS_index As Integer,
     ByRef qBase() As Double,
     ByRef xBase() As Double,
     ByRef ImpactF() As Double,
    ByRef OptionIgnoreComments As Boolean,
    ByRef UseCustomLineMode As Boolean
    ) As String

        ' MyUseBoringR becomes True only when custom-line mode, a right wall and layer lines all
        ' exist; it then makes the right wall use its own equivalent boring MyBoringR and its own
        ' layer indexes everywhere below.
        Dim MyUseCustomLineMode, MyUseCustomLineModeR, MyUseBoringR As Boolean
        Dim MyBoringR As boring
        Dim MySoil_LayerIndex As Integer
        Dim MySoil_LayerIndexesL(), MySoil_LayerIndexesR() As Integer
        Dim TempCode_DS As General_SoilCode
        ' S is sized to a single case so that S(0) can be written at the multiple-codes check
        ' before Return_TempUserCode has filled TempCode_DS for any stage.
        ReDim TempCode_DS.S(0)
        Dim WIDTH, MW1s As Double
        Dim WMAT, SMAT As String
        Dim TempS As String
        Dim WD_LEV10 As Double
        Dim DCheckB1, DCheckB2 As Boolean
        Dim DriveSide, DriveSideR As Integer
        Dim HasDominantCut As Boolean
        Dim Xminr As Double
        Dim USEBUILDSURFACE, USEBUILDSURFACER As Boolean
        Dim UseSoilCode As Boolean
        Dim SoilCase As SoilCodeCase
        Dim Sbu As Integer
        Dim L As Double

        'DRIVING SIDES AND SURFACE ANGLES PER STAGE
        Dim Drive5L(), Drive6L(), Drive5R(), Drive6R() As Boolean
        Dim DriveAngleL(), DriveAngle2L(), DriveAngleR(), DriveAngle2R() As Double
        Dim DriveStageL(), DriveStageR() As Integer

        'Ka Kp PARAMETERS FOR LEFT WALL
        Dim UseLayerL() As Boolean, UseLayerStageL(,) As Boolean
        Dim ParL1(), ParL2(), ParL3(), ParL5(), ParL6() As Double
        Dim ParL1a(,), ParL1b(,), ParL2a(,), ParL2b(,), ParL3a(,), ParL3b(,) As Double
        Dim ParL4a(,), ParL4b(,), ParL4c(,), ParL4d(,) As Double
        Dim NoteL1(,), NoteL2(,), NoteL3(,), NoteL4(,), NoteL5(,), NoteL6(,), NoteL7(,) As String
        Dim KOLineL1(,), KOLineL2(,) As Double
        Dim FlagL1(,), FlagL2(,) As Boolean
        Dim ModL1(,), ModL2(,), ModL3(,), ModL4(,), ModL5(,), ModL6(,), ModL7(,), ModL8(,) As Double
        Dim ModVL1(), ModVL2(), ModVL3(), ModVL4() As Double
        Dim ExtVL1(), ExtVL2() As Double
        Dim ExtL1(,), ExtL2(,), ExtL3(,), ExtL4(,) As Double

        'Ka Kp PARAMETERS FOR RIGHT WALL
        Dim UseLayerR() As Boolean, UseLayerStageR(,) As Boolean
        Dim ParR1(), ParR2(), ParR3(), ParR5(), ParR6() As Double
        Dim ParR1a(,), ParR1b(,), ParR2a(,), ParR2b(,), ParR3a(,), ParR3b(,) As Double
        Dim ParR4a(,), ParR4b(,), ParR4c(,), ParR4d(,) As Double
        Dim NoteR1(,), NoteR2(,), NoteR3(,), NoteR4(,), NoteR5(,), NoteR6(,), NoteR7(,) As String
        Dim KOLineR1(,), KOLineR2(,) As Double
        Dim FlagR1(,), FlagR2(,) As Boolean
        Dim ModR1(,), ModR2(,), ModR3(,), ModR4(,), ModR5(,), ModR6(,), ModR7(,), ModR8(,) As Double
        Dim ModVR1(), ModVR2(), ModVR3(), ModVR4() As Double
        Dim ExtVR1(), ExtVR2() As Double
        Dim ExtR1(,), ExtR2(,), ExtR3(,), ExtR4(,) As Double

        Dim MySoil_Left(), MySoil_Right() As Integer
        Dim MAT_1(), MAT_2(), MAT_3(), MAT_4() As String
        Dim SSTR1 As String
        ' Stays "L" unless a separate right-wall boring is built. In that case right-wall
        ' soil-change and layer-change commands use the "R" layer set written by the second
        ' PAR_ADD_LAYERS call.
        Dim MySR As String = "L" 'prefix for soils commands

        ' Whether multiple strength codes apply is read from stage 0 only and is assumed for the
        ' whole section.
        Dim UseMultCodes As Boolean = DS.Stages(0).UseMultipleCodes
        If UseMultCodes Then TempCode_DS.S(0).F_LPfavor = 1.0#
        ' The header lines start with "*", so the engine sees them as comments; they are written
        ' even when comments are suppressed.
        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "**" & vbCrLf
        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* PARATIE ANALYSIS FOR DESIGN SECTION:" & DS.Name & vbCrLf
        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* file name: " & MyProjectFilename & vbCrLf
        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* Time: " & Now.ToString & vbCrLf
        ' Only one thrust-mode line is written. When automatic mode is off and ThrustUserMode is
        ' neither 0 nor 1, no line is written.
        If ThrustModeAuto Then
            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* Automatic thrust mode used: Program automatically selects Ka Kp equation based on settings and defined friction angles" & vbCrLf
        ElseIf ThrustUserMode = 0 Then
            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* Manual thrust mode: User defined Ka and Kp equations with approximate update of initial Ka and Kp values is soils dialog." & vbCrLf
        ElseIf ThrustUserMode = 1 Then
            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* Fully manual thrust mode, Ka and Kp used directly from soils dialog (Thrust tab)" & vbCrLf
        End If

        'IF CUSTOM LINE MODE WE CREATE AN EQUIVALENT BORING FOR POINT ON LINE AT WALL
        If UseCustomLineMode Then
            ' Both custom-line flags are set before the LayerLines check. A section with no layer
            ' lines therefore still counts as custom-line mode later, for example when uphill
            ' strips are skipped.
            MyUseCustomLineMode = True
            MyUseCustomLineModeR = True
            ' With no layer lines the jump skips both equivalent-boring blocks. MyB stays as
            ' passed in, and MyUseBoringR stays False.
            If DS.LayerLines Is Nothing Then GoTo SKIPEQUIVALENTBORINGS
            ' Replaces MyB with a boring derived from the layer lines at the left wall's X. Its
            ' top elevation EL(1) is then reset from the top surface over the left-wall stages.
            DS.LayerLines(0).GenerateEquivalentBoringAtX(0, MyW(0).X, DS, MyB, MySoils)
            MyB.EL(1) = PAR_GetTopSurfaceEL(DS.Stages, MyB.EL(1))
        End If
        If UseCustomLineMode And DS.UseRightWall Then
            MyUseBoringR = True
            ' The right wall gets its own boring at DS.MyWall(1).X, with the top taken from the
            ' right-wall stages. This requires LayerLines to exist, which the jump above
            ' guarantees.
            DS.LayerLines(0).GenerateEquivalentBoringAtX(0, DS.MyWall(1).X, DS, MyBoringR, MySoils)
            MyBoringR.EL(1) = PAR_GetTopSurfaceEL(DS.StagesR, MyBoringR.EL(1))
            MySR = "R"
        End If
SKIPEQUIVALENTBORINGS:

        Dim I, J, K, ii, JJ As Integer
        Dim MyS As String = "L" 'prefix for soils commands
        Dim WSTR As String     'temporary strings for holding commands generated by subroutines
        Dim SSTR As String      'temporary strings for holding commands generated by subroutines
        Dim Delta, ey1 As Double

        ' Any failure in this pre-pass is swallowed, and generation continues with whatever
        ' pressures and support designs were already stored.
        Try
            If Not MyUseBoringR Then Sbu = DS.Supports.GetUpperBound(0)
            ' For non-conventional runs, water pressures and support designs are recomputed for
            ' every stage before any command is written. Later steps read these stored results.
            If Not DS.Stages(0).UseConventional Then
                For I = 0 To DS.Stages.GetUpperBound(0)
                    ' Loads stage I's strength-code factors into TempCode_DS. Every later
                    ' per-stage use of TempCode_DS first repeats this call so the factors match
                    ' that stage.
                    Return_TempUserCode(I, DS, SoilCodeIndex1, TempCode_DS)
                    Try 'APPROACH FOR CHECKING IF CONVENTIONAL RESULTS
                        DS.Stages(I).FlowNetIsCalculated = False
                        ' Single wall: only the left wall's pressures are computed, from the
                        ' shared groundwater data GWT.
                        If Not DS.UseRightWall Then Calculate_WaterPressures(I, MyW(0), ST(I), GWT, MyB, MyI, MySoils, UserSoilCodes(0), DS, UseCustomLineMode)
                        If DS.UseRightWall Then
                            DS.StagesR(I).FlowNetIsCalculated = False
                            ' Water mode 3 computes both walls in one two-wall calculation. The
                            ' right stage then copies the left stage's FlowNetIsCalculated result
                            ' so both report the same state.
                            If GWT.Mode(I) = 3 Then
                                Calculate_WaterPressures_2WALLS(I, MyW, DS.Stages(I), DS.StagesR(I), DS.Water(0), DS.Water(1), MyB, _
                                MySoil_LayerIndex, MyI, MySoils, UserSoilCodes(0), DS, UseCustomLineMode)
                                DS.StagesR(I).FlowNetIsCalculated = DS.Stages(I).FlowNetIsCalculated
                            ElseIf GWT.Mode(I) <> 3 Then
                                ' In other water modes each wall is computed on its own: the left
                                ' wall with GWT, the right wall with DS.Water(1).
                                Calculate_WaterPressures(I, MyW(0), ST(I), GWT, MyB, MyI, MySoils, UserSoilCodes(0), DS, UseCustomLineMode)
                                Calculate_WaterPressures(I, DS.MyWall(1), DS.StagesR(I), DS.Water(1), MyB, MyI, MySoils, UserSoilCodes(0), DS, UseCustomLineMode)
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        TempS = ""
                        ' Update_SupportDesign returns its explanation text in TempS. The text is
                        ' appended only when comments are wanted and the text is not empty.
                        Update_SupportDesign(I, DS.Supports, DS.MyWall(0), MyB, DS.ProjectInfo.UnitSystem, MySoils, TempCode_DS, DS, DS_index, UseCustomLineMode, False, TempS, "   ")
                        If Not OptionIgnoreComments And TempS <> "" Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf & TempS
                        TempS = ""
                    Catch ex As Exception
                    End Try
                Next
            End If
        Catch ex As Exception
        End Try
        'END OF APPROACH TO RECALCULATE CONVENTIONALS

        Delta = MyW(0).L / MyW(0).Nd
        Dim Z As Double = 1.0#
        Dim HC As Double = 1000.0#
        Dim USE_EQK_M4 As Boolean = False
        Dim UseEQParatie As Boolean = False
        Dim EqkU4BB As Boolean = False
        Dim TEMPCODE As String = "    "
        Dim MIN_bu As Integer = 0
        ' MAX_bu is the last stage generated by the main loop. It drops to 0 later when
        ' UseZeroStage is set.
        Dim MAX_bu As Integer = ST.GetUpperBound(0)
        Sbu = ST.GetUpperBound(0)
        ' Drive10R and Drive10L hold one driving-side sign per stage. DriveSide_L holds one per
        ' wall and stays 0 unless set below.
        Dim Drive10R(Sbu), Drive10L(Sbu) As Integer
        Dim DriveSide_L(MyW.GetUpperBound(0)) As Integer
        ' This is only a comment line, so the engine ignores it; it records the user's chosen
        ' problem type.
        If DS.UserDrivingSide Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* USER SPECIFIED PROBLEM TYPE: " & DS.ProblemType & vbCrLf

        ' The driving side comes from the final stage: the last point of the left surface is
        ' compared with the first point of the right surface. For example, left at 10.0 and right
        ' at 6.0 gives a lower right side and DriveSide = -1.
        L = DS.Stages(MAX_bu).SurfaceL(DS.Stages(MAX_bu).SurfaceL.GetUpperBound(0)).Y
        If DS.Stages(MAX_bu).SurfaceR(0).Y < L Then
            DriveSide = -1
        ElseIf DS.Stages(MAX_bu).SurfaceR(0).Y > L Then
            DriveSide = +1
        ElseIf DS.Water(0).Z(MAX_bu) >= DS.Water(0).Zexc(MAX_bu) Then
            DriveSide = -1
        Else
            DriveSide = +1 'DEFAULT RIGHTWALL DRIVE
        End If
        ' The geometry-based guess is passed through PARATIE_DrivingSide for wall 0, and its
        ' return value is the side used from here on.
        DriveSide = PARATIE_DrivingSide(0, DS, DriveSide)
        If DS.UseRightWall Then
            ' The right wall repeats the test on its own final stage. A full tie in both surface
            ' and water falls back to the left wall's DriveSide.
            L = DS.StagesR(MAX_bu).SurfaceL(DS.StagesR(MAX_bu).SurfaceL.GetUpperBound(0)).Y
            If DS.StagesR(MAX_bu).SurfaceR(0).Y < L Then
                DriveSideR = -1
            ElseIf DS.StagesR(MAX_bu).SurfaceR(0).Y > L Then
                DriveSideR = +1
            ElseIf DS.Water(1).Z(MAX_bu) > DS.Water(1).Zexc(MAX_bu) Then
                DriveSideR = -1
            ElseIf DS.Water(1).Z(MAX_bu) < DS.Water(1).Zexc(MAX_bu) Then
                DriveSideR = +1
            Else
                DriveSideR = DriveSide
            End If
            DriveSideR = PARATIE_DrivingSide(1, DS, DriveSideR)
        End If

        'determine if base walls are inactive in any stage
        Dim fdr As Integer
        ' DCheckB1 turns True if the left wall is inactive in any stage. The stage loop then asks
        ' AddParatieWallBeam each stage whether the base beam must be added or removed.
        Try
            For fdr = 0 To DS.Stages.GetUpperBound(0)
                If Not DS.MyWall(0).IsActive(fdr) Then
                    DCheckB1 = True : Exit For
                End If
            Next
        Catch ex As Exception
        End Try
        ' DCheckB2 does the same for the right wall, from the same stage count.
        If DS.UseRightWall Then
            Try
                For fdr = 0 To DS.Stages.GetUpperBound(0)
                    If Not DS.MyWall(1).IsActive(fdr) Then
                        DCheckB2 = True : Exit For
                    End If
                Next
            Catch ex As Exception
            End Try
        End If

        Dim JJJ As Integer
        ' Every soil's SpringType is overwritten with its Model before layers are written. This
        ' change is visible to callers through the shared MySoils array.
        For JJJ = 0 To MySoils.GetUpperBound(0)
            MySoils(JJJ).SpringType = MySoils(JJJ).Model
        Next

        ' Unit system 1 gives Z = 144 with HC left at 1000. Unit system 2 sets both to 1. Any
        ' other system takes both from the project's conversion factors.
        If MyI.UnitSystem = 1 Then
            Z = 144.0#
        ElseIf MyI.UnitSystem = 2 Then
            Z = 1.0#
            HC = 1.0#
        Else
            Z = MyI.ConvE * MyI.ConvEL
            HC = MyI.ConvC
        End If

        Try
            ' Fills the per-stage arrays Drive5L, DriveAngleL, Drive6L, DriveAngle2L and
            ' DriveStageL for the left wall. Drive5L later decides uphill strips, and DriveStageL
            ' feeds the strip and field-surcharge calls.
            PARATIE_DetermineDrivingSidesAndSurfaceAnglesStage(DS.Stages, DS.Stages, _
            DS.MyWall(0), DS.Water(0), DS, MySoils, MyB, MyI, TempCode_DS, _
            Drive5L, DriveAngleL, Drive6L, DriveAngle2L, DriveStageL, 0, UseCustomLineMode, DriveSide)
        Catch ex As Exception
        End Try
        If DS.UseRightWall Then
            Try
                ' The right wall's call receives both stage sets, the right stages first, and
                ' fills the R arrays from DS.Water(1) and DriveSideR.
                PARATIE_DetermineDrivingSidesAndSurfaceAnglesStage(DS.StagesR, DS.Stages, _
            DS.MyWall(1), DS.Water(1), DS, MySoils, MyB, MyI, TempCode_DS, _
            Drive5R, DriveAngleR, Drive6R, DriveAngle2R, DriveStageR, 1, UseCustomLineMode, DriveSideR)
            Catch ex As Exception
            End Try
        End If
        ' Stores each stage's driving side on the stage itself. This runs outside any Try, so it
        ' relies on the calls above having filled DriveStageL and, for two walls, DriveStageR.
        For I = 0 To DS.Stages.GetUpperBound(0)
            DS.Stages(I).DR_Side = DriveStageL(I)
            If DS.UseRightWall Then DS.StagesR(I).DR_Side = DriveStageR(I)
        Next
        ' These two names identify the walls in every setwall, beam, load and support command. The
        ' index matches the wall index: 0 for left, 1 for right.
        Dim ZOUT(1) As String
        ZOUT(0) = "Leftwall"
        ZOUT(1) = "Rightwall"

        ' OptionIgnoreParatieCommentsB is module-level and controls section headings. The
        ' OptionIgnoreComments parameter controls the other explanatory comments, so the two can
        ' differ.
        If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "*1: Define General Calculation Settings" + vbCrLf

        If ST(0).STRIP_UseParatie Then
            ' With the engine's own strip method, the wall's stored DELTA is written; otherwise
            ' the Delta computed from length and divisions is written.
            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "delta " & MyW(0).DELTA & vbCrLf
        Else
            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "delta " & Delta & vbCrLf
        End If
        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "unit " & MyI.UnitL & " " & MyI.UnitF & vbCrLf
        ' At least 2 iterations are requested. For example, a stored 0 or 1 is written as 2, while
        ' 25 stays 25.
        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "option param itemax " & Math.Max(DS.PARATIE_Iterations, 2) & vbCrLf
        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
        ' Written only when DS.ControlESP is set.
        If DS.ControlESP Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "option control TSPonly" & vbCrLf
        If DS.OptionSolveUntilStage Then
            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* User has selected to solve the solution only until stage " & DS.OptionSolveUntilStageNumber & vbCrLf
            ' The stage number is written plus one. For example, stage 3 is written as "Option
            ' Solve Until 4".
            I = DS.OptionSolveUntilStageNumber + 1
            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "Option Solve Until " & I & vbCrLf & vbCrLf
        End If

        For I = 0 To DS.Stages.GetUpperBound(0)
            If DS.Stages(I).Use_Zcut Then
                HasDominantCut = True
                Exit For
            ElseIf DS.UseRightWall Then
                If DS.StagesR(I).Use_Zcut Then
                    HasDominantCut = True
                    Exit For
                End If
            End If
        Next

        ' The branches pair each comment text with its command. When OptionNoTension is False,
        ' "Option Find Safety" is written only if a cut exists. When it is True, NOTENSION is
        ' written and any cut only triggers a comment.
        If Not DS.OptionNoTension Then

            If Not OptionIgnoreComments Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* User assumes that no tension behavior for slave elements can develop." & vbCrLf
            If HasDominantCut Then
                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
                If Not OptionIgnoreComments Then
                    Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* User is applying CUT command in atleast one stage #" & I & vbCrLf
                    Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* Option find safety is specified here in order to enable the cut command" & vbCrLf
                End If
                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "Option Find Safety" & vbCrLf & vbCrLf
            End If
        Else
            If Not OptionIgnoreComments Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* User assumes tension behavior for slave elements." & vbCrLf
            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "OPTION CONTROL NOTENSION" & vbCrLf
            If HasDominantCut Then
                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* OPTION FIND SAFETY IS IGNORED BECAUSE TENSION BEHAVIOR IS SPECIFIED FOR SLAVE ELEMENTS." & vbCrLf
            End If
        End If
        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "*2. ADD GENERAL WALLS & DIMESIONS" & vbCrLf

        ' Each wall's general command uses its own driving side: DriveSide for index 0 and
        ' DriveSideR for any later index.
        For I = 0 To MyW.GetUpperBound(0)
            If I = 0 Then
                WSTR = PAR_ADD_WALLgeneral(MyW(I), I, ZOUT(I), DS, DriveSide)
            Else
                WSTR = PAR_ADD_WALLgeneral(MyW(I), I, ZOUT(I), DS, DriveSideR)
            End If
            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & WSTR
        Next
        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf

        'LOAD SURFACE LEFT
        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "*3.1 DEFINE SURFACE FOR LEFT WALL " & vbCrLf
        ' The top of the left soil column starts at the wall top and is raised to the top of the
        ' left wall elements when they reach higher. A failure leaves the wall top in place.
        Dim Xminl As Double = MyW(0).Top
        Dim CrossPresentL As Double
        ' ReturnActiveWallBottom supplies the wall-bottom elevation passed to the surface command.
        CrossPresentL = ReturnActiveWallBottom(DS, 0)
        Try
            With DS.WallElements(0)
                L = .WallElementsTopEL(DS.MyWall(0), DS.WallElements, 0)
            End With
            Xminl = Math.Max(L, Xminl)
        Catch
        End Try

        ' When the driving side is not user-set and the first stage's side differs from the
        ' final-stage side, the surface is built with the final side. USEBUILDSURFACE records
        ' this, and DriveSide_L keeps the side to use.
        If DS.UserDrivingSide = False Then
            If DriveStageL(0) <> DriveSide Then USEBUILDSURFACE = True : DriveSide_L(0) = DriveSide
            If DS.UseRightWall Then
                If DriveStageR(0) <> DriveSideR Then USEBUILDSURFACER = True : DriveSide_L(1) = DriveSideR
            End If
        End If

        ' The left surface uses the labels "0_L" and "0_R" and the left stage set ST.
        ' DriveSide_L(0) is 0 unless set just above.
        WSTR = PAR_ADD_SOILgeneral(ST, CrossPresentL, Xminl, ZOUT(0), 0, "0_L", "0_R", DriveSide_L(0), DS, USEBUILDSURFACE)

        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & WSTR & vbCrLf
        'LOAD SURFACE RIGHT
        If DS.UseRightWall Then
            If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "*3.2 DEFINE SURFACE FOR RIGHT WALL " & vbCrLf
            ' If only the left side was set, the right wall takes the opposite sign. For example,
            ' DriveSide_L(0) = +1 with DriveSide_L(1) = 0 gives -1; if both are 0, both stay 0.
            If DS.UseRightWall Then If DriveSide_L(1) = 0 Then DriveSide_L(1) = -DriveSide_L(0)
            ' Same top-of-soil rule as the left wall, using the right wall's top and the wall
            ' elements of wall index 1.
            Xminr = MyW(1).Top
            Try
                With DS.WallElements(0)
                    L = .WallElementsTopEL(DS.MyWall(1), DS.WallElements, 1)
                End With
                Xminr = Math.Max(L, Xminr)
            Catch

            End Try
            Dim CrossPresentR As Double
            CrossPresentR = ReturnActiveWallBottom(DS, 1)
            ' The right surface also receives the left stage set and DS.Water(1), in addition to
            ' its own stages.
            WSTR = PAR_ADD_SOILgeneral(DS.StagesR, CrossPresentR, Xminr, ZOUT(1), 1, "1_L", "1_R", DS.Stages, DS.Water(1), DriveSide_L(1), DS, USEBUILDSURFACER)
            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & WSTR & vbCrLf
        End If
        ' The layer-top elevation L is the higher of the two wall tops. Both walls' layers
        ' therefore start from the same elevation.
        If MyW.GetUpperBound(0) = 0 Then
            L = Xminl
        ElseIf MyW.GetUpperBound(0) > 0 Then
            L = Math.Max(Xminl, Xminr)
        End If

        ' Without a strength code, friction, undrained strength and cohesion factors stay at 1.0.
        UseSoilCode = False
        SoilCase.F_Fr = 1.0#
        SoilCase.F_Su = 1.0#
        SoilCase.F_C = 1.0#
        ' A single design code selects its case from the global SoilCodes table by stage 0's index
        ' and case. If multiple codes are on, the next line replaces this with case 0 of the user
        ' code SoilCodeIndex1.
        If ST(0).SoilCode_Use Then UseSoilCode = True : SoilCase = SoilCodes(ST(0).SoilCode_Index).S(ST(0).SoilCode_Case)
        If ST(0).UseMultipleCodes Then UseSoilCode = True : SoilCase = UserSoilCodes(SoilCodeIndex1).S(0)

        '*** ADD SOIL LAYERS   THIS IS THE MAIN ONE CREATE SOIL FOR LEFT WALL
        If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "*4: DEFINE SOIL LAYER ELEVATIONS & STRENGTHS" & vbCrLf
        If Not MyUseBoringR Then
            ' Writes one layer set, "L", from MyB and fills MySoil_LayerIndexesL for the
            ' soil-change commands in the stage loop. The final flag tells PAR_ADD_LAYERS whether
            ' a separate right set exists.
            WSTR = PAR_ADD_LAYERS(MyB, GWT.g, MySoils, L, MyI.Bottom, "L", MySoil_LayerIndexesL, MyI.UnitSystem, SoilCase, UseSoilCode, MyI, DS.Auto_SoikKo_Paratie, False, ZOUT(0))
        Else
            ' With a separate right boring, the left layers are written with the flag True and
            ' followed by a second "R" layer set from MyBoringR. That set fills
            ' MySoil_LayerIndexesR.
            WSTR = PAR_ADD_LAYERS(MyB, GWT.g, MySoils, L, MyI.Bottom, "L", MySoil_LayerIndexesL, MyI.UnitSystem, SoilCase, UseSoilCode, MyI, DS.Auto_SoikKo_Paratie, True, ZOUT(0))
            'RIGHT WALL SOIL LAYERS
            SSTR = PAR_ADD_LAYERS(MyBoringR, GWT.g, MySoils, L, MyI.Bottom, "R", MySoil_LayerIndexesR, MyI.UnitSystem, SoilCase, _
            UseSoilCode, MyI, DS.Auto_SoikKo_Paratie, True, ZOUT(1))
            WSTR = WSTR & vbCrLf & SSTR
        End If
        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & WSTR & vbCrLf

        '*** SET AND CORRECT Ka Kp VALUES
        Dim TempUseP As Boolean = DS.UseActualKpEquationsInParatie
        ' Fills the whole family of left-wall per-layer, per-stage arrays: Par, Note, KOLine,
        ' Flag, Mod and Ext. PAR_GEN_CHANGES, the 10.a notes and the seismic Ka/Kp commands read
        ' these in the stage loop. TempS returns explanation text.
        Try
            TempS = ""
            PARATIE_SetKpKaFrCSuForAllStages(MyB, MySoils, DS.Stages, DS.MyWall(0), _
            SoilCodeIndex1, MyI, DS, GWT, UseLayerL, UseLayerStageL, _
            ParL1, ParL1a, ParL1b, ParL2, ParL2a, ParL2b, ParL3, ParL3a, ParL3b, _
            ParL4a, ParL4b, ParL4c, ParL4d, ParL5, ParL6, _
            NoteL1, NoteL2, NoteL3, NoteL4, NoteL5, NoteL6, NoteL7, KOLineL1, KOLineL2, _
            TempUseP, False, "Generate Parameters for 1st Wall in Paratie", FlagL1, FlagL2, UseCustomLineMode, MyUseCustomLineMode, 0, _
            ModL1, ModL2, ModL3, ModL4, ModVL1, ModVL2, _
            ModL5, ModL6, ModL7, ModL8, ModVL3, ModVL4, TempS, TEMPCODE, ExtVL1, ExtL1, ExtL2, ExtVL2, ExtL3, ExtL4, DriveStageL)
            If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TempS
        Catch
            ' A failure here shows a message box but does not stop generation. The stage loop then
            ' works with whatever the arrays hold.
            MsgBox("ERROR setting ka Kp for all stages in Paratie.", vbOKOnly, "ERROR: Error Generating Soil parameters")
        End Try

        '**** SOIL RIGHT WALL
        If DS.UseRightWall Then

            ' Before the right wall's parameters are set, each right stage copies the left stage's
            ' strength-code choice. Both walls are therefore factored by the same codes.
            For I = 0 To DS.Stages.GetUpperBound(0)
                DS.StagesR(I).SoilCode_Case = DS.Stages(I).SoilCode_Case
                DS.StagesR(I).SoilCode_Index = DS.Stages(I).SoilCode_Index
                DS.StagesR(I).SoilCode_Use = DS.Stages(I).SoilCode_Use
                DS.StagesR(I).UseMultipleCodes = DS.Stages(I).UseMultipleCodes
                Try
                    ' The multiple-code lists are copied element by element into newly sized
                    ' arrays. If the left stage has no list, the error skips the copy and the
                    ' right stage keeps its old list.
                    JJ = DS.Stages(I).Mult_Codes.GetUpperBound(0)
                    ReDim DS.StagesR(I).Mult_Codes(JJ)
                    ReDim DS.StagesR(I).Mult_CodesIsIncluded(JJ)
                    For K = 0 To JJ
                        DS.StagesR(I).Mult_Codes(K) = DS.Stages(I).Mult_Codes(K)
                        DS.StagesR(I).Mult_CodesIsIncluded(K) = DS.Stages(I).Mult_CodesIsIncluded(K)
                    Next
                Catch
                End Try
            Next

            TempS = ""
            ' The right wall's parameters come from the shared boring MyB, or from MyBoringR when
            ' a separate right boring exists. The output arrays have the same shape as the left
            ' wall's.
            If Not MyUseBoringR Then
                PARATIE_SetKpKaFrCSuForAllStages(MyB, MySoils, DS.StagesR, DS.MyWall(1), _
                SoilCodeIndex1, MyI, DS, GWT, UseLayerR, UseLayerStageR, _
                ParR1, ParR1a, ParR1b, ParR2, ParR2a, ParR2b, ParR3, ParR3a, ParR3b, _
                ParR4a, ParR4b, ParR4c, ParR4d, ParR5, ParR6, _
                NoteR1, NoteR2, NoteR3, NoteR4, NoteR5, NoteR6, NoteR7, KOLineR1, KOLineR2, _
                TempUseP, False, "Generate Parameters for 2nd Wall in Paratie", FlagR1, FlagR2, UseCustomLineMode, MyUseCustomLineModeR, 1, _
                ModR1, ModR2, ModR3, ModR4, ModVR1, ModVR2, _
                ModR5, ModR6, ModR7, ModR8, ModVR3, ModVR4, _
                TempS, TEMPCODE, ExtVR1, ExtR1, ExtR2, ExtVR2, ExtR3, ExtR4, DriveStageR)

            Else
                PARATIE_SetKpKaFrCSuForAllStages(MyBoringR, MySoils, DS.StagesR, DS.MyWall(1), _
                SoilCodeIndex1, MyI, DS, GWT, UseLayerR, UseLayerStageR, _
                ParR1, ParR1a, ParR1b, ParR2, ParR2a, ParR2b, ParR3, ParR3a, ParR3b, _
                ParR4a, ParR4b, ParR4c, ParR4d, ParR5, ParR6, _
                NoteR1, NoteR2, NoteR3, NoteR4, NoteR5, NoteR6, NoteR7, KOLineR1, KOLineR2, _
                TempUseP, False, "Generate Parameters for 2nd Wall in Paratie", FlagR1, FlagR2, UseCustomLineMode, MyUseCustomLineModeR, 1, _
                ModR1, ModR2, ModR3, ModR4, ModVR1, ModVR2, _
                ModR5, ModR6, ModR7, ModR8, ModVR3, ModVR4, _
                TempS, TEMPCODE, ExtVR1, ExtR1, ExtR2, ExtVR2, ExtR3, ExtR4, DriveStageR)
            End If
            If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TempS
        End If

        '*** CALCULATE ELEVATIONS FOR EQUIVALENT BORINGS
        If DS.UseCustomLineMode AndAlso DS.LayerLines IsNot Nothing Then
            DS.LayerLines(0).GenerateEquivalentBoringLayerLineIndexesAtX(0, DS.MyWall(0).X, DS, MySoils, MySoil_Left)
            If DS.UseRightWall Then
                DS.LayerLines(0).GenerateEquivalentBoringLayerLineIndexesAtX(0, DS.MyWall(1).X, DS, MySoils, MySoil_Right)
            End If
        End If

        '** ADDING MATERIALS
        If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "*5.1: DEFINE STRUCTURAL MATERIALS " & vbCrLf
        ' Writes the material definitions and returns the material names in MAT_1 to MAT_4. The
        ' supports and the weak-material commands later refer to these names.
        WSTR = PAR_AddGeneralMaterials(MC, MST, MREB, MyI, MAT_1, MAT_2, MAT_3, MUSER, MAT_4)
        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & WSTR & vbCrLf
        '** DEFINE DEFAULT MATERIALS FOR BEAM ELEMENTS
        'LEFT WALL
        WINPARA_SetDefaultWallMaterial(MyW(0), 0, WMAT, WIDTH, MC, MST)
        'RIGHT WALL
        If DS.UseRightWall And MyW.GetUpperBound(0) > 0 Then WINPARA_SetDefaultWallMaterial(MyW(1), 1, SMAT, MW1s, MC, MST)
        If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* 5.2 Define a very stiff material for rigid supports " & vbCrLf

        'RIGID MATERIAL FOR ADDED SUPPORTS
        ey1 = 1.0E+11
        If MyI.UnitSystem > 2 Then ey1 = ey1 * 0.01
        If MyI.UnitSystem = 1 Then ey1 = ey1 * 0.01
        ' TEMPCODE is four spaces and only indents lines in the script.
        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "mate stiffMAT " & ey1 & vbCrLf
        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf

        'DEFINE BEAM ELEMENT FOR LEFTWALL
        If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* 6.1 LEFT WALL STRUCTURAL PROPERTIES" & vbCrLf

        Dim TRI, TRJ, ROTI, ROTJ, FIXI, FIXJ As String
        ' Wall types below 6 get a single beam whose section stiffness comes from PAR_GEN_WALL_TH.
        ' Type 6 is written as a user-defined multi-beam wall; other types write no beam here.
        If MyW(0).WallType < 6 Then
            L = PAR_GEN_WALL_TH(MyW(0), WIDTH, MyI.UnitSystem, MyI, SSTR1, TEMPCODE)
            ' Each end code is two digits, translation then rotation, and a digit becomes "1" when
            ' that restraint is not fixed. For example, a bottom free in translation but fixed in
            ' rotation gives FIXI = "10".
            TRJ = "0" : ROTJ = "0"
            TRI = "0" : ROTI = "0"
            If MyW(0).FIX_ROT_bot = False Then ROTI = "1"
            If MyW(0).FIX_ROT_top = False Then ROTJ = "1"
            If MyW(0).FIX_TR_bot = False Then TRI = "1"
            If MyW(0).FIX_TR_top = False Then TRJ = "1"
            FIXJ = TRJ & ROTJ
            FIXI = TRI & ROTI
            ' The beam runs from the wall bottom, Top minus L, up to Top. L here is the value just
            ' returned by PAR_GEN_WALL_TH, not the wall length.
            WSTR = PAR_GEN_BEAM(ZOUT(0) & "_BEAM", ZOUT(0), MyW(0).Top - MyW(0).L, MyW(0).Top, WMAT, L, FIXI, FIXJ, MyW(0).IsSlave)
            ' SSTR1 holds text built by PAR_GEN_WALL_TH and is written before the beam command.
            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & SSTR1
            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & WSTR
            'UPDATED TO SUPPORT MULTIPLE BEAMS!
        ElseIf MyW(0).WallType = 6 Then
            If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* USER DEFINED DATA - MULTIPLE BEAMS STANDARDIZED FROM E OF FIRST BEAM" & vbCrLf
            WSTR = PAR_GENERATE_CustomWall(MyW(0), WMAT, WIDTH, ZOUT(0), MyI.UnitSystem)
            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & WSTR
        End If
        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf

        'DEFINE BEAM ELEMENT FOR RIGHTWALL
        If DS.UseRightWall And MyW.GetUpperBound(0) > 0 Then

            If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* 6.2 RIGHT WALL STRUCTURAL PROPERTIES" & vbCrLf
            ' The right wall follows the same rules, using SMAT and MW1s from its own default
            ' material.
            If MyW(1).WallType < 6 Then
                'WIDTH FOR RIGHT WALL
                L = PAR_GEN_WALL_TH(MyW(1), MW1s, MyI.UnitSystem, MyI, SSTR1, TEMPCODE)
                TRJ = "0" : ROTJ = "0"
                TRI = "0" : ROTI = "0"
                If MyW(1).FIX_ROT_bot = False Then ROTI = "1"
                If MyW(1).FIX_ROT_top = False Then ROTJ = "1"
                If MyW(1).FIX_TR_bot = False Then TRI = "1"
                If MyW(1).FIX_TR_top = False Then TRJ = "1"
                FIXJ = TRJ & ROTJ
                FIXI = TRI & ROTI
                WSTR = PAR_GEN_BEAM(ZOUT(1) & "_BEAM", ZOUT(1), MyW(1).Top - MyW(1).L, MyW(1).Top, SMAT, L, FIXI, FIXJ, MyW(1).IsSlave)
                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & SSTR1
                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & WSTR
                'UPDATED TO SUPPORT MULTIPLE BEAMS!
            ElseIf MyW(1).WallType = 6 Then
                If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* USER DEFINED DATA - MULTIPLE BEAMS STANDARDIZED FROM E OF FIRST BEAM" & vbCrLf
                WSTR = PAR_GENERATE_CustomWall(MyW(1), SMAT, MW1s, ZOUT(1), MyI.UnitSystem)
                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & WSTR
            End If
            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
        End If

        'ADD ADDITIONAL BEAM OBJECTS
        Dim wth() As Double, WALL_SEC_I() As Integer, NWALL As Integer
        Dim VeryTempSectionWidth() As Double
        Dim wmats() As String

        ' Each extra wall element becomes its own beam, named WEL_i on the left wall and WER_i on
        ' the right. An error anywhere stops the remaining elements but not the rest of the
        ' script.
        Try
            If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* GENERATE BEAMS FROM ADDITIONAL WALL ELEMENTS" & vbCrLf
            NWALL = DS.WallElements.GetUpperBound(0)
            JJ = DS.Stages.GetUpperBound(0)

            ReDim wmats(NWALL)
            ReDim wth(NWALL)
            ReDim WALL_SEC_I(NWALL)
            ReDim VeryTempSectionWidth(NWALL)
            Dim isactive As Boolean

            For I = 0 To NWALL
                WALL_SEC_I(I) = -1
                For K = 0 To JJ
                    isactive = DS.WallElements(I).IsActive(K)
                    If isactive Then
                        WALL_SEC_I(I) = K
                        GoTo NextComp1
                    End If
                Next
                ' An element that is never active gets no beam. Its WALL_SEC_I stays -1 and its
                ' material and width stay unset.
                GoTo SKIPNEXTLOOP1
NextComp1:
                ' The element's default material and width come from the wall section it uses in
                ' its first active stage. They are stored per element for the stage loop's
                ' thickness-change commands.
                WINPARA_SetDefaultWallMaterial(WallSections(DS.WallElements(I).WallProperty(WALL_SEC_I(I))), DS.WallElements(I).WallIndex, wmats(I), wth(I), MC, MST)

                'ADD WALL ELEMENTS FOR LEFT WALL ID=W
                isactive = DS.WallElements(I).WallIndex = 0
                If isactive Then
                    If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*WALL ELEMENTS " & I & ": " & DS.WallElements(I).Name & ", left wall designated WEL_" & I & vbCrLf
                    ' GenerateParatieBeam also receives WALL_SEC_I(I) and VeryTempSectionWidth(I).
                    ' The stage loop passes both again to GenerateVariableThicknessCommand.
                    WSTR = DS.WallElements(I).GenerateParatieBeam("WEL_" & I, ZOUT, WallSections, wth(I), wmats(I), MyI, SSTR1, TEMPCODE, WALL_SEC_I(I), VeryTempSectionWidth(I))
                    Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & WSTR

                    'ADD WALL ELEMENTS FOR RIGHT WALL ID=W
                ElseIf DS.UseRightWall And DS.WallElements(I).WallIndex = 1 Then
                    ' Right-wall elements are written only when the section actually uses a right
                    ' wall.
                    If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*WALL ELEMENTS " & I & ": " & DS.WallElements(I).Name & ", right wall designated WER_" & I & vbCrLf
                    WSTR = DS.WallElements(I).GenerateParatieBeam("WER_" & I, ZOUT, WallSections, wth(I), wmats(I), MyI, SSTR1, TEMPCODE, WALL_SEC_I(I), VeryTempSectionWidth(I))
                    Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & WSTR
                End If

SKIPNEXTLOOP1:
            Next
        Catch

        End Try
        'ADDING SUPPORTS
        Dim SNumL, SNumR, SNumB As Integer
        Dim S7F(), S7F_R(), S7F_B() As String
        Dim BU_ACTIVE_SUPPORT(), Sbu_L(), S7IN() As Integer
        Dim BU_ACTIVE_SUPPORT_R(), Sbu_R(), S7IN_R() As Integer
        Dim BU_ACTIVE_SUPPORT_B(), Sbu_B(), S7IN_B() As Integer

        '**** STRUTS FIRST (IMPORTANT SO EMBEDDED CONCRETE BEAMS WORK!***)
        SNumL = -1
        SNumR = -1
        SNumB = -1

        ' Sbu is reset to the last left stage, the stage bound given to PAR_DET_SUPPORTS.
        Sbu = ST.GetUpperBound(0)
        Try
            ' Side code 0 lists the left wall's supports, 1 the right wall's and -1 the struts
            ' between both walls. For each support this returns its command text in S7F, install
            ' stage in Sbu_*, removal stage in S7IN, and BU_ACTIVE_SUPPORT.
            PAR_DET_SUPPORTS(SP, 0, S7F, BU_ACTIVE_SUPPORT, Sbu_L, S7IN, Sbu)
        Catch
            SNumL = -1
        End Try
        ' With a single wall the right and both-wall lists are never filled, so their counts below
        ' fall to -1.
        If MyW.GetUpperBound(0) > 0 Then
            Try
                PAR_DET_SUPPORTS(SP, 1, S7F_R, BU_ACTIVE_SUPPORT_R, Sbu_R, S7IN_R, Sbu)
            Catch
                SNumR = -1
            End Try
            Try
                PAR_DET_SUPPORTS(SP, -1, S7F_B, BU_ACTIVE_SUPPORT_B, Sbu_B, S7IN_B, Sbu)
            Catch
                SNumB = -1
            End Try
        End If

        ' GetUpperBound on an unfilled array throws, and the handler turns that into -1. For
        ' example, three left supports give SNumL = 2.
        Try
            SNumL = S7F.GetUpperBound(0)
        Catch
            SNumL = -1
        End Try
        Try
            SNumR = S7F_R.GetUpperBound(0)
        Catch
            SNumR = -1
        End Try
        Try
            SNumB = S7F_B.GetUpperBound(0)
        Catch
            SNumB = -1
        End Try

        Dim S7I, S7S As Integer
        ' The side value passed to the support generator starts at 0 for the left wall and is
        ' always 1 for the right wall.
        S7I = 0 : S7S = 1
        If SNumL >= 0 Then
            Sbu = DS.Stages.GetUpperBound(0)
            L = ST(Sbu).SurfaceL(ST(Sbu).SurfaceL.GetUpperBound(0)).Y

            ' If the final stage's left surface is below the right surface, the left wall's
            ' supports are generated with side 1 instead of 0.
            If L < ST(Sbu).SurfaceR(0).Y Then S7I = 1
            If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "*7.1: GENERATE SUPPORTS FOR LEFT WALL " & vbCrLf
            ' All three support groups reuse the left wall's WMAT and WIDTH together with the
            ' material names from PAR_AddGeneralMaterials.
            WSTR = PAR_GEN_SUPPORTS(SP, S7I, ZOUT(0), S7F, BU_ACTIVE_SUPPORT, Sbu_L, WMAT, MyI.UnitSystem, MyI, MAT_1, MAT_2, MAT_3, WIDTH, MAT_4, TEMPCODE, DS)
            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & WSTR
            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
        End If
        If SNumR >= 0 Then
            Sbu = DS.Stages.GetUpperBound(0)
            L = DS.StagesR(Sbu).SurfaceL(DS.StagesR(Sbu).SurfaceL.GetUpperBound(0)).Y
            If L > ST(Sbu).SurfaceR(0).Y Then S7I = 0
            If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "*7.2: GENERATE SUPPORTS FOR RIGHT WALL " & vbCrLf
            WSTR = PAR_GEN_SUPPORTS(SP, S7S, ZOUT(1), S7F_R, BU_ACTIVE_SUPPORT_R, Sbu_R, WMAT, MyI.UnitSystem, MyI, MAT_1, MAT_2, MAT_3, WIDTH, MAT_4, TEMPCODE, DS)
            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & WSTR
            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
        End If
        'GENERATE STRUTS THAT CONNECT BOTH WALLS
        If SNumB >= 0 Then
            If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "*7.3: GENERATE SUPPORTS THAT CONNECT BOTH WALLS " & vbCrLf
            ' Struts between the walls use side -1 and the wall label "B".
            WSTR = PAR_GEN_SUPPORTS(SP, -1, "B", S7F_B, BU_ACTIVE_SUPPORT_B, Sbu_B, WMAT, MyI.UnitSystem, MyI, MAT_1, MAT_2, MAT_3, WIDTH, MAT_4, TEMPCODE, DS)
            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & WSTR
            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
        End If

        '*** ADDING NODES
        If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "*8.1: ADD WALL LOADS & PRESCRIBED CONDITIONS FOR LEFT WALL" & vbCrLf
        ' Writes the node commands for wall loads and prescribed conditions on the left wall.
        ' Every stage index up to ST's bound is passed.
        WSTR = PAR_GEN_NODES(DS.Surcharges, DS.LineLoads, ST.GetUpperBound(0), DS.PrescribedLoads, 0, ZOUT(0), DS.MyWall(0))
        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & WSTR

        If DS.UseRightWall And DS.MyWall.GetUpperBound(0) > 0 Then
            If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "*8.2: ADD WALL LOADS AND PRESCRIBED CONDITIONS FOR RIGHT WALL" & vbCrLf
            WSTR = PAR_GEN_NODES(DS.Surcharges, DS.LineLoads, ST.GetUpperBound(0), DS.PrescribedLoads, 1, ZOUT(1), DS.MyWall(1))
            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & WSTR
        End If

        If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* END OF NODE ADDITION" & vbCrLf
        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf

        'STAGE ZERO LOADS

        Dim CounterSRIX As Integer = -1
        ' In zero-stage mode only stage 0 is generated. Conventional vertical stresses, external
        ' surcharges and prescribed pressures are all skipped.
        If UseZeroStage Then MAX_bu = 0
        If Not UseZeroStage Then
            Try
                ' Computes initial vertical stresses by conventional methods. A failure is written
                ' into the script as a comment with the exception text instead of stopping
                ' generation.
                Paratie_CalculateClassicVerticalStresses(DS, MyW, ST, GWT, _
                                                         MyB, MySoils, MyI, SoilCodeIndex1, UseCustomLineMode)
            Catch ex As Exception
                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "*Error generating initial vertical stresses with conventional methods" & ex.ToString & vbCrLf
            End Try
        End If

        Dim BypassWarningOfAdvancedModel As Boolean = True

        If Not UseZeroStage Then
            If ST(0).STRIP_UseParatie Then
                If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* Simplified paratie surcharge modeling assumed by user." & vbCrLf
                ' With the engine's simplified strip method, BypassWarningOfAdvancedModel becomes
                ' False and is passed to every Calc_ALL_WallSurcharges call below.
                BypassWarningOfAdvancedModel = False
                Dim CheckIfUsedAdvanced As Integer
                Try
                    ' Counts loads the simplified method cannot handle: all footings, each line
                    ' load not on the wall, and all buildings. For example, 1 footing, 2 line
                    ' loads with 1 off the wall and no buildings give 2.
                    CheckIfUsedAdvanced = Footings.GetUpperBound(0) + 1
                Catch ex As Exception
                    CheckIfUsedAdvanced = 0
                End Try
                Dim U1 As Integer
                Try
                    U1 = DS.LineLoads.GetUpperBound(0)
                    For I = 0 To U1
                        If Not DS.LineLoads(I).IsOnWall Then CheckIfUsedAdvanced = CheckIfUsedAdvanced + 1
                    Next
                Catch ex As Exception
                End Try
                Try
                    U1 = Buildings.GetUpperBound(0) + 1
                Catch ex As Exception
                    U1 = 0
                End Try
                CheckIfUsedAdvanced = CheckIfUsedAdvanced + U1
                Dim CheckIfUsedRectStrip As Integer = -1
                Dim EQk As Integer
                Dim WarnString As String = ""
                Dim TitleCondN As String
                For EQk = 0 To ST.GetUpperBound(0)
                    If ST(EQk).EQ_Use And Not ST(EQk).EQ_Method = 3 Then
                    End If
                Next
                ' CheckIfUsedRectStrip stays -1, so only the count decides. The warning appears
                ' when the user has not been asked yet or asked to be asked again.
                If CheckIfUsedAdvanced >= 1 Or CheckIfUsedRectStrip >= 0 Then
                    If Not HaveAskedSimplifiedB Or AskSimplifiedAgainB Then
                        ' LangNumber 1 selects Italian texts; any other value selects English.
                        If LangNumber <> 1 Then
                            WarnString = WarnString & "Advanced Strip Modeling is used." & vbCrLf & "WARNING: Surface Line loads, footings, and buildings, and their horizontal load components are simulated with theory of elasticity." & vbCrLf
                            WarnString = WarnString & "Note that all strip loads are modeled according to the distribution angle"
                            TitleCondN = "DeepXcav: WARNING LOADS SIMULATED WITH DIFFERENT ASSUMPTIONS"
                        Else
                            WarnString = WarnString & "Per i carichi nastriformi verra' utilizzato il Modello Avanzato." & vbCrLf & "ATTENZIONE: I carichi puntiformi superficiali, le fondazioni, gli edifici e le loro componenti orizzontali sono modellati in accordo con la Teoria dell'Elasticita'." & vbCrLf
                            WarnString = WarnString & "Tutti i carichi nastriformi sono modellati tenendo conto del loro angolo di diffusione"
                            TitleCondN = "DeepXcav: ATTENZIONE INTERPRETAZIONE DEI CARICHI DIVERSA"
                        End If
                        MsgBox(WarnString, vbOKOnly, TitleCondN)
                        If LangNumber <> 1 Then
                            WarnString = "Provide this warning again?"
                            TitleCondN = "Option: Give warning again?"
                        Else
                            WarnString = "Mostrare nuovamente questo avviso?"
                            TitleCondN = "Opzione: Mostrare nuovamente questo avviso?"
                        End If
                        ' Answering Yes keeps the current flags. Any other answer marks the
                        ' question as asked and stops future warnings for the session.
                        If MsgBox(WarnString, vbYesNo, TitleCondN) = vbYes Then
                        Else
                            AskSimplifiedAgainB = False : HaveAskedSimplifiedB = True
                        End If
                    Else

                    End If
                End If
            End If

            ' Per-stage driving sign for the left wall's external surcharges. A higher left
            ' surface gives -1 and a higher right surface +1. A tie takes DriveSide, and a
            ' user-set side passes through PARATIE_DrivingSide.
            For I = 0 To ST.GetUpperBound(0)
                Drive10R(I) = 0
                ii = ST(I).SurfaceL.GetUpperBound(0)
                If ST(I).SurfaceL(ii).Y > ST(I).SurfaceR(0).Y Then Drive10R(I) = -1
                If ST(I).SurfaceL(ii).Y < ST(I).SurfaceR(0).Y Then Drive10R(I) = +1
                If Drive10R(I) = 0 Then Drive10R(I) = DriveSide
                If DS.UserDrivingSide Then Drive10R(I) = PARATIE_DrivingSide(0, DS, Drive10R(I))
                USE_EQK_M4 = False
                EqkU4BB = False
                UseEQParatie = False
                ' The stage's code factors are loaded first because F_EQ, F_DriveEarth and
                ' UseGlobalMultiplierInParatie are read from TempCode_DS just after.
                Return_TempUserCode(I, DS, SoilCodeIndex1, TempCode_DS)
                UseEQParatie = ST(I).EQ_Use
                ' For a flexible wall with seismic method 4 or 6, all three seismic flags are set.
                ' The stage loop then writes seismic pressures with PAR_GEN_EQ and adds only the
                ' hydrodynamic EQIw/EQJw loads as external pressures.
                If ST(I).EQ_Use And ST(I).EQ_WallIsRigid = False Then
                    If ST(I).EQ_Method = 4 Or ST(I).EQ_Method = +6 Then 'excluded 5 and 7
                        USE_EQK_M4 = True : EqkU4BB = True : UseEQParatie = True
                    End If
                End If
                If Not OptionIgnoreParatieCommentsB Then
                    Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* 9.A 1st wall compute external wall surcharges. Stage " & I & vbCrLf
                    Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "*     Elasticity load factor that accounts for possible rigidity effects mElastic= " & ST(I).mElasticLoads & vbCrLf
                End If
                If ST(I).UseElasticityRigidityEquations Then
                    If Not OptionIgnoreParatieCommentsB Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "*     Surface line loads and surface strip surcharges do not use mElastic, because equations with rigidity are used." & vbCrLf
                End If
                ' A design approach whose earthquake factor is exactly 0 turns seismic effects off
                ' for this stage, even when the stage asks for them.
                If UseEQParatie And TempCode_DS.S(0).F_EQ = 0.0# Then
                    UseEQParatie = False
                    If Not OptionIgnoreParatieCommentsB Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "*     Earthquake effects are ignored in the selected design approach because earthquake factor is 0" & vbCrLf
                End If
                ' The script string itself is passed as an argument, alongside Drive10R(I), the
                ' stage's code factors and the strip-method flag.
                Calc_ALL_WallSurcharges(I, MyW(0), ST(I), MyB, _
                        MyI, GWT, False, _
                        UseEQParatie, USE_EQK_M4, Drive10R(I), 0, MySoils, DS, TempCode_DS, TempCode_DS.S(0).UseGlobalMultiplierInParatie, TempCode_DS.S(0).F_DriveEarth, EqkU4BB, Generate_PARAGEN_FILE_NEW, MIN_bu, False, True, _
                        True, BypassWarningOfAdvancedModel, EqkU4BB, ST(0).STRIP_UseParatie, UseCustomLineMode, TEMPCODE)
            Next


            If DS.UseRightWall And MyW.GetUpperBound(0) > 0 Then
                For I = 0 To ST.GetUpperBound(0)
                    Drive10L(I) = 0
                    ii = DS.StagesR(I).SurfaceL.GetUpperBound(0)
                    If DS.StagesR(I).SurfaceL(ii).Y > DS.StagesR(I).SurfaceR(0).Y Then Drive10L(I) = -1
                    If DS.StagesR(I).SurfaceL(ii).Y < DS.StagesR(I).SurfaceR(0).Y Then Drive10L(I) = +1
                    ' The right wall repeats the left-wall rule on its own stages. A tie takes
                    ' DriveSideR.
                    If Drive10L(I) = 0 Then Drive10L(I) = DriveSideR
                    If DS.UserDrivingSide Then Drive10L(I) = PARATIE_DrivingSide(1, DS, Drive10L(I))
                    USE_EQK_M4 = False
                    UseEQParatie = False
                    EqkU4BB = False
                    ' The starting seismic flag here is read from the left-wall stage ST(I), while
                    ' the method and rigidity tests below use the right-wall stage.
                    UseEQParatie = ST(I).EQ_Use

                    Return_TempUserCode(I, DS, SoilCodeIndex1, TempCode_DS)
                    If DS.StagesR(I).EQ_Use And DS.StagesR(I).EQ_WallIsRigid = False Then
                        If DS.StagesR(I).EQ_Method = 4 Or DS.StagesR(I).EQ_Method = +6 Then 'excluded 5 and 7
                            USE_EQK_M4 = True : EqkU4BB = True : UseEQParatie = True
                        End If
                    End If
                    If UseEQParatie And TempCode_DS.S(0).F_EQ = 0.0# Then
                        UseEQParatie = False
                        If Not OptionIgnoreParatieCommentsB Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "*     Earthquake effects are ignored in the selected design approach because earthquake factor is 0" & vbCrLf
                    End If
                    If Not OptionIgnoreParatieCommentsB Then
                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* 9.A 2nd wall compute external wall surcharges. Stage " & I & vbCrLf
                    End If
                    If Not OptionIgnoreParatieCommentsB Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "*     Elasticity load factor that accounts for possible rigidity effects mElastic= " & DS.StagesR(I).mElasticLoads & vbCrLf

                    If DS.StagesR(I).UseElasticityRigidityEquations Then
                        If Not OptionIgnoreParatieCommentsB Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "*    Surface line loads and surface strip surcharges do not use mElastic, because equations with rigidity are used." & vbCrLf
                    End If

                    ' The right wall's surcharges use DS.Water(1), wall index 1 and Drive10L(I),
                    ' but still the shared boring MyB.
                    Calc_ALL_WallSurcharges(I, MyW(1), DS.StagesR(I), MyB, _
                        MyI, DS.Water(1), False, _
                        UseEQParatie, USE_EQK_M4, Drive10L(I), 1, MySoils, DS, TempCode_DS, TempCode_DS.S(0).UseGlobalMultiplierInParatie, TempCode_DS.S(0).F_DriveEarth, EqkU4BB, Generate_PARAGEN_FILE_NEW, MIN_bu, False, True, _
                        True, BypassWarningOfAdvancedModel, EqkU4BB, ST(0).STRIP_UseParatie, UseCustomLineMode, TEMPCODE)
                Next
            End If
        End If
        ' These four values are passed by position into the strip and field-surcharge routines.
        ' The left wall uses TRY1/TRY2 and the right wall TRY3/TRY4.
        Dim TRY1, TRY2, TRY3, TRY4 As Double
        TRY1 = -1.0# : TRY2 = -1.0# : TRY3 = -1.0# : TRY4 = -1.0#

        'Add surface strip if using Paratie default distribution method (compute all surface strips before any excavation or load applications)
        If ST(0).STRIP_UseParatie Then
            ' With two walls, the second value of each pair starts at 0.4 instead of -1.
            If DS.UseRightWall Then TRY2 = 0.4 : TRY3 = 0.4
            Try
                ' An empty result writes nothing, not even the heading. A failure is ignored.
                WSTR = PAR_SURCHARGES_TO_STRIP(DS.Surcharges, ST, MyW(0), 0, ZOUT(0), TRY1, TRY2, DS, SoilCodeIndex1, MyB, MySoils, DriveStageL, TEMPCODE)
                If WSTR <> "" Then
                    If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* 9.1.1: STRIP SURCHARGE LOADS FOR LEFT WALL" & vbCrLf
                    If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* WARNING: STRIP LOADS MAY BE APPROXIMATE, HORIZONTAL COMPONENTS, FOOTINGS, SURFACE LINE LOADS AND BUILDING LOADS ARE IGNORED" & vbCrLf
                    Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & WSTR
                    Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
                    WSTR = ""
                End If
            Catch
            End Try
            If DS.UseRightWall And MyW.GetUpperBound(0) > 0 Then
                Try
                    WSTR = PAR_SURCHARGES_TO_STRIP(DS.Surcharges, DS.StagesR, MyW(1), 1, ZOUT(1), TRY3, TRY4, DS, SoilCodeIndex1, MyB, MySoils, DriveStageR, TEMPCODE)
                    If WSTR <> "" Then
                        If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* 9.1.2: STRIP SURCHARGE LOADS FOR RIGHT WALL" & vbCrLf
                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & WSTR
                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
                        WSTR = ""
                    End If
                Catch
                End Try
            End If
        End If
        '9.2 ADD PRESCRIBED PRESSURES FOR APPROPRIATE WALLS
        If Not UseZeroStage Then
            ' Prescribed pressures for all walls are written in one block, using ZOUT to name each
            ' wall.
            WSTR = PAR_ADD_PRESCRIBED(DS.PrescribedLoads, ZOUT, MyI.UnitSystem)
            If WSTR <> "" Then
                If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* 9.2 ADD PRESCRIBED CONDITIONS FOR ALL WALLS" & vbCrLf
                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & WSTR
                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
            End If
        End If
        ' In custom-line mode the left wall gets no uphill strips. The strip modelling below
        ' applies only to boring-based surfaces.
        If UseCustomLineMode And MyUseCustomLineMode Then

        Else
            'SURFACES MODELLED AS STRIPS DUE TO THE REGION BEYOND LINE LIMITS
            For I = 0 To MAX_bu
                ' The loop runs over the generated stages 0 to MAX_bu. A failure in loading the
                ' stage's code factors is ignored, and the factors from the previous stage stay in
                ' use.
                Try
                    Return_TempUserCode(I, DS, SoilCodeIndex1, TempCode_DS)
                Catch ex As Exception
                End Try
                Try

                    WSTR = ""
                    ' Uphill strips are built only when Drive5L marks the stage's surface as not
                    ' handled directly.
                    If Not Drive5L(I) Then
                        ' The load factor is the code's F_LP. With the global multiplier it
                        ' becomes F_LP / F_DriveEarth; for example, 1.3 / 1.3 gives 1.0, so the
                        ' factor is not applied twice.
                        WD_LEV10 = 1.0# : WD_LEV10 = TempCode_DS.S(0).F_LP
                        If TempCode_DS.S(0).UseGlobalMultiplierInParatie Then WD_LEV10 = TempCode_DS.S(0).F_LP / TempCode_DS.S(0).F_DriveEarth
                        ' The left-wall strips use DriveSide_L(0), the left water set and the
                        ' wall's stage. An empty result writes nothing for that stage.
                        WSTR = PAR_GenerateUphillStripsForSurface(I, ZOUT(0), DriveSide_L(0), DS.Stages(I), DS.MyWall(0), DS.Water(0), _
                         DS, MyB, MySoils, 4, 1.0#, WD_LEV10)
                        If WSTR <> "" Then
                            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
                            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "*9.3.a: The uphill surface for the left wall is irregular and has been modeled as a series of strip loads" & vbCrLf
                            If TempCode_DS.S(0).UseGlobalMultiplierInParatie Then
                                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "*   a load factor of " & WD_LEV10 & "  is applied for the irregular surface since results are multiplied by " & TempCode_DS.S(0).F_DriveEarth & vbCrLf
                            End If
                            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & WSTR
                            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
                        End If
                    End If
                Catch
                End Try
            Next I
        End If
        ' The right-wall loop handles both the right-wall uphill strips and the conventional
        ' two-wall interaction strips.
        If DS.UseRightWall Then
            WSTR = ""
            For I = 0 To MAX_bu
                Try
                    Return_TempUserCode(I, DS, SoilCodeIndex1, TempCode_DS)
                Catch ex As Exception
                End Try
                ' Custom-line mode with the right-wall flag set skips the right-wall uphill
                ' strips, as for the left wall.
                If UseCustomLineMode And MyUseCustomLineModeR Then

                Else
                    Try

                        WSTR = ""
                        WD_LEV10 = 1.0#
                        ' WD_LEV10 is first reset to 1.0. It becomes F_LP, or F_LP / F_DriveEarth,
                        ' only when the right surface needs uphill strips.
                        If Not Drive5R(I) Then
                            WD_LEV10 = 1.0#
                            WD_LEV10 = TempCode_DS.S(0).F_LP
                            If TempCode_DS.S(0).UseGlobalMultiplierInParatie Then WD_LEV10 = TempCode_DS.S(0).F_LP / TempCode_DS.S(0).F_DriveEarth
                            WSTR = PAR_GenerateUphillStripsForSurface(I, ZOUT(1), DriveSide_L(1), DS.StagesR(I), DS.MyWall(1), DS.Water(1), DS, MyB, MySoils, 4, 1.0#, WD_LEV10)

                            If WSTR <> "" Then
                                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "*9.3.b: The uphill surface for right wall is irregular and has been modeled as a series of strip loads" & vbCrLf
                                If TempCode_DS.S(0).UseGlobalMultiplierInParatie Then
                                    Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "*   a load factor of " & WD_LEV10 & "  is applied for the irregular surface since results are multiplied by " & TempCode_DS.S(0).F_DriveEarth & vbCrLf
                                End If
                                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & WSTR
                            End If
                        End If
                    Catch
                    End Try
                End If


                Try
                    ' The interaction strips exist only for conventional runs, and only in stages
                    ' where UseIB marks an interaction. LoadWindexB chooses the wall that receives
                    ' the load, and a load of zero or less is skipped.
                    If DS.Stages(0).UseConventional Then
                        If UseIB(I) Then
                            ' LF is whatever WD_LEV10 holds at this point, so the strip can carry
                            ' the same factor as the right-wall uphill strips.
                            If LoadWindexB(I) = 0 And qBase(I) > 0 Then
                                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*9.3.c." & I & ": 2ND WALL INTERACTION, ADD NET VERTICAL STRESS (from conventional analysis) AT BASE OF RIGHT WALL AS STRIP ON LEFT WALL" & " STAGE " & I & vbCrLf
                                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "* Base load= " & Math.Round(qBase(I), 3) & ", at X= " & Math.Round(xBase(I), 3) & " with LF= " & WD_LEV10 & vbCrLf
                                ' Strip width is three times the distance from the base point to
                                ' the project's right edge. For example, Right = 50 and xBase = 40
                                ' give 30.
                                L = Math.Abs(Math.Round(3.0# * (DS.ProjectInfo.Right - xBase(I)), 3))
                                ' The strip starts at xBase minus the left wall's X and W, is
                                ' applied only in engine step I + 1, and acts at the right wall's
                                ' lowest elevation, EL's last entry.
                                WSTR = PAR_ADD_STRIP(ZOUT(0), I + 1, I + 1, xBase(I) - DS.MyWall(0).X - DS.MyWall(0).W, L, qBase(I) * WD_LEV10, DS.MyWall(1).EL(DS.MyWall(1).EL.GetUpperBound(0)), DS.Stages(0).STRIP_BETA)
                                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & WSTR
                                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
                            ElseIf LoadWindexB(I) = 1 And qBase(I) > 0 Then
                                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*9.3.c." & I & " 2ND WALL INTERACTION, ADD NET VERTICAL STRESS (from conventional analysis) AT BASE OF LEFT WALL AS STRIP ON RIGHT WALL " & " STAGE " & I & vbCrLf
                                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "* Base load= " & Math.Round(qBase(I), 3) & ", at X= " & Math.Round(xBase(I), 3) & " with LF= " & WD_LEV10 & vbCrLf
                                ' Mirror case: the width is three times the distance from the
                                ' project's left edge, the offset is measured from the right
                                ' wall's X, and the strip acts at the left wall's lowest
                                ' elevation.
                                L = Math.Abs(Math.Round(3.0# * (xBase(I) - DS.ProjectInfo.Left), 3))
                                WSTR = PAR_ADD_STRIP(ZOUT(1), I + 1, I + 1, DS.MyWall(1).X - xBase(I), L, qBase(I) * WD_LEV10, DS.MyWall(0).EL(DS.MyWall(0).EL.GetUpperBound(0)), DS.Stages(0).STRIP_BETA)
                                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & WSTR
                                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
                            End If

                        End If

                    End If
                Catch
                End Try
            Next
        End If
        ' The heading lines of section 10 are written even when comments are suppressed.
        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "****************************************************************" & vbCrLf
        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* 10: GENERATE ALL STEP/STAGES" & vbCrLf
        ' One step block per generated stage, in stage order. Within a block the left-wall
        ' commands come first, then the right-wall commands, then support removals, wall line
        ' loads and soil changes.
        For I = 0 To MAX_bu   'MAIN STEPS AND STAGES
            If Not OptionIgnoreComments Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "*****************************************************************" & vbCrLf

            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "*START DATA FOR STAGE: " & I & " Name: " & ST(I).Name & vbCrLf
            ' The step number written is the stage index itself, starting at 0.
            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "step " & I & " : " & ST(I).Name & vbCrLf
            If Not OptionIgnoreComments Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "setwall " & ZOUT(0) & vbCrLf
            ' Only when the left wall is inactive in some stage does AddParatieWallBeam run. It
            ' returns text only when the base beam's state changes at this stage.
            If DCheckB1 Then
                WSTR = ""
                WSTR = AddParatieWallBeam(DS.MyWall(0), ZOUT(0) & "_BEAM", I, TEMPCODE)
                If WSTR <> "" Then
                    If Not OptionIgnoreComments Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*Left base wall beam added or removed, change from previous stage" & vbCrLf
                    Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & WSTR & vbCrLf
                End If
            End If
            ' Reloads this stage's code factors, used for the earthquake test and for every load
            ' factor in the block.
            Try
                Return_TempUserCode(I, DS, SoilCodeIndex1, TempCode_DS)
            Catch
            End Try
            ' UseEQParatie starts from the left stage's EQ_Use and is cleared when the code's
            ' earthquake factor is 0. The right-wall part of the block also reads this value.
            UseEQParatie = False
            UseEQParatie = DS.Stages(I).EQ_Use
            If DS.Stages(I).EQ_Use Then
                If TempCode_DS.S(0).F_EQ = 0.0# Then
                    Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "*     Earthquake effects are ignored in the selected design approach because earthquake factor is 0" & vbCrLf
                    UseEQParatie = False
                End If
            End If
            If Not OptionIgnoreParatieCommentsB Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
            'add support that connect both walls if left and right wall are used
            If MyW.GetUpperBound(0) > 0 Then
                'ADD SUPPORTS BRACING BOTH WALLS
                If SNumB >= 0 Then
                    ' Struts between the walls are added in the stage recorded as their install
                    ' stage in Sbu_B.
                    If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*10.0.A: ADD SUPPORTS THAT BRACE BOTH WALLS" & vbCrLf
                    For J = 0 To SNumB
                        If Sbu_B(J) = I Then
                            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & TEMPCODE & "ADD " & S7F_B(J) & vbCrLf
                        End If
                    Next J
                    If Not OptionIgnoreParatieCommentsB Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
                End If
            End If
            'IMPORTANT CUT BEAM ELEMENTS
            If Not DS.Stages(I).WallIsActive Then
                ' An inactive left wall skips setwall and element changes here. Water and
                ' soil-parameter changes are still written below.
                If Not OptionIgnoreComments Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* LEFT WALL IS NOT ACTIVE SOME INPUT SKIPPED FOR THIS WALL, GEOMETRY AND SURFACE LOADS TO BE GENERATED" & vbCrLf
            Else
                If Not OptionIgnoreComments Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* DATA FOR LEFT WALL" & vbCrLf
                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "setwall " & ZOUT(0) & vbCrLf

                'ADD BEAMS  0 Index for left wall
                Try
                    WSTR = ""
                    ' Each left-wall element is checked every stage. AddParatieWallBeam returns
                    ' text only for an add or remove, and GenerateVariableThicknessCommand only
                    ' for a change of section.
                    For J = 0 To DS.WallElements.GetUpperBound(0)
                        If DS.WallElements(J).WallIndex = 0 Then
                            WSTR = ""
                            WSTR = DS.WallElements(J).AddParatieBeam("WEL_" & J, I, TEMPCODE)
                            If WSTR <> "" Then
                                If Not OptionIgnoreComments Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "* LEFT WALL ELEMENT " & J & " ADDED OR REMOVED" & vbCrLf
                                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & WSTR
                            End If
                            WSTR = ""
                            SSTR = ""
                            ' Uses the first-active-stage section and width found when the beams
                            ' were created, so thickness changes are measured against that
                            ' section.
                            WSTR = DS.WallElements(J).GenerateVariableThicknessCommand("WEL_" & J, I, WALL_SEC_I(J), wth(J), VeryTempSectionWidth(J), WallSections, MyI, SSTR, TEMPCODE, MC, MST)
                            If WSTR <> "" Then
                                If Not OptionIgnoreComments Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & SSTR & vbCrLf
                                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & WSTR
                            End If
                        End If
                    Next
                Catch
                End Try
            End If

            'UPDATE KA KP VALUES FOR LEFT WALL FOR THIS STAGE
            Try
                ' Layers are numbered from 1 to ParL1a's first bound. Each layer block writes only
                ' the non-empty notes, and notes 3 and 4 each bring notes 2 and 1 with them.
                If OptionIgnoreParatieCommentsB = False Then
                    Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "*10.a: DESCRIBE Kp, Ka Changes for this stage due to Defined Wall Friction, Slope or Strength Code Changes " & vbCrLf

                    For JJ = 1 To ParL1a.GetUpperBound(0)
                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* LAYER " & JJ & " Stage " & I & vbCrLf
                        If NoteL7(JJ, I) <> "" Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & NoteL7(JJ, I)
                        If NoteL3(JJ, I) <> "" Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & NoteL3(JJ, I) : Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & NoteL2(JJ, I)
                        If NoteL4(JJ, I) <> "" Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & NoteL4(JJ, I) : Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & NoteL1(JJ, I)
                        If NoteL5(I, JJ) <> "" Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & NoteL5(I, JJ)
                        If NoteL6(I, JJ) <> "" Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & NoteL6(I, JJ)
                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* END LAYER " & JJ & " Stage : " & I & vbCrLf
                    Next
                    Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* If Section 10.b is not specified then parameters are same as in previous stage." & vbCrLf
                    Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "*END 10.a" & vbCrLf & vbCrLf
                End If
            Catch
            End Try

            'GENERATE LAYER PROPERTIES FOR LEFT WALL
            Dim aErrormsg As String = TEMPCODE & TEMPCODE
            ' Returns the commands that change left-wall layer parameters in this stage. It
            ' compares the parameter arrays filled earlier, and aErrormsg supplies the indent.
            WSTR = PAR_GEN_CHANGES(I, UseLayerL, UseLayerStageL, MyB, _
            ParL1a, ParL1b, ParL1, ParL2a, ParL2b, ParL2, ParL3, _
                                    ParL3a, ParL3b, MySoils, ParL4d, ParL6, ParL4c, ParL5, ParL4b, ParL4a, _
                                    aErrormsg, ZOUT(0), ModL4, ModVL2, ModL3, ModL2, ModVL1, ModL1, ModL8, ModVL4, ModL7, ModL6, ModVL3, ModL5, MyS)

            If WSTR <> "" Then
                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*10b: START GENERATE SOIL PROPERTY CHANGE COMMANDS FOR STAGE" & vbCrLf
                If DS.UseRightWall Then If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*    Data for right wall will be specified in a different section" & vbCrLf
                If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*    These changes might be associated with the use of a Strength reduction code such as EUR 7" & vbCrLf
                If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*    or with the user changing from drained to undrained in this stage etc." & vbCrLf
                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & WSTR
                If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*10a: END GENERATING CHANGES FOR STAGE." & vbCrLf
                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
            End If
            Try
                ' Writes commands switching to weakened materials when DS.MAT_Changes calls for
                ' them in this stage.
                WSTR = PAR_AddWeakMaterialCommand(I, MAT_2, MAT_1, MAT_3, MAT_4, DS.MAT_Changes, MyI)
                If WSTR <> "" Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & WSTR & vbCrLf
            Catch
            End Try

            If Not DS.Stages(I).WallIsActive Then
                If Not OptionIgnoreComments Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* LEFT WALL IS NOT ACTIVE GEOMETRY AND SURFACE LOADS TO BE GENERATED" & vbCrLf
            Else
                'EXCAVATE TO NEW CUT LEVEL
                Try
                    ' The CUT elevation is written only for an active left wall whose stage uses
                    ' Zcut.
                    If ST(I).Use_Zcut Then
                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* User is using Zcut" & vbCrLf
                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "CUT " & ST(I).Zcut & vbCrLf & vbCrLf
                    End If
                Catch
                End Try

                'SET DRED FOR LEFT WALL
                Try
                    ' PAR_Generate_DRED_WALL returns the command in WSTR and its comment text in
                    ' SSTR. Both are written only when a command exists.
                    WSTR = PAR_Generate_DRED_WALL(DS.MyWall(0), DS.Stages(I), I, SSTR, TEMPCODE)
                    If WSTR <> "" Then
                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & SSTR
                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & WSTR & vbCrLf
                    End If
                Catch

                End Try

            End If
            If Not OptionIgnoreComments Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
            'ENTER WATER ELEVATION ON LEFT WALL WITH LEFT WALL EXCAVATION
            If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*10.1 Generate left wall water elevations for stage " & I & vbCrLf
            ' Water elevations for the left wall are written every stage, whether or not the wall
            ' is active, using the left groundwater data and DriveSide.
            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & PAR_ADD_GEOM_WATER(I, DS.Stages, True, GWT, DS.ProjectInfo, DS.MyWall(0), DriveSide, DS)
            ' Mode 3 also passes the flow-net pressures stored on the left wall, and mode 4 writes
            ' the user's pressure table.
            If GWT.Mode(I) = 3 Then
                If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* PASS WATER PRESSURE FROM FULL FLOW NET TO LEFT WALL" & vbCrLf
                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & PAR_ADD_UTAB_FromWallPressures(I, DS.MyWall(0), ST, ZOUT(0), DriveSide, DS)
            End If
            'UTAB CHANGES LEFT WALL FOR SPECIAL SEEPAGE
            If GWT.Mode(I) = 4 Then
                If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*10.1.2 ADD UTAB CUSTOM PRESSURES FOR LEFT WALL" & vbCrLf
                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & PAR_ADD_UTAB(I, ST, ZOUT(0), DriveSide, DS, TEMPCODE & TEMPCODE)
            End If
            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
            'ADD LEFT WALL SUPPORTS
            If Not DS.Stages(I).WallIsActive Then
            Else
                ' Left supports are added in the stage whose number equals their install stage in
                ' Sbu_L. For example, a support with Sbu_L = 2 is added only inside step 2.
                If SNumL >= 0 Then
                    If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*11: ADD LEFT WALL SUPPORTS " & vbCrLf
                    For J = 0 To SNumL
                        If Sbu_L(J) = I Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & TEMPCODE & "ADD " & S7F(J) & vbCrLf
                    Next J
                    Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
                    'ADD COMMANDS SUPPORT SECTION DOMINANT CUT IF NEEDED FOR EACH RELEVANT SUPPORT
                    WSTR = ""
                    ' Extra per-support commands for the stage, built from the same support lists
                    ' plus DS.Supports.
                    WSTR = PAR_GenerateVariableCapacityForSupports(I, S7F, Sbu_L, S7IN, BU_ACTIVE_SUPPORT, DS.Supports, TEMPCODE)
                    If WSTR <> "" Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & WSTR & vbCrLf
                End If
                'OBTAIN SEISMIC PRESSURES AND FORCES FROM GENERATED WOOD COMMANDS
                USE_EQK_M4 = False
                ' USE_EQK_M4 is recomputed for the stage and the left wall. It is True only for a
                ' flexible wall, seismic method 4 or 6, and an earthquake factor that is not zero.
                If UseEQParatie And ST(I).EQ_WallIsRigid = False Then
                    If ST(I).EQ_Method = 4 Or ST(I).EQ_Method = 6 Then
                        USE_EQK_M4 = True
                    End If
                End If
                If USE_EQK_M4 Then
                    Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
                    If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*12: ADD LEFT WALL SEISMIC PRESSURES BASED ON WOOD & EQK COMMANDS" & vbCrLf

                    'TempS RETURNS THE BST results for printing
                    TempS = ""
                    ' PAR_GEN_EQ returns the seismic commands in WSTR and summary text in TempS.
                    ' TempS is written first, followed by the automatic Ka/Kp change commands
                    ' built from ParL1a and ParL1b.
                    WSTR = PAR_GEN_EQ(ST(I), MyW(0), I, ZOUT(0), MyB, False, MySoils, TempCode_DS, DS.Water(0), MyI, TempS, DS, UseCustomLineMode, DriveSide, TEMPCODE)
                    Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & TempS & vbCrLf
                    Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & WSTR
                    'GENERATE CHANGE COMMANDS WITH AUTOMATIC SEISMIC METHOD
                    WSTR = PARATIE_GenerateAutomaticEQ_KaKP_ChangeCommands(I, MyW(0), DS.Stages(I), DS.Water(0), MyB, MySoils, MyI, _
                    ParL1a, ParL1b, TempCode_DS, DS, TEMPCODE, 0, UseCustomLineMode)
                    If WSTR <> "" Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & WSTR

                    Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
                End If
            End If
            '13: ADD OTHER SURCHARGES (I.E. NOT PROVIDED BY PARATIE SEISMIC OPTION)
            If Not UseZeroStage Then
                ' The whole external-surcharge part is skipped in zero-stage mode.
                If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*13.1: ADD LEFT WALL SURCHARGES NOT FROM LOADS DIRECTLY LOADING THE WALL" & vbCrLf
                If UseEQParatie And Not USE_EQK_M4 Then
                    If OptionIgnoreParatieCommentsB = False Then
                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*NOTE: SEISMIC PRESSURES ARE ADDED FOR THIS STAGE AS EXTERNAL PRESSURES, BASED ON CONVENTIONAL METHODS" & vbCrLf
                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*      DIRECTLY IN THE DLOAD COMMAND." & vbCrLf
                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*      HYDRODYNAMIC EFFECTS, IF ANY, ADDED SEPARATELY." & vbCrLf
                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
                    End If
                End If
                WSTR = ""
                ' Without the simplified strip method, external pressures come from the wall's own
                ' QpresI/QpresJ arrays. Field surcharges are written only when they change.
                If Not ST(0).STRIP_UseParatie Then
                    If DS.Stages(I).WallIsActive Then
                        If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*13.2.1: ADD LEFT WALL SURCHARGES CALCULATED OUTSIDE FROM PARATIE ENGINE" & vbCrLf
                        ' Each wall segment J runs from node J + 1 to node J. A "dload step" is
                        ' written when either end pressure is not zero, with elevations rounded to
                        ' 3 places and pressures to 4.
                        For J = 0 To MyW(0).Nd - 1
                            If MyW(0).QpresI(J + 1, I) <> 0.0# Or MyW(0).QpresJ(J, I) <> 0.0# Then
                                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & TEMPCODE & "dload step " & ZOUT(0) & " " & Math.Round(MyW(0).EL(J + 1), 3) & " " & Math.Round(MyW(0).QpresI(J + 1, I), 4) & " " & Math.Round(MyW(0).EL(J), 3) & " " & Math.Round(MyW(0).QpresJ(J, I), 4) & vbCrLf
                            End If
                        Next
                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf & vbCrLf
                    End If
                    ' For stages after 0, SSTR holds the previous stage's field-surcharge text, so
                    ' an unchanged surcharge is not written again.
                    If I >= 1 Then
                        SSTR = PAR_SURCHARGES_TO_FieldSurcharge(DS.Surcharges, DS.Stages(I - 1), I - 1, DS.MyWall(0), TRY1, TRY2, 0, DriveSide, DS, SoilCodeIndex1, True, DriveStageL(I - 1), TEMPCODE)
                    End If
                    WSTR = PAR_SURCHARGES_TO_FieldSurcharge(DS.Surcharges, DS.Stages(I), I, DS.MyWall(0), TRY1, TRY2, 0, DriveSide, DS, SoilCodeIndex1, True, DriveStageL(I), TEMPCODE)
                    ' The current surcharge text is written when it differs from the previous
                    ' stage's text, and always at stage 0.
                    If WSTR <> SSTR Or I = 0 Then
                        If Not OptionIgnoreParatieCommentsB Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "* Actual field surcharges are defined." & vbCrLf
                        ' When a surcharge existed in the previous stage but none exists now, a
                        ' zero surcharge is written instead. The order of its two surface
                        ' elevations depends on DriveSide.
                        If SSTR <> "" And WSTR = "" Then
                            Dim XFF1 As Double
                            If DriveSide = -1 Then
                                XFF1 = 0.0#
                                SSTR = PARATIE_ADD_Surcharge(XFF1, DS.Stages(I).SurfaceL(DS.Stages(I).SurfaceL.GetUpperBound(0)).Y, 0.0#, DS.Stages(I).SurfaceR(0).Y)
                            Else
                                XFF1 = 0.0#
                                SSTR = PARATIE_ADD_Surcharge(XFF1, DS.Stages(I).SurfaceR(0).Y, 0.0#, DS.Stages(I).SurfaceL(DS.Stages(I).SurfaceL.GetUpperBound(0)).Y)
                            End If
                            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & SSTR
                        Else
                            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & TEMPCODE & WSTR
                        End If
                    End If
                Else
                    Dim XFF1 As Double
                    ' Simplified strip method: the field-surcharge text is computed with the last
                    ' flag False. The wall's own pressures then cover only loads that do not fit
                    ' that method.
                    If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*13.2.1: ADD LEFT WALL SURCHARGES CALCULATED FROM PARATIE ENGINE" & vbCrLf
                    If DS.UseRightWall And DS.UserDrivingSide Then
                        If DriveSide <= 0 Then
                            XFF1 = 0.0#
                            WSTR = PARATIE_ADD_Surcharge(XFF1, DS.Stages(I).SurfaceL(DS.Stages(I).SurfaceL.GetUpperBound(0)).Y, 0.0#, DS.Stages(I).SurfaceR(0).Y)
                        Else
                            XFF1 = 0.0#
                            WSTR = PARATIE_ADD_Surcharge(XFF1, DS.Stages(I).SurfaceR(0).Y, 0.0#, DS.Stages(I).SurfaceL(DS.Stages(I).SurfaceL.GetUpperBound(0)).Y)
                        End If
                    ElseIf DS.Stages(I).SurfaceL(DS.Stages(I).SurfaceL.GetUpperBound(0)).Y < DS.Stages(I).SurfaceR(0).Y Then
                        XFF1 = 0.0#
                        WSTR = PARATIE_ADD_Surcharge(XFF1, DS.Stages(I).SurfaceR(0).Y, 0.0#, DS.Stages(I).SurfaceL(DS.Stages(I).SurfaceL.GetUpperBound(0)).Y)
                    Else
                        XFF1 = 0.0#
                        WSTR = PARATIE_ADD_Surcharge(XFF1, DS.Stages(I).SurfaceL(DS.Stages(I).SurfaceL.GetUpperBound(0)).Y, 0.0#, DS.Stages(I).SurfaceR(0).Y)
                    End If
                    ' Same change test as the other branch: previous versus current stage, with
                    ' stage 0 always written.
                    If I >= 1 Then
                        SSTR = PAR_SURCHARGES_TO_FieldSurcharge(DS.Surcharges, DS.Stages(I - 1), I - 1, DS.MyWall(0), TRY1, TRY2, 0, DriveSide, DS, SoilCodeIndex1, False, DriveStageL(I - 1), TEMPCODE)
                    End If

                    WSTR = PAR_SURCHARGES_TO_FieldSurcharge(DS.Surcharges, DS.Stages(I), I, DS.MyWall(0), TRY1, TRY2, 0, DriveSide, DS, SoilCodeIndex1, False, DriveStageL(I), TEMPCODE)

                    If WSTR <> SSTR Or I = 0 Then
                        If SSTR <> "" And WSTR = "" Then
                            If DriveSide = -1 Then
                                XFF1 = 0.0#
                                SSTR = PARATIE_ADD_Surcharge(XFF1, DS.Stages(I).SurfaceL(DS.Stages(I).SurfaceL.GetUpperBound(0)).Y, 0.0#, DS.Stages(I).SurfaceR(0).Y)
                            Else
                                XFF1 = 0.0#
                                SSTR = PARATIE_ADD_Surcharge(XFF1, DS.Stages(I).SurfaceR(0).Y, 0.0#, DS.Stages(I).SurfaceL(DS.Stages(I).SurfaceL.GetUpperBound(0)).Y)
                            End If
                            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & SSTR
                        Else
                            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & TEMPCODE & WSTR
                        End If
                    End If
                    If DS.Stages(I).WallIsActive Then
                        If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*13.2.1B: ADD LEFT WALL SURCHARGES CALCULATED OUTSIDE FROM PARATIE ENGINE, FOR LOADS NOT CONFORMING TO SIMPLIFIED APPROACH" & vbCrLf
                        'ADD LEFT WALL LOADS THAT DON"T CONFORM TO SIMPLIFIED PARATIE APPROACH
                        For J = 0 To MyW(0).Nd - 1
                            If MyW(0).QpresI(J + 1, I) <> 0.0# Or MyW(0).QpresJ(J, I) <> 0.0# Then
                                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & TEMPCODE & "dload step " & ZOUT(0) & " " & Math.Round(MyW(0).EL(J + 1), 3) & " " & Math.Round(MyW(0).QpresI(J + 1, I), 4) & " " & Math.Round(MyW(0).EL(J), 3) & " " & Math.Round(MyW(0).QpresJ(J, I), 4) & vbCrLf
                            End If
                        Next
                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf & vbCrLf
                        ' Without method 4 or 6, the full conventional seismic pressures EQI/EQJ
                        ' are written. With it, only the hydrodynamic part EQIw/EQJw is written,
                        ' because the soil seismic part came from PAR_GEN_EQ.
                        If UseEQParatie Then
                            If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*13.2.2: ADD LEFT WALL SEISMIC CALCULATED AS EXTERNAL OUTSIDE FROM PARATIE ENGINE" & vbCrLf
                            If USE_EQK_M4 Then
                                If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*13.2.2: ONLY HYDRODYNAMIC LOADS, IF ANY, ARE ADDED AS EXTERNAL PRESSURES." & vbCrLf
                            End If
                            If Not USE_EQK_M4 Then
                                For J = 0 To MyW(0).Nd - 1
                                    If MyW(0).EQI(J + 1, I) <> 0.0# Or MyW(0).EQJ(J, I) <> 0.0# Then
                                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & TEMPCODE & "dload step " & ZOUT(0) & " " & Math.Round(MyW(0).EL(J + 1), 3) & " " & Math.Round(MyW(0).EQI(J + 1, I), 4) & " " & Math.Round(MyW(0).EL(J), 3) & " " & Math.Round(MyW(0).EQJ(J, I), 4) & vbCrLf
                                    End If
                                Next
                            Else
                                For J = 0 To MyW(0).Nd - 1
                                    If MyW(0).EQIw(J + 1, I) <> 0.0# Or MyW(0).EQJw(J, I) <> 0.0# Then
                                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & TEMPCODE & "dload step " & ZOUT(0) & " " & Math.Round(MyW(0).EL(J + 1), 3) & " " & Math.Round(MyW(0).EQIw(J + 1, I), 4) & " " & Math.Round(MyW(0).EL(J), 3) & " " & Math.Round(MyW(0).EQJw(J, I), 4) & vbCrLf
                                    End If
                                Next
                            End If
                        End If
                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
                    End If
                End If

                If DS.Stages(I).WallIsActive Then
                    Try
                        WD_LEV10 = 1.0#
                        If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*13.3: ADD WALL SURCHARGES THAT ARE DIRECTLY ON THE LEFT WALL" & vbCrLf
                        ' Only surcharges placed on the left wall and active in this stage are
                        ' written. Each is scaled by the factor LoadFactor_StripSurcharge computes
                        ' from the stage's code and Drive10R(I).
                        For J = 0 To DS.Surcharges.GetUpperBound(0)
                            If DS.Surcharges(J).IsOnWall And DS.Surcharges(J).WallIndex = 0 Then
                                If DS.Surcharges(J).IsActive(I) Then
                                    WD_LEV10 = 1.0#
                                    WD_LEV10 = LoadFactor_StripSurcharge(I, DS.Surcharges(J), J, DS, DS.Stages(I), TempCode_DS, 0, Generate_PARAGEN_FILE_NEW, Drive10R(I), TempCode_DS.S(0).UseGlobalMultiplierInParatie, TempCode_DS.S(0).F_DriveEarth, TEMPCODE)
                                    WSTR = PAR_AddWallSurcharge(DS.Surcharges(J), TEMPCODE, I, ZOUT(0), WD_LEV10)
                                    Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & WSTR
                                End If
                            End If
                        Next
                        If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*13.3: END ADDING WALL SURCHARGES ON LEFT WALL" & vbCrLf
                    Catch
                    End Try

                    'IMPACT STRESSES FROM RIGHT WALL ON LEFT WALL
                    If DS.UseRightWall Then
                        ' When this stage's interaction load targets the left wall, a linear
                        ' pressure is written. It goes from -PIbot at ZIbot to 0 at ZItop.
                        If UseIB(I) And LoadWindexB(I) = 0 Then
                            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*13.4: ADD IMPACT STRESSES FROM RIGHT WALL ON LEFT WALL" & vbCrLf
                            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*      these stresses are calculated from conventional methods, use negative bottom pressure for direction with Impact Factor= " & Math.Round(ImpactF(I), 3) & vbCrLf
                            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & TEMPCODE & "dload step " & ZOUT(0) & " " & Math.Round(ZIbot(I), 4) & " " & Math.Round(-PIbot(I), 5) & " " & Math.Round(ZItop(I), 4) & " " & 0 & vbCrLf
                            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
                        End If
                    End If
                End If

            End If

            'MOMENT LOADS FOR LEFT WALL
            If Not DS.Stages(I).WallIsActive Then GoTo SKIPSTAGE1234L

            ' Moment loads of the left wall are written only for an active wall. Each load formats
            ' itself with this stage's code case.
            Try
                For J = 0 To DS.MomentLoads.GetUpperBound(0)
                    If DS.MomentLoads(J).WallIndex = 0 Then
                        WSTR = ""
                        WSTR = DS.MomentLoads(J).Return_ParatieString(I, ZOUT, TempCode_DS.S(0))
                        If WSTR <> "" Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & WSTR
                    End If
                Next J
            Catch
            End Try
            If Not OptionIgnoreComments Then
                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "* END DATA FOR LEFT WALL  " & vbCrLf
                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
            End If
SKIPSTAGE1234L:
            '14: ENTER DATA FOR RIGHT WALL WALL
            If MyW.GetUpperBound(0) > 0 Then
                If OptionIgnoreParatieCommentsB = False Then
                    Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*********************************************************" & vbCrLf
                    Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*14: DATA FOR RIGHT WALL WALL" & vbCrLf
                End If
                ' setwall Rightwall is written every stage, even when the right wall is inactive,
                ' so the water and parameter commands that follow apply to it.
                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "setwall " & ZOUT(1) & vbCrLf
                If Not DS.StagesR(I).WallIsActive Then

                    If Not OptionIgnoreComments Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* RIGHT WALL IS NOT ACTIVE, ALL BEAM INPUT SKIPPED FOR THIS WALL, GEOM & WATER GENERATED" & vbCrLf

                Else
                    ' Base-beam changes for the right wall are checked only when it is active and
                    ' was inactive in some stage.
                    If DCheckB2 Then
                        WSTR = ""
                        WSTR = AddParatieWallBeam(DS.MyWall(1), ZOUT(1) & "_BEAM", I, TEMPCODE)
                        If WSTR <> "" Then
                            If Not OptionIgnoreComments Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*Right base wall beam added or removed, change from previous stage" & vbCrLf
                            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & WSTR & vbCrLf
                        End If
                    End If
                End If

                'SOIL COMMANDS RIGHTWALL
                Try
                    ' Same note layout as section 10.a, from the right-wall note arrays.
                    If Not OptionIgnoreParatieCommentsB Then
                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "*14.a: DESCRIBE Kp, Ka Changes for this stage due to Defined Wall Friction, Slope or Strength Code Changes for the 2nd wall" & vbCrLf

                        For JJ = 1 To ParR1a.GetUpperBound(0)
                            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* LAYER " & JJ & " Stage " & I & vbCrLf
                            If NoteR7(JJ, I) <> "" Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & NoteR7(JJ, I)
                            If NoteR3(JJ, I) <> "" Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & NoteR3(JJ, I) : Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & NoteR2(JJ, I)
                            If NoteR4(JJ, I) <> "" Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & NoteR4(JJ, I) : Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & NoteR1(JJ, I)
                            If NoteR5(I, JJ) <> "" Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & NoteR5(I, JJ)
                            If NoteR6(I, JJ) <> "" Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & NoteR6(I, JJ)
                            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* END LAYER " & JJ & " Stage : " & I & vbCrLf
                        Next
                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* If Section 14.b is not specified then parameters are same as in previous stage for the 2nd wall." & vbCrLf
                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "*END 14.a" & vbCrLf & vbCrLf
                    End If
                Catch
                End Try

                ' The right wall's parameter changes are measured against MyB or, with a separate
                ' right boring, MyBoringR, and use the MySR soil prefix.
                If Not MyUseBoringR Then
                    'GENERATE LAYER PROPERTIES FOR RIGHT WALL
                    WSTR = PAR_GEN_CHANGES(I, UseLayerR, UseLayerStageR, MyB, _
                    ParR1a, ParR1b, ParR1, ParR2a, ParR2b, ParR2, ParR3, _
                                    ParR3a, ParR3b, MySoils, ParR4d, ParR6, ParR4c, ParR5, ParR4b, ParR4a, _
                                    TEMPCODE & TEMPCODE, ZOUT(1), ModR4, ModVR2, ModR3, ModR2, ModVR1, ModR1, ModR8, ModVR4, ModR7, ModR6, ModVR3, ModR5, MySR)
                Else
                    WSTR = PAR_GEN_CHANGES(I, UseLayerR, UseLayerStageR, MyBoringR, _
                    ParR1a, ParR1b, ParR1, ParR2a, ParR2b, ParR2, ParR3, _
                                    ParR3a, ParR3b, MySoils, ParR4d, ParR6, ParR4c, ParR5, ParR4b, ParR4a, _
                                    TEMPCODE & TEMPCODE, ZOUT(1), ModR4, ModVR2, ModR3, ModR2, ModVR1, ModR1, ModR8, ModVR4, ModR7, ModR6, ModVR3, ModR5, MySR)
                End If
                If WSTR <> "" Then
                    If OptionIgnoreParatieCommentsB = False Then
                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*14b: START GENERATE SOIL PROPERTY CHANGE COMMANDS FOR STAGE, FOR 2nd WALL" & vbCrLf
                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*    These changes might be associated with the use of a Strength reduction code such as EUR 7" & vbCrLf
                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*    or with the user changing from drained to undrained in this stage etc." & vbCrLf
                    End If
                    Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & WSTR
                    If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*14a: END GENERATING CHANGES FOR STAGE." & vbCrLf
                    Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
                End If
                ' Variable commands for slabs and struts joining both walls are written only when
                ' both walls are active in this stage.
                If Not DS.StagesR(I).WallIsActive Or Not DS.Stages(I).WallIsActive Then
                Else
                    Try
                        If S7F_B.GetUpperBound(0) >= 0 Then
                            WSTR = ""
                            WSTR = PAR_GenerateVariableForSlabsStruts(I, S7F_B, Sbu_B, S7IN_B, BU_ACTIVE_SUPPORT_B, DS.Supports, TEMPCODE)
                            If WSTR <> "" Then
                                If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*14c: Generate variable commands for slabs and trus elements that connect both walls" & vbCrLf
                                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & WSTR & vbCrLf
                            End If
                        End If
                    Catch
                    End Try
                End If

                'BEAMS
                If Not DS.StagesR(I).WallIsActive Then GoTo SKIPSTAGE1234567CHANGES
                ' Right-wall elements follow the same per-stage add, remove and thickness-change
                ' checks as the left wall's, with names WER_J.
                Try
                    WSTR = ""
                    For J = 0 To DS.WallElements.GetUpperBound(0)
                        If DS.WallElements(J).WallIndex = 1 Then
                            WSTR = ""
                            WSTR = DS.WallElements(J).AddParatieBeam("WER_" & J, I, TEMPCODE)
                            If WSTR <> "" Then
                                If Not OptionIgnoreComments Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "* RIGHT WALL ELEMENT " & J & " ADDED OR REMOVED" & vbCrLf
                                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & WSTR
                            End If

                            WSTR = ""
                            SSTR = ""
                            WSTR = DS.WallElements(J).GenerateVariableThicknessCommand("WER_" & J, I, WALL_SEC_I(J), wth(J), VeryTempSectionWidth(J), WallSections, MyI, SSTR, TEMPCODE, MC, MST)
                            If WSTR <> "" Then
                                If Not OptionIgnoreComments Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & SSTR & vbCrLf
                                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & WSTR
                            End If
                        End If
                    Next
                Catch
                End Try
                Try
                    ' Same reduction command as for the left wall, built from the right wall and
                    ' its stage.
                    WSTR = PAR_Generate_DRED_WALL(DS.MyWall(1), DS.StagesR(I), I, SSTR, TEMPCODE)
                    If WSTR <> "" Then
                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & SSTR
                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & WSTR & vbCrLf
                    End If
                Catch

                End Try
SKIPSTAGE1234567CHANGES:
                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
                'WATER RIGHT WALL
                If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*14.1 Generate right wall water elevations for stage " & I & vbCrLf
                ' Right-wall water uses DS.Water(1) and DriveSideR, including flow-net and custom
                ' pressure tables in modes 3 and 4.
                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & PAR_ADD_GEOM_WATER(I, DS.StagesR, False, DS.Water(1), DS.ProjectInfo, DS.MyWall(1), DriveSideR, DS)
                If DS.Water(1).Mode(I) = 3 Then
                    If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "* PASS WATER PRESSURE FROM FULL FLOW NET TO RIGHT WALL" & vbCrLf
                    Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & PAR_ADD_UTAB_FromWallPressures(I, DS.MyWall(1), DS.StagesR, ZOUT(1), DriveSideR, DS)
                End If
                'UTAB CHANGES RIGHTwall FOR SPECIAL SEEPAGE
                If DS.Water(1).Mode(I) = 4 Then
                    If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*14.1.2 ADD UTAB CUSTOM PRESSURES FOR RIGHT WALL" & vbCrLf
                    Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & PAR_ADD_UTAB(I, DS.StagesR, ZOUT(1), DriveSideR, DS, TEMPCODE & TEMPCODE)
                End If

                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
                'ADD SUPPORTS
                If Not DS.StagesR(I).WallIsActive Then
                Else
                    ' Right supports are added in the stage matching Sbu_R, followed by their
                    ' per-stage capacity commands.
                    If SNumR >= 0 Then
                        If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*15.1: ADD RIGHT WALL SUPPORTS " & vbCrLf
                        For J = 0 To SNumR
                            If Sbu_R(J) = I Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & TEMPCODE & "ADD " & S7F_R(J) & vbCrLf
                        Next J
                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
                        'ADD COMMANDS SUPPORT SECTION DOMINANT CUT IF NEEDED FOR EACH RELEVANT SUPPORT
                        WSTR = ""
                        WSTR = PAR_GenerateVariableCapacityForSupports(I, S7F_R, Sbu_R, S7IN_R, BU_ACTIVE_SUPPORT_R, DS.Supports, TEMPCODE)
                        If WSTR <> "" Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & WSTR & vbCrLf
                    End If
                    '16: ADD SEISMIC PRESSURES
                    USE_EQK_M4 = False
                    ' The right wall's seismic test uses the left stage's UseEQParatie together
                    ' with the right stage's method and rigidity.
                    If UseEQParatie And DS.StagesR(I).EQ_WallIsRigid = False Then
                        If DS.StagesR(I).EQ_Method = 4 Or DS.StagesR(I).EQ_Method = 6 Then
                            USE_EQK_M4 = True
                        End If
                    End If
                    If USE_EQK_M4 Then
                        If OptionIgnoreParatieCommentsB = False Then
                            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*16: ADD LEFT WALL SEISMIC PRESSURES BASED ON WOOD & EQK COMMANDS" & vbCrLf
                            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "* ADD RIGHT WALL SEISMIC PRESSURES BASED ON WOOD & EQK COMMANDS" & vbCrLf
                            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "* HYDRODYNAMIC EFFECTS, IF ANY, ADDED SEPARATELY." & vbCrLf
                        End If
                        'TempS RETURNS THE BST results for printing
                        TempS = ""

                        ' The seismic commands use the right wall's own boring when one exists,
                        ' otherwise the shared MyB.
                        If Not MyUseBoringR Then
                            WSTR = PAR_GEN_EQ(DS.StagesR(I), MyW(1), I, ZOUT(1), MyB, True, MySoils, TempCode_DS, DS.Water(1), MyI, TempS, DS, UseCustomLineMode, DriveSideR, TEMPCODE)
                            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TempS & vbCrLf
                            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & WSTR
                            WSTR = PARATIE_GenerateAutomaticEQ_KaKP_ChangeCommands(I, MyW(1), DS.StagesR(I), DS.Water(1), MyB, MySoils, MyI, _
                            ParR1a, ParR1b, TempCode_DS, DS, TEMPCODE, 1, UseCustomLineMode)
                        Else
                            WSTR = PAR_GEN_EQ(DS.StagesR(I), MyW(1), I, ZOUT(1), MyBoringR, True, MySoils, TempCode_DS, DS.Water(1), MyI, TempS, DS, UseCustomLineMode, DriveSideR, TEMPCODE)
                            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TempS & vbCrLf
                            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & WSTR
                            WSTR = PARATIE_GenerateAutomaticEQ_KaKP_ChangeCommands(I, MyW(1), DS.StagesR(I), DS.Water(1), MyBoringR, MySoils, MyI, _
                            ParR1a, ParR1b, TempCode_DS, DS, TEMPCODE, 1, UseCustomLineMode)
                        End If

                        If WSTR <> "" Then
                            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & WSTR
                        End If
                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
                    End If
                End If

                '17: ADD OTHER SURCHARGES (I.E. NOT PROVIDED BY PARATIE SEISMIC OPTION)
                If Not UseZeroStage Then
                    ' The same surcharge rules as for the left wall, but tested on
                    ' DS.StagesR(0).STRIP_UseParatie and using TRY3/TRY4 and DriveStageR.
                    Dim XRF1 As Double
                    If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*17.1: ADD RIGHT WALL SURCHARGES NOT FROM LOADS DIRECTLY LOADING THE WALL" & vbCrLf
                    If DS.StagesR(I).EQ_Use And Not USE_EQK_M4 Then

                        If OptionIgnoreParatieCommentsB = False Then
                            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*NOTE: SEISMIC PRESSURES ARE ADDED FOR THIS STAGE, BASED ON CONVENTIONAL METHODS" & vbCrLf
                            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*      DIRECTLY IN THE DLOAD COMMAND." & vbCrLf
                            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
                        End If
                    End If
                    If Not DS.StagesR(0).STRIP_UseParatie Then
                        If DS.StagesR(I).WallIsActive Then
                            If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*17.2.1: ADD RIGHT WALL SURCHARGES CALCULATED OUTSIDE FROM PARATIE ENGINE" & vbCrLf
                            For J = 0 To MyW(1).Nd - 1
                                If MyW(1).QpresI(J + 1, I) <> 0.0# Or MyW(1).QpresJ(J, I) <> 0.0# Then
                                    Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & TEMPCODE & "dload step " & ZOUT(1) & " " & Math.Round(MyW(1).EL(J + 1), 3) & " " & Math.Round(MyW(1).QpresI(J + 1, I), 4) & " " & Math.Round(MyW(1).EL(J), 3) & " " & Math.Round(MyW(1).QpresJ(J, I), 4) & vbCrLf
                                End If
                            Next
                            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
                        End If
                        ' SSTR is cleared first, so at stage 0 the comparison uses an empty
                        ' previous text.
                        SSTR = ""
                        If I >= 1 Then
                            SSTR = PAR_SURCHARGES_TO_FieldSurcharge(DS.Surcharges, DS.StagesR(I - 1), I - 1, DS.MyWall(1), TRY3, TRY4, 1, DriveSideR, DS, SoilCodeIndex1, True, DriveStageR(I - 1), TEMPCODE)
                        End If
                        WSTR = PAR_SURCHARGES_TO_FieldSurcharge(DS.Surcharges, DS.StagesR(I), I, DS.MyWall(1), TRY3, TRY4, 1, DriveSideR, DS, SoilCodeIndex1, True, DriveStageR(I), TEMPCODE)
                        If WSTR <> SSTR Or I = 0 Then
                            If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "* Actual field surcharges are defined for right wall." & vbCrLf
                            If SSTR <> "" And WSTR = "" Then
                                If DriveSideR = -1 Then
                                    XRF1 = 0.0#
                                    SSTR = PARATIE_ADD_Surcharge(XRF1, DS.StagesR(I).SurfaceL(DS.StagesR(I).SurfaceL.GetUpperBound(0)).Y, 0.0#, DS.StagesR(I).SurfaceR(0).Y)
                                Else
                                    XRF1 = 0.0#
                                    SSTR = PARATIE_ADD_Surcharge(XRF1, DS.StagesR(I).SurfaceR(0).Y, 0.0#, DS.StagesR(I).SurfaceL(DS.StagesR(I).SurfaceL.GetUpperBound(0)).Y)
                                End If
                                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & SSTR
                            Else
                                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & TEMPCODE & WSTR
                            End If
                        End If
                    Else
                        If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*17.2.1: ADD RIGHT WALL SURCHARGES CALCULATED FROM PARATIE ENGINE" & vbCrLf
                        ' Without a user-set driving side, the zero surcharge's elevation order
                        ' follows which surface is lower in this stage.
                        If Not DS.UserDrivingSide Then
                            If DS.StagesR(I).SurfaceL(DS.StagesR(I).SurfaceL.GetUpperBound(0)).Y < DS.StagesR(I).SurfaceR(0).Y Then
                                XRF1 = 0.0#
                                WSTR = PARATIE_ADD_Surcharge(XRF1, DS.StagesR(I).SurfaceR(0).Y, 0.0#, DS.StagesR(I).SurfaceL(DS.StagesR(I).SurfaceL.GetUpperBound(0)).Y)
                            Else
                                XRF1 = 0.0#
                                WSTR = PARATIE_ADD_Surcharge(XRF1, DS.StagesR(I).SurfaceL(DS.StagesR(I).SurfaceL.GetUpperBound(0)).Y, 0.0#, DS.StagesR(I).SurfaceR(0).Y)
                            End If
                        Else
                            ' With a user-set side, only -1 or 1 build a surcharge. Any other
                            ' DriveSideR value leaves WSTR as it was, and that text is then
                            ' overwritten just below.
                            Select Case DriveSideR
                                Case -1
                                    XRF1 = 0.0#
                                    WSTR = PARATIE_ADD_Surcharge(XRF1, DS.StagesR(I).SurfaceL(DS.StagesR(I).SurfaceL.GetUpperBound(0)).Y, 0.0#, DS.StagesR(I).SurfaceR(0).Y)
                                Case 1
                                    XRF1 = 0.0#
                                    WSTR = PARATIE_ADD_Surcharge(XRF1, DS.StagesR(I).SurfaceR(0).Y, 0.0#, DS.StagesR(I).SurfaceL(DS.StagesR(I).SurfaceL.GetUpperBound(0)).Y)
                            End Select
                        End If
                        SSTR = ""
                        If I >= 1 Then
                            SSTR = PAR_SURCHARGES_TO_FieldSurcharge(DS.Surcharges, DS.StagesR(I - 1), I - 1, DS.MyWall(1), TRY3, TRY4, 1, DriveSideR, DS, SoilCodeIndex1, False, DriveStageR(I - 1), TEMPCODE)
                        End If
                        WSTR = PAR_SURCHARGES_TO_FieldSurcharge(DS.Surcharges, DS.StagesR(I), I, DS.MyWall(1), TRY3, TRY4, 1, DriveSideR, DS, SoilCodeIndex1, False, DriveStageR(I), TEMPCODE)
                        'GENERATE STRIP LOADS FOR SITUATIONS WHERE FIELD SURCHARGE NOT WORKING!
                        If WSTR <> SSTR Or I = 0 Then
                            If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "* Actual field surcharges are defined for right wall." & vbCrLf
                            If SSTR <> "" And WSTR = "" Then
                                If DriveSideR = -1 Then
                                    XRF1 = 0.0#
                                    SSTR = PARATIE_ADD_Surcharge(XRF1, DS.StagesR(I).SurfaceL(DS.StagesR(I).SurfaceL.GetUpperBound(0)).Y, 0.0#, DS.StagesR(I).SurfaceR(0).Y)
                                Else
                                    XRF1 = 0.0#
                                    SSTR = PARATIE_ADD_Surcharge(XRF1, DS.StagesR(I).SurfaceR(0).Y, 0.0#, DS.StagesR(I).SurfaceL(DS.StagesR(I).SurfaceL.GetUpperBound(0)).Y)
                                End If
                                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & SSTR
                            Else
                                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & TEMPCODE & WSTR
                            End If
                        End If

                        'OTHER LOADS RIGHT WALL IF USING PARATIE ALGORITHM
                        If DS.StagesR(I).WallIsActive Then
                            ' Loads on the right wall that do not conform to the simplified method
                            ' are written as dload segments, with the same seismic split as the
                            ' left wall.
                            If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*17.2.1B: ADD RIGHT WALL SURCHARGES CALCULATED OUTSIDE FROM PARATIE ENGINE, FOR LOADS NOT CONFORMING TO PARATIE APPROACH" & vbCrLf
                            For J = 0 To MyW(1).Nd - 1
                                If MyW(1).QpresI(J + 1, I) <> 0.0# Or MyW(1).QpresJ(J, I) <> 0.0# Then
                                    Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & TEMPCODE & "dload step " & ZOUT(1) & " " & Math.Round(MyW(1).EL(J + 1), 3) & " " & Math.Round(MyW(1).QpresI(J + 1, I), 4) & " " & Math.Round(MyW(1).EL(J), 3) & " " & Math.Round(MyW(1).QpresJ(J, I), 4) & vbCrLf
                                End If
                            Next

                            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
                            If UseEQParatie Then
                                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*17.2.2: ADD RIGHT WALL SEISMIC CALCULATED AS EXTERNAL OUTSIDE FROM PARATIE ENGINE" & vbCrLf
                                If USE_EQK_M4 Then
                                    If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*17.2.2: ONLY HYDRODYNAMIC LOADS, IF ANY, ARE ADDED AS EXTERNAL PRESSURES." & vbCrLf
                                End If
                                If Not USE_EQK_M4 Then
                                    For J = 0 To MyW(1).Nd - 1
                                        If MyW(1).EQI(J + 1, I) <> 0.0# Or MyW(1).EQJ(J, I) <> 0.0# Then
                                            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & TEMPCODE & "dload step " & ZOUT(1) & " " & Math.Round(MyW(1).EL(J + 1), 3) & " " & Math.Round(MyW(1).EQI(J + 1, I), 4) & " " & Math.Round(MyW(1).EL(J), 3) & " " & Math.Round(MyW(1).EQJ(J, I), 4) & vbCrLf
                                        End If
                                    Next
                                Else
                                    For J = 0 To MyW(1).Nd - 1
                                        If MyW(1).EQIw(J + 1, I) <> 0.0# Or MyW(1).EQJw(J, I) <> 0.0# Then
                                            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & TEMPCODE & "dload step " & ZOUT(1) & " " & Math.Round(MyW(1).EL(J + 1), 3) & " " & Math.Round(MyW(1).EQIw(J + 1, I), 4) & " " & Math.Round(MyW(1).EL(J), 3) & " " & Math.Round(MyW(1).EQJw(J, I), 4) & vbCrLf
                                        End If
                                    Next
                                End If
                            End If
                        End If

                    End If

                    ' Surcharges on the right wall are written only for an active right wall. They
                    ' are scaled with the right stage's factors and Drive10L(I).
                    If DS.StagesR(I).WallIsActive Then
                        Try
                            If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*17.3: ADD WALL SURCHARGES THAT ARE DIRECTLY ON RIGHT WALL" & vbCrLf
                            For J = 0 To DS.Surcharges.GetUpperBound(0)
                                If DS.Surcharges(J).IsOnWall And DS.Surcharges(J).WallIndex = 1 Then
                                    If DS.Surcharges(J).IsActive(I) Then
                                        WD_LEV10 = 1.0#
                                        WD_LEV10 = LoadFactor_StripSurcharge(I, DS.Surcharges(J), J, DS, DS.StagesR(I), TempCode_DS, 0, Generate_PARAGEN_FILE_NEW, Drive10L(I), TempCode_DS.S(0).UseGlobalMultiplierInParatie, TempCode_DS.S(0).F_DriveEarth, TEMPCODE)
                                        WSTR = PAR_AddWallSurcharge(DS.Surcharges(J), TEMPCODE, I, ZOUT(1), WD_LEV10)
                                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & WSTR
                                    End If
                                End If
                            Next
                            If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*17.3  END ADDING WALL SURCHARGES ON RIGHT WALL" & vbCrLf
                        Catch
                        End Try

                        If DS.UseRightWall Then
                            ' The right wall receives the same interaction pressure as in section
                            ' 13.4, but with +PIbot at ZIbot.
                            If UseIB(I) And LoadWindexB(I) = 1 Then
                                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*17.4: ADD IMPACT STRESSES FROM LEFT WALL ON RIGHT WALL" & vbCrLf
                                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*      these stresses are calculated from conventional methods with Impact Factor= " & Math.Round(ImpactF(I), 3) & vbCrLf
                                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & TEMPCODE & "dload step " & ZOUT(1) & " " & Math.Round(ZIbot(I), 4) & " " & Math.Round(PIbot(I), 5) & " " & Math.Round(ZItop(I), 4) & " " & 0 & vbCrLf
                                Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
                            End If
                        End If
                    End If

                End If

                'MOMENT LOADS FOR RIGHT WALL
                If Not DS.StagesR(I).WallIsActive Then GoTo SKIPSTAGE1234567walllinesR
                ' Moment loads of the right wall are written only for an active right wall.
                Try
                    For J = 0 To DS.MomentLoads.GetUpperBound(0)
                        If DS.MomentLoads(J).WallIndex = 1 Then
                            WSTR = ""
                            WSTR = DS.MomentLoads(J).Return_ParatieString(I, ZOUT, TempCode_DS.S(0))
                            If WSTR <> "" Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & WSTR
                        End If
                    Next J
                Catch
                End Try
SKIPSTAGE1234567walllinesR:
            End If


            '19: EXAMINE IF ANY SUPPORTS ARE REMOVED (ITREMOVE)
            '20: ADD ANY NODE LOADS
            '21: ADD SOIL CONDITION CHANGES RELATED TO LAYER PARAMETERS
            'START SECTION 19: EXAMINE IF ANY SUPPORTS ARE REMOVED (ITREMOVE)
            If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*19.1 EXAMINE IF SUPPORTS ARE REMOVED FOR LEFT WALL" & vbCrLf
            'LEFT WALL WALL ONLY
            If SNumL >= 0 Then
                ' Supports whose removal stage S7IN equals this stage are removed. setwall is
                ' written once, before the first removal. For example, two removals in stage 3
                ' give one setwall and two REMOve lines.
                CounterSRIX = -1
                For J = 0 To SNumL
                    If S7IN(J) = I Then
                        CounterSRIX = CounterSRIX + 1
                        If CounterSRIX = 0 Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & TEMPCODE & "setwall " & ZOUT(0) & vbCrLf
                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & TEMPCODE & "REMOve " & S7F(J) & vbCrLf
                    End If
                Next J
            End If

            'Remove supports for right wall 19.2.1 RIGHT WALL WALL ONLY
            If MyW.GetUpperBound(0) > 0 Then
                If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*19.2.1 EXAMINE IF SUPPORTS ARE REMOVED FOR RIGHT WALL" & vbCrLf
                ' Right-wall removals follow the same rule, using S7IN_R.
                If SNumR >= 0 Then
                    CounterSRIX = -1
                    For J = 0 To SNumR
                        If S7IN_R(J) = I Then
                            CounterSRIX = CounterSRIX + 1
                            If CounterSRIX = 0 Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & TEMPCODE & "setwall " & ZOUT(1) & vbCrLf
                            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & TEMPCODE & "REMOve " & S7F_R(J) & vbCrLf
                        End If
                    Next J
                End If
                'REMOVE STRUTS CONNECTING BOTH WALLS 19.2.2
                If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*19.2.2 EXAMINE IF SUPPORTS ARE REMOVED FOR BOTH WALLS" & vbCrLf
                ' Struts between the walls are removed in their S7IN_B stage. setwall names the
                ' right wall before the first one.
                If SNumB >= 0 Then
                    CounterSRIX = -1
                    For J = 0 To SNumB
                        If S7IN_B(J) = I Then
                            CounterSRIX = CounterSRIX + 1
                            If CounterSRIX = 0 Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & TEMPCODE & "setwall " & ZOUT(1) & vbCrLf
                            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & TEMPCODE & "REMOve " & S7F_B(J) & vbCrLf
                        End If
                    Next J
                End If
            End If
            If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "* 19: END SUPPORT REMOVAL" & vbCrLf
            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf

            'START SECTION 20: ADD ANY NODE LOADS
            If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*20: ADD LATERAL LINE LOADS PLACED DIRECTLY ON WALL" & vbCrLf

            ' Line loads on a wall and active in this stage are written as point loads. The wall
            ' name is ZOUT indexed by the load's WallIndex, and Px is multiplied by the stage's
            ' line-load factor.
            Try
                For J = 0 To DS.LineLoads.GetUpperBound(0)
                    If DS.LineLoads(J).IsActive(I) And DS.LineLoads(J).IsOnWall Then
                        WD_LEV10 = 1.0#
                        ' A WallIndex of 0 or below takes the left stage's factor with Drive10R.
                        ' Index 1 takes the right stage's factor with Drive10L.
                        If DS.LineLoads(J).WallIndex <= 0 Then
                            WD_LEV10 = LoadFactor_LineLoad(I, DS.LineLoads(J), J, DS, DS.Stages(I), TempCode_DS, 0, Generate_PARAGEN_FILE_NEW, Drive10R(I), TempCode_DS.S(0).UseGlobalMultiplierInParatie, TempCode_DS.S(0).F_DriveEarth, TEMPCODE)
                        ElseIf DS.LineLoads(J).WallIndex = 1 Then
                            WD_LEV10 = LoadFactor_LineLoad(I, DS.LineLoads(J), J, DS, DS.StagesR(I), TempCode_DS, 0, Generate_PARAGEN_FILE_NEW, Drive10L(I), TempCode_DS.S(0).UseGlobalMultiplierInParatie, TempCode_DS.S(0).F_DriveEarth, TEMPCODE)
                        End If
                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & TEMPCODE & "load step " & ZOUT(DS.LineLoads(J).WallIndex) & " " & DS.LineLoads(J).Z(I) & " 1 " & DS.LineLoads(J).Px(I) * WD_LEV10 & vbCrLf
                    End If
                Next
            Catch

            End Try
            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf

            'START SECTION 21: ADD SOIL CONDITION CHANGES RELATED TO LAYER PARAMETERS
            Try
                ' Without a separate right boring, one set of soil-change commands is built for
                ' the "L" layers. With two walls the same text is written twice, once under each
                ' setwall.
                If Not MyUseBoringR Then
                    WSTR = PAR_GenerateSoilChangeCommands(DS.Soil_Changes, UseLayerL, MyB, MySoil_LayerIndexesL, I, MyI.UnitSystem, TEMPCODE & TEMPCODE, MyS)
                    If WSTR <> "" Then
                        If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*23: GENERATE SOIL CHANGE COMMANDS, AS DEFINED DIRECTLY BY USER" & vbCrLf
                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "setwall " & ZOUT(0) & vbCrLf
                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & WSTR
                        If DS.UseRightWall Then
                            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
                            If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "* Redefine for right wall change commands" & vbCrLf
                            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "setwall " & ZOUT(1) & vbCrLf
                            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & WSTR
                        End If
                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
                    End If
                Else

                    ' With a separate right boring, each wall's changes are built from its own
                    ' boring, layer indexes, prefix and layer-line index list from the custom-line
                    ' step.
                    WSTR = PAR_GenerateSoilChangeCommandsLayerLinesIndex(DS.Soil_Changes, UseLayerL, MyB, MySoil_LayerIndexesL, I, MyI.UnitSystem, TEMPCODE & TEMPCODE, MyS, MySoil_Left)
                    If WSTR <> "" Then
                        If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*23.A: GENERATE SOIL CHANGE COMMANDS, AS DEFINED DIRECTLY BY USER FOR LEFT WALL" & vbCrLf
                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "setwall " & ZOUT(0) & vbCrLf
                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & WSTR
                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
                    End If

                    WSTR = PAR_GenerateSoilChangeCommandsLayerLinesIndex(DS.Soil_Changes, UseLayerR, MyBoringR, MySoil_LayerIndexesR, I, MyI.UnitSystem, TEMPCODE & TEMPCODE, MySR, MySoil_Right)
                    If WSTR <> "" Then
                        If OptionIgnoreParatieCommentsB = False Then Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "*23.B: GENERATE SOIL CHANGE COMMANDS, AS DEFINED DIRECTLY BY USER FOR RIGHT WALL" & vbCrLf
                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & TEMPCODE & "setwall " & ZOUT(1) & vbCrLf
                        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & WSTR
                    End If
                    Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf
                End If

            Catch

            End Try

            ' ENDSTEP closes the step block. The following star lines are comments.
            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "ENDSTEP" & vbCrLf
            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "*END DATA FOR STAGE " & I & " NAME: " & ST(I).Name & vbCrLf
            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "***************************************************************" & vbCrLf
            Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & vbCrLf

        Next I

        ' The script ends with the language setting and two comment lines.
        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "set country english" & vbCrLf
        Generate_PARAGEN_FILE_NEW = Generate_PARAGEN_FILE_NEW & "*" & vbCrLf & "*"

    End Function

End Module
