' Builds command text for a wall analysis: STRIP commands for strip surcharges over all stages,
' one SURCHARGE field line per stage, beam commands for a user-defined wall, and per-stage
' "change" commands for soil parameters. PAR_SURCHARGES_TO_STRIP fills pressure, elevation and
' wall-distance arrays indexed by surcharge and stage. It then passes them to
' PAR_GenStripsFromAllStages, which merges runs of identical stages into single STRIP lines. The
' two soil-change generators match each SOIL_CHANGE active at the stage to a layer number and hand
' it to a PAR_CHANGEcommand_* formatter chosen by parameter type. Most functions swallow
' exceptions and return Nothing rather than an empty string when no text was produced.
Imports System.Drawing.Drawing2D

Partial Module MOD_PARATIE

    ''' <summary>
    ''' Walks every surcharge in S, keeping those not on the wall that belong to wall Windex or to
    ''' no wall (-1). It drops the surface-to-wall strips that PAR_SURCHARGES_TO_FieldSurcharge
    ''' picks up under the same Lfactor/Rfactor tests. For each survivor it fills F, Z and xf per
    ''' stage, then appends the STRIP text from PAR_GenStripsFromAllStages. The return type is
    ''' Object because there is no As clause, and the result is Nothing when no text was gathered.
    ''' </summary>
    Function PAR_SURCHARGES_TO_STRIP(ByRef S() As Surcharge, ByRef ST() As Stage, ByRef MyW As Wall, ByVal Windex As Integer, ByVal Wname As String, ByVal Lfactor As Double, ByVal Rfactor As Double, ByRef DS As DesignSection, ByRef SoilCodeIndex1 As Integer, ByRef MyB As Boring, ByRef MySoils() As Soil, ByRef DR_side() As Integer, ByRef MySpaceS As String)

        Dim i As Integer
        Dim cycle As Integer
        Dim gID As Integer
        Dim N As Integer
        Dim S1 As String

        Dim F(,) As Double      'surcharge pressure (surcharge , stage)
        Dim Z(,) As Double      'surcharge elevation (surcharge , stage)
        Dim LABEL As String     'strip commands of all surcharges

        ' The strip angle is read from stage 0 only and the same BETA is written into every STRIP
        ' line of every stage.
        Dim BETA As Double = DS.Stages(0).STRIP_BETA
        Dim XR As Double        'strip offset factor from ST() to MyW().X

        Dim SoilCode1 As New General_SoilCode
        ' Gives SoilCode1 a one-element S array so that SoilCode1.S(0) can be indexed when its
        ' multiplier flags are passed to LoadFactor_StripSurcharge.
        ReDim SoilCode1.S(0)

        Dim LoadFactor As Double = 1                  '------------------AASHTO LRFD UPDATE

        Dim nStage As Integer
        ' Every per-stage array here is indexed 0 To nStage, so DR_side must hold at least nStage
        ' + 1 entries.
        nStage = ST.GetUpperBound(0)
        Dim bf() As Double
        Dim xf(,) As Double     'distance of strip to wall (surcharge , stage)
        ' An exception ends the surcharge loop, and the Catch is empty, so whatever text LABEL
        ' already holds is still returned.
        Try
            '-----------------------------------------------------------------------------------------
            'Save strip surcharges
            '-----------------------------------------------------------------------------------------
            gID = S.GetUpperBound(0)        'start at end of global array

            ' The arrays are sized by the global surcharge index so that index i matches S(i);
            ' entries for skipped surcharges stay zero and are never read.
            ReDim F(gID, nStage)
            ReDim Z(gID, nStage)
            ReDim bf(gID)
            ReDim xf(gID, nStage)

            For i = 0 To gID                                   '02-02-2017 .. include the splitting of multiple strips in array
                '-----------------------------------------------------------------------------------------
                If S(i).IsOnWall Then Continue For
                '-----------------------------------------------------------------------------------------

                If (S(i).WallIndex = Windex) Or (S(i).WallIndex = -1) Then '03-01-2023 added -1 for global strips .. could still be within coverage of wall
                    i = i
                Else
                    ' Surcharges tied to another wall are ignored here.
                    Continue For
                End If

                '----------------------------------------------------------------------------------------
                'Check if strip starts or ends at wall, (paratie bug) (max option 14-03-2018), and set flags to ignore
                '----------------------------------------------------------------------------------------
                If Lfactor < 0 Then
                    ' With a negative Lfactor, only a strip spanning exactly from the left surface
                    ' start to the wall X is skipped, comparing positions rounded to 5 decimals.
                    ' The field surcharge routine counts the same strip in its left load.
                    If Math.Round(S(i).X(0), 5) = Math.Round(ST(0).SurfaceL(0).X, 5) And Math.Round(S(i).X(1), 5) = Math.Round(MyW.X, 5) Then Continue For
                Else
                    ' XR is reused here as the horizontal distance from the first left surface
                    ' point to the wall.
                    XR = MyW.X - ST(0).SurfaceL(0).X
                    ' Example: wall X = 20, SurfaceL(0).X = 0, Lfactor = 0.5 gives XR = 20 and a
                    ' threshold of 10. A strip from 5 to 20 is skipped as a field load, while one
                    ' from 12 to 20 stays a STRIP.
                    If S(i).X(0) <= MyW.X - Lfactor * XR And Math.Round(S(i).X(1), 5) = Math.Round(MyW.X, 5) Then Continue For
                End If
                If Rfactor < 0 Then
                    ' With a negative Rfactor, a strip skipped on the right must cover the whole
                    ' right surface, from its first to its last point.
                    If Math.Round(S(i).X(0), 5) = Math.Round(ST(0).SurfaceR(0).X, 5) And Math.Round(S(i).X(1), 5) = Math.Round(ST(0).SurfaceR(ST(0).SurfaceR.GetUpperBound(0)).X, 5) Then Continue For

                Else
                    XR = ST(0).SurfaceR(ST(0).SurfaceR.GetUpperBound(0)).X - ST(0).SurfaceR(0).X              'setback distance for wall at X(1) position of surcharge
                    ' Example: right surface from 22 to 42 and Rfactor = 0.5 give XR = 20 and a
                    ' threshold of 32. A strip starting at 22 and ending at 35 is left to the
                    ' field surcharge, while one ending at 30 stays a STRIP.
                    If Math.Round(S(i).X(0), 5) = Math.Round(ST(0).SurfaceR(0).X, 5) And S(i).X(1) >= ST(0).SurfaceR(0).X + XR * Rfactor Then Continue For
                End If

                ' Absolute value, so the strip width does not depend on which end is listed first.
                bf(i) = Math.Abs(S(i).X(0) - S(i).X(1))
                ' Each stage gets its own temporary soil code, load factor, pressure, elevation
                ' and distance.
                For cycle = 0 To nStage
                    '-------------------------------------------------------------------------------------------
                    'note: temporary usercode is loaded - as there are some variations due to slope definition
                    '-----------------------------------------------------
                    Return_TempUserCode(cycle, DS, SoilCodeIndex1, SoilCode1)

                    '-----------------------------------
                    LoadFactor = 1                       '################ AASHTO LOAD UPDATED

                    ' The factor returned here scales this stage's averaged pressure just below,
                    ' and the wall side for this stage comes from DR_side(cycle).
                    LoadFactor = LoadFactor_StripSurcharge(cycle, S(i), i, DS, ST(cycle), SoilCode1, 0, LABEL, DR_side(cycle), SoilCode1.S(0).UseGlobalMultiplierInParatie, SoilCode1.S(0).F_DriveEarth, MySpaceS)           '0= passive paratie

                    ' Pressure is the mean of the two end pressures times the load factor.
                    ' Example: end pressures 10 and 20 with a factor of 1.5 give F = 22.5.
                    F(i, cycle) = 0.5 * (S(i).qZ(0, cycle) + S(i).qZ(1, cycle)) * LoadFactor
                    ' Elevation is the mean of the two end elevations for this stage, and it is
                    ' not factored.
                    Z(i, cycle) = 0.5 * (S(i).Z(0, cycle) + S(i).Z(1, cycle))

                    'Calculate length of strip to wall..
                    If DR_side(cycle) = -1 Then                 'Paratie on left side
                        ' -1 marks the strip as lying on the wrong side of the wall for this
                        ' stage. PAR_GenStripsFromAllStages treats any negative distance as
                        ' inactive.
                        xf(i, cycle) = -1
                        ' On the left side both ends must lie at or left of the wall, and the
                        ' distance runs from the nearer (right) end to the wall X. Example: wall X
                        ' = 20 and strip 12 to 16 give xf = 4.
                        If S(i).X(0) <= MyW.X And S(i).X(1) <= MyW.X Then xf(i, cycle) = MyW.X - Math.Max(S(i).X(0), S(i).X(1))
                    Else
                        xf(i, cycle) = -1
                        ' On the right side the distance is measured from the back face X + W.
                        ' Example: X = 20, W = 0.6 and strip 25 to 30 give xf = 25 − 20.6 = 4.4.
                        If S(i).X(0) >= Math.Round(MyW.X + MyW.W, 3) And S(i).X(1) >= MyW.X Then xf(i, cycle) = Math.Min(S(i).X(0), S(i).X(1)) - MyW.X - MyW.W
                    End If
                    ' Rounding to 3 decimals means the exact distance comparison in
                    ' PAR_GenStripsFromAllStages sees stages with the same geometry as equal.
                    xf(i, cycle) = Math.Round(xf(i, cycle), 3)
                Next
                '----------------------------------
                S1 = ""

                ' xf holds each stage's side and distance. A negative value suppresses the strip
                ' on that stage.
                S1 = PAR_GenStripsFromAllStages(S(i), Wname, i, nStage, xf, bf(i), F, Z, BETA, MySpaceS)

                '----------------------------------
                LABEL = LABEL & S1
            Next
        Catch EX As Exception
        End Try

        ' When no surcharge produced text, the function result is left as Nothing.
        If LABEL <> "" Then PAR_SURCHARGES_TO_STRIP = LABEL
    End Function

    ''' <summary>
    ''' Turns one surcharge's per-stage pressure and elevation into STRIP commands, one per run of
    ''' consecutive active stages with unchanged values, on stages where xf(i, stage) is not
    ''' negative. Returns Nothing when no such stage is active.
    ''' </summary>
    Function PAR_GenStripsFromAllStages(ByRef S As Surcharge, ByRef Wname As String, ByRef i As Integer, ByRef nS As Integer, ByRef xf(,) As Double, ByRef bf As Double, ByRef qF(,) As Double, ByRef zF(,) As Double, ByRef BETA As Double, ByRef tempSpace As String) As String

        Dim AllStages = False
        Dim S1 As String = ""

        ' This comment line is written regardless of OptionIgnoreParatieCommentsB, when xf is
        ' negative on every stage.
        Dim xfMax As Double = -1
        ' Starts at -1, so xfMax stays negative only if every stage's distance for this surcharge
        ' is negative.
        For c As Integer = 0 To nS
            xfMax = Math.Max(xfMax, xf(i, c))
        Next
        If xfMax < 0 Then          'strip surcharge not applied to wall
            PAR_GenStripsFromAllStages = PAR_GenStripsFromAllStages & "* Strip surcharge not active on any stage " & vbCrLf
            Exit Function
        End If


        Dim cycle As Integer
        Dim cycleSTR As String
        Dim qOld As Double
        Dim zOld As Double
        Dim END_STAGE As Integer
        Dim START_STAGE As Integer

        '----------------------------------
        For cycleEx = 0 To nS
            'Create array of strips over all load and excavation stages
            If S.IsActive(cycleEx) And xf(i, cycleEx) >= 0 Then

                ' Opens a run at the first stage that is both active and on the wall's side,
                ' remembering its pressure and elevation for comparison.
                qOld = qF(i, cycleEx)
                zOld = zF(i, cycleEx)
                START_STAGE = cycleEx
                ' END_STAGE defaults to the last stage and is only narrowed when the run breaks
                ' before the end.
                END_STAGE = nS

                'Search for change in pressure and elevation
                For cycle = cycleEx + 1 To nS
                    ' A run ends at the first inactive stage or at the first change in distance
                    ' (a negative one included), pressure or elevation. Values are compared
                    ' exactly, so any difference in the averaged numbers starts a new strip.
                    If Not S.IsActive(cycle) Then Exit For
                    If xf(i, cycle) <> xf(i, cycleEx) Then Exit For
                    If qF(i, cycle) <> qOld Then Exit For
                    If zF(i, cycle) <> zOld Then Exit For
                Next

                ' The inner For leaves cycle at nS + 1 when no break occurs; this also happens
                ' when cycleEx is already nS and the inner loop body never runs. Because the run
                ' reaches the last stage, the outer loop is left as well.
                If cycle > nS Then
                    'no change up to the last stage
                    cycleSTR = PAR_ADD_STRIP(Wname, START_STAGE + 1, END_STAGE + 1, xf(i, START_STAGE), bf, qOld, zOld, BETA)
                    ' Each STRIP line is prefixed with the caller's indentation string.
                    S1 = S1 & tempSpace & cycleSTR
                    Exit For
                End If

                '----------------------------------
                END_STAGE = cycle - 1
                ' Stage numbers are written 1-based. Example: with stages 0 to 4, where stage 2
                ' changes pressure, the first STRIP covers stages 1 to 2. The outer counter is
                ' then moved back so the next pass starts the new run at stage 2.
                cycleSTR = PAR_ADD_STRIP(Wname, START_STAGE + 1, END_STAGE + 1, xf(i, START_STAGE), bf, qOld, zOld, BETA)
                S1 = S1 & tempSpace & cycleSTR

                '----------------------------------
                cycleEx = cycle - 1
            End If
        Next
        '----------------------------------


        If S1 <> "" Then PAR_GenStripsFromAllStages = S1

    End Function

    ''' <summary>
    ''' Emits one beam command per user beam segment that reaches below the wall top, using material
    ''' name USER_&lt;index&gt;_U. Each beam's inertia per spacing is turned into an equivalent
    ''' thickness D.
    ''' </summary>
    Function PAR_GENERATE_CustomWall(ByRef W As Wall, ByRef mat As String, ByVal Estandard As Double, ByVal Wname As String, ByVal MyU As Integer) As String

        Dim k As Integer
        Dim cycle As Integer
        Dim S1 As String
        Dim ERC1 As String
        Dim ERC2 As String
        Dim EBEND_Stnd As Double
        Dim D As Double
        Dim Ztop As Double
        Dim Zbot As Double
        Dim PMATN As String
        Dim Bm2Mat As String

        ' This is the default bending stiffness constant. It is replaced when MyU is 2 or more.
        EBEND_Stnd = 4.8225308641975306E-05

        If MyU >= 2 Then
            ' For MyU of 2 or more, the constant becomes 1 / (100 · ratio)^4, where ratio is
            ' UnitConvert(1).Dx divided by UnitConvert(MyU − 1).Dx.
            EBEND_Stnd = 1 / (100 * UnitConvert(1).Dx / UnitConvert(MyU - 1).Dx) ^ 4            'convert metric standard value to user units..
        End If
        '----------------------------------
        For k = 0 To W.UserBeams.GetUpperBound(0)
            ' End-release codes map 0 to "00", 1 to "10", 2 to "01" and 3 to "11". Any other value
            ' leaves ERC1 (and ERC2 below) holding the previous beam's string, or Nothing for the
            ' first beam.
            Select Case W.UserBeams(k).ERC1
                Case 0
                    ERC1 = "00"
                Case 1
                    ERC1 = "10"
                Case 2
                    ERC1 = "01"
                Case 3
                    ERC1 = "11"
            End Select
            Select Case W.UserBeams(k).ERC2
                Case 0
                    ERC2 = "00"
                Case 1
                    ERC2 = "10"
                Case 2
                    ERC2 = "01"
                Case 3
                    ERC2 = "11"
            End Select

            ' D = (12 · I · E / S)^(1/3), the thickness of a solid section with the same inertia
            ' per unit spacing. Example: when 12 · I · EBEND_Stnd / W.S equals 8, D = 2.
            D = (12 * W.UserBeams(k).I * EBEND_Stnd / W.S) ^ (1 / 3)

            PMATN = "USER_" & W.UserBeams(k).UserMatIndex & "_U"

            ' Beams whose top lies at or below the wall toe (Top − L) produce no command.
            If W.UserBeams(k).Ztop > W.Top - W.L Then           'only beams with top below the top of wall projection
                Ztop = Math.Min(W.UserBeams(k).Ztop, W.Top)
                ' The top is clipped to the wall top. The bottom computed here is then replaced
                ' just below, so each segment runs down to the next beam's top, and the last beam
                ' runs down to the toe.
                Zbot = Math.Max(W.UserBeams(k).Zbot, W.Top - W.L)
                ' Example: Top = 0, L = 10 and beam tops 0 and −4 give segments −4 to 0 and −10 to
                ' −4.
                If k = W.UserBeams.GetUpperBound(0) Then
                    Zbot = W.Top - W.L
                Else
                    Zbot = Math.Max(W.UserBeams(k + 1).Ztop, W.Top - W.L)
                End If
                '----------------------------------
                S1 = PAR_GEN_BEAM((Wname & "_" & k), Wname, Zbot, Ztop, PMATN, D, ERC1, ERC2, W.IsSlave)
                '----------------------------------
                Bm2Mat = Bm2Mat & S1

            End If

        Next
        '----------------------------------
        If Bm2Mat <> "" Then
            ' With no qualifying beams the result stays Nothing.
            PAR_GENERATE_CustomWall = Bm2Mat
        End If

    End Function

    ''' <summary>
    ''' For stage MyN, sums the factored pressures of surcharges that run from a surface edge to the
    ''' wall on each side, and averages their elevations. It adds any slab vertical stress found at
    ''' the surface points beside the wall. It returns one SURCHARGE line, optionally preceded by
    ''' comment lines, ordered by the final side.
    ''' </summary>
    Function PAR_SURCHARGES_TO_FieldSurcharge(ByRef S() As Surcharge, ByRef ST As Stage, ByRef MyN As Integer, ByRef MyW As Wall, ByVal Lfactor As Double, ByVal Rfactor As Double, ByVal Windex As Integer, ByRef DR_SideFinal As Integer, ByRef DS As DesignSection, ByRef SoilCode1 As Integer, ByRef IncludeOnlyActualFieldSurchargesB As Boolean, ByVal DR_Side As Integer, ByRef MySpaceS As String)
        Dim i As Integer
        Dim cycle As Integer
        Dim gID As Integer
        Dim N As Integer
        Dim sThis As String
        Dim qL As Double, qR As Double                    'line loads on left and right side of excavation
        Dim zL As Double, zR As Double                    'load elevations on left and right side of excavation
        Dim LABEL As String
        Dim SURFACE1 As Boolean = False
        Dim X_MULT As Double                          'multiplier for x factor (BETA etc..)
        Dim myNote As String
        Dim XR As Double        'strip offset factor from ST() to MyW().X
        Dim LoadFactor As Double = 1                  '------------------AASHTO LRFD UPDATE
        Dim LSL As Integer = 0
        Dim LSR As Integer = 0

        Dim TempSoilCode As New General_SoilCode
        ReDim TempSoilCode.S(0)

        N = ST.SurfaceL.GetUpperBound(0)    'find last point in array
        ' When the last left surface point and the first right surface point share the same Y, the
        ' side passed in is replaced by DR_SideFinal.
        If ST.SurfaceL(N).Y = ST.SurfaceR(0).Y Then DR_Side = DR_SideFinal      'have to correct for when first and last surfaces are flat (16-12-2024)

        Dim sIndent As String = "     "
        Dim DYL As Double
        Dim DYR As Double
        Dim qL1 As Double
        Dim qR1 As Double
        Dim AX1 As Double
        Dim AX2 As Double
        Dim A1 As Boolean = False
        Dim A2 As Boolean = False

        Try

            '-----------------------------------------------------------------------------------------
            'Save field surcharges
            '-----------------------------------------------------------------------------------------
            Return_TempUserCode(MyN, DS, SoilCode1, TempSoilCode)          'note: temp user code loaded to TempSoilCode

            ' With no surcharge array the sums stay zero, but the slab check below still runs.
            If S IsNot Nothing Then
                gID = S.GetUpperBound(0)        'start at end of global array

                qL = 0              'add loads
                zL = 0              'add loads
                qR = 0              'add loads
                zR = 0              'add loads

                ' cycle fixes the stage column read from qZ and Z for every surcharge.
                cycle = MyN
                '----------------------------------------------------------------------------------------
                'Get sum of all line surcharges
                '----------------------------------------------------------------------------------------
                For i = 0 To gID                                   '02-02-2017 .. include the splitting of multiple strips in array
                    '-----------------------------------------------------------------------------------------
                    If S(i).IsOnWall Or S(i).IsActive(MyN) = False Then Continue For
                    '-------------------------------------------------------------------------------------------
                    '###################### AASHTO LOAD UPDATE
                    '---------------------------------
                    LoadFactor = 1
                    ' The load factor is evaluated for each surcharge active at this stage before
                    ' the wall filter, using the temporary soil code loaded above.
                    LoadFactor = LoadFactor_StripSurcharge(MyN, S(i), i, DS, ST, TempSoilCode, 0, LABEL, DR_Side, TempSoilCode.S(0).UseGlobalMultiplierInParatie, TempSoilCode.S(0).F_DriveEarth, MySpaceS)           '0= passive paratie


                    ' Keeps surcharges of this wall or of no wall (-1); nested single-line Ifs
                    ' skip the rest.
                    If S(i).WallIndex <> Windex Then If S(i).WallIndex <> -1 Then Continue For
                    ' In this mode only field surcharges on the surface that span the whole left
                    ' or right surface count. Their elevation is taken from the surface point
                    ' beside the wall, not from the surcharge.
                    If IncludeOnlyActualFieldSurchargesB Then
                        If S(i).IsFieldSurcharge = False Then Continue For
                        If S(i).IsSurface = False Then Continue For
                        ' On the left, the wall-side end is end 1, so qZ(1) supplies the pressure.
                        If Math.Round(S(i).X(0), 5) = Math.Round(ST.SurfaceL(0).X, 5) And Math.Round(S(i).X(1), 5) = Math.Round(ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).X, 5) Then   'surcharge from surface to wall on left side
                            qL = qL + S(i).qZ(1, cycle) * LoadFactor
                            SURFACE1 = True
                            LSL = LSL + 1
                            zL = zL + ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y
                        ElseIf Math.Round(S(i).X(0), 5) = Math.Round(ST.SurfaceR(0).X, 5) And Math.Round(S(i).X(1), 5) = Math.Round(ST.SurfaceR(ST.SurfaceR.GetUpperBound(0)).X, 5) Then   'surcharge from surface to wall on right side
                            ' On the right, the wall-side end is end 0, so qZ(0) and the first
                            ' right surface point's Y are used.
                            qR = qR + S(i).qZ(0, cycle) * LoadFactor
                            SURFACE1 = True
                            LSR = LSR + 1
                            zR = zR + ST.SurfaceR(0).Y
                        End If
                    Else
                        '-------------------------------------------------------------------------------------
                        'line surcharge from backfill surface to wall on left side
                        '-------------------------------------------------------------------------------------
                        If Lfactor < 0 Then
                            ' Same test as in PAR_SURCHARGES_TO_STRIP, so a strip counted here is
                            ' left out of the STRIP commands.
                            If Math.Round(S(i).X(0), 5) = Math.Round(ST.SurfaceL(0).X, 5) And Math.Round(S(i).X(1), 5) = Math.Round(MyW.X, 5) Then   'surcharge applied.. passive side gets surface loads only
                                qL = qL + S(i).qZ(1, cycle) * LoadFactor
                                zL = zL + S(i).Z(1, cycle)
                                SURFACE1 = True
                                LSL = LSL + 1
                                ' A surcharge already counted on the left is not tested against
                                ' the right side.
                                Continue For
                            End If
                        Else
                            XR = MyW.X - ST.SurfaceL(0).X          'setback distance of wall to left surface X location
                            ' Example: wall X = 20, left surface start 0 and Lfactor 0.5 give a
                            ' threshold of 10, so a strip from 4 to 20 is counted here.
                            If S(i).X(0) <= MyW.X - Lfactor * XR And Math.Round(S(i).X(1), 5) = Math.Round(MyW.X, 5) Then   'surcharge applied.. passive side gets surface loads ie assume never apply to the wall  (Aug 2006)
                                qL = qL + S(i).qZ(1, cycle) * LoadFactor
                                zL = zL + S(i).Z(1, cycle)
                                SURFACE1 = True
                                LSL = LSL + 1
                                Continue For
                            End If
                        End If

                        '--------------------------------------------------------------------------------------
                        'line surcharge from backfill surface to wall on right side
                        '--------------------------------------------------------------------------------------
                        If Rfactor < 0 Then
                            ' When the strip does not cover the whole right surface, nothing is
                            ' added.
                            If Math.Round(S(i).X(0), 5) = Math.Round(ST.SurfaceR(0).X, 5) And Math.Round(S(i).X(1), 5) = Math.Round(ST.SurfaceR(ST.SurfaceR.GetUpperBound(0)).X, 5) Then   'surcharge from surface to wall on right side
                                qR = qR + S(i).qZ(0, cycle) * LoadFactor
                                zR = zR + S(i).Z(0, cycle)
                                SURFACE1 = True
                                LSR = LSR + 1
                            Else
                                'invalid
                            End If
                        Else
                            XR = ST.SurfaceR(ST.SurfaceR.GetUpperBound(0)).X - ST.SurfaceR(0).X          'setback distance of wall to right surface X location
                            ' Same threshold as the right-side STRIP test, with XR measured along
                            ' the right surface from its first to its last point.
                            If Math.Round(S(i).X(0), 5) = Math.Round(ST.SurfaceR(0).X, 5) And S(i).X(1) >= ST.SurfaceR(0).X + XR * Rfactor Then   'surcharge from surface to wall on right side
                                qR = qR + S(i).qZ(0, cycle) * LoadFactor
                                zR = zR + S(i).Z(0, cycle)
                                SURFACE1 = True
                                LSR = LSR + 1
                            Else
                                'invalid
                            End If
                        End If
                        '-------------
                    End If
                Next
            End If
            '----------------------------------
            DYL = ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y
            ' The surface points beside the wall on each side are where the slab stress is sampled
            ' and where slab loads are placed.
            DYR = ST.SurfaceR(0).Y
            AX1 = ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).X
            AX2 = ST.SurfaceR(0).X

            ' myNote is passed in and later written into the comment text of the slab branch.
            qL1 = Slab_VerticalStressAtXZ(MyN, AX1, DYL, DS, TempSoilCode, myNote, sIndent)          'used to be pStage
            qR1 = Slab_VerticalStressAtXZ(MyN, AX2, DYR, DS, TempSoilCode, myNote, sIndent)          'used to be pStage

            ' A side counts as carrying a slab only when its vertical stress is strictly positive.
            If qL1 > 0 Then A1 = True
            If qR1 > 0 Then A2 = True
            If A1 = False And A2 = False Then       '---- original condition .. no slab
                If SURFACE1 Then
                    ' Pressures are summed but elevations are averaged by count. Example: two left
                    ' loads at elevations 10 and 8 give zL = 9.
                    If LSL <> 0 Then zL = zL * (1 / LSL)    'average elevation of the loads
                    If LSR <> 0 Then zR = zR * (1 / LSR)
                    ' A side of zero or less puts the left values first in the SURCHARGE line; a
                    ' positive side puts the right values first.
                    If DR_Side <= 0 Then
                        sThis = PARATIE_ADD_Surcharge(qL, zL, qR, zR)
                    Else
                        sThis = PARATIE_ADD_Surcharge(qR, zR, qL, zL)
                    End If
                    ' OptionIgnoreParatieCommentsB is shared module state. When it is off, a
                    ' comment line and LABEL are placed before the command.
                    If OptionIgnoreParatieCommentsB = False Then
                        sThis = "* Field surcharge applied " & vbCrLf & LABEL & vbCrLf & sThis & vbCrLf
                    End If
                Else
                    ' No matching surcharge and no slab leave sThis empty, so the function returns
                    ' Nothing.
                    sThis = ""
                End If
            Else            'if slab is present then add loads from slab
                ' In the slab branch a SURCHARGE line is always written, even when no surcharge
                ' matched.
                If LSL <> 0 Then zL = zL * (1 / LSL)    'average elevation of the loads
                If LSR <> 0 Then zR = zR * (1 / LSR)

                If A1 Then
                    qL = qL + qL1       'changed in V29.0
                    ' With a slab on this side, the elevation is forced to the surface beside the
                    ' wall and the averaged load elevation is discarded.
                    zL = DYL       'assume at surface
                End If
                If A2 Then
                    qR = qR + qR1
                    zR = DYR       'assume at surface
                End If
                ' When comments are off, sThis is still Nothing here; the & concatenation below
                ' treats it as an empty string.
                If OptionIgnoreParatieCommentsB = False Then
                    sThis = sIndent & "* Field surcharge applied that also includes factored slab loads, note: surcharge elevations set to surface elevation at walls." & vbCrLf
                    sThis = sThis & sIndent & myNote
                End If
                If DR_Side <= 0 Then
                    sThis = sThis & sIndent & PARATIE_ADD_Surcharge(qL, zL, qR, zR) & vbCrLf
                Else
                    sThis = sThis & sIndent & PARATIE_ADD_Surcharge(qR, zR, qL, zL) & vbCrLf
                End If
            End If
            '----------------------------------
        Catch ex As Exception
        End Try
        '----------------------------------

        If sThis <> "" Then
            ' If an exception was raised before sThis was set, the result is Nothing.
            PAR_SURCHARGES_TO_FieldSurcharge = sThis
        End If
    End Function

    ''' <summary>
    ''' Formats "SURCHARGE q zq qs zs" followed by a line break. The &amp; operator converts the
    ''' numbers using the current culture's number format.
    ''' </summary>
    Function PARATIE_ADD_Surcharge(ByRef q As Double, ByVal zq As Double, ByVal qs As Double, ByVal zs As Double) As String
        Dim cDIR As String
        '-------------------------------------------------------------------------------------
        'assume direction towards right
        '-------------------------------------------------------------------------------------
        Dim st1 As String = "SURCHARGE " & q & " " & zq & " " & qs & " " & zs & vbCrLf
        Return st1
    End Function


    ''' <summary>
    ''' For stage MyN, matches each SOIL_CHANGE either by soil index against LSi or by layer number
    ''' against the boring's layers. It then appends the change text built by the formatter chosen
    ''' for its parameter type. On any exception all text is discarded and Nothing is returned.
    ''' </summary>
    Function PAR_GenerateSoilChangeCommands(ByRef SL() As SOIL_CHANGE, ByRef isCL() As Boolean, ByRef MyB As Boring, ByRef LSi() As Integer, ByVal MyN As Integer, ByVal MyU As Integer, ByVal tempSpace As String, ByRef LayerBaseDes As String) As String

        Dim A As String
        Dim A1 As String

        Try
            '-------------------------------------------------------------------------------------------
            Dim cycle As Integer, i As Integer, nL1 As Integer
            ' The layer loop runs only up to the smaller of the isCL and LSi upper bounds.
            Dim nV As Integer = isCL.GetUpperBound(0)
            Dim N1 As Integer
            N1 = SL.GetUpperBound(0)
            ' An empty change list is routed through the Catch, so the result is Nothing.
            If N1 < 0 Then Throw New Exception

            Dim nL As Integer           'new layer number to used when SL is refering to a layer rather than a soil
            Dim n2 As Integer = MyB.Layers.GetUpperBound(0)     'number of actual layers as in the BORING array..
            ' n3 records that the current change names a layer directly, so it is written once
            ' instead of once per matching soil.
            Dim n3 As Boolean = False
            '----------------------------------
            For cycle = 0 To N1
                If SL(cycle).nACT = MyN Then
                    For i = 0 To Math.Min(nV, LSi.GetUpperBound(0))
                        '-----------------------
                        If Not SL(cycle).IsAppliedToLayer Then
                            ' In soil mode every position holding that soil gets a command.
                            ' Example: LSi = {3, 5, 3} and Soil_Index 3 give layers 1 and 3.
                            If SL(cycle).Soil_Index = LSi(i) Then
                                nL = i + 1
                                n3 = False
                            Else
                                Continue For
                            End If
                        Else
                            '-----------------------------------------
                            If SL(cycle).nLayer <= n2 Then      'possible error here if trying to desing section for a layer number not in the original borings array (ie geometry has been deleted through merge section etc... (Sep 29, 2016)
                                ' In layer mode nL is the same for every i, and it is only
                                ' accepted when it does not exceed the boring's layer upper bound.
                                nL = SL(cycle).nLayer
                                n3 = True
                            Else
                                Continue For
                            End If
                        End If

                        '-----------------------
                        A1 = ""

                        ' BEHAVIOR and GPA both produce UBEHAVI text. Parameter types not listed
                        ' leave A1 empty, and nothing is added.
                        Select Case SL(cycle).VAR
                            Case ModSoils.SOIL_PARAMETER_TYPE.GAMMAD
                                A1 = tempSpace & PAR_CHANGEcommand_Gd(isCL, MyB, nL, SL(cycle), MyU, LayerBaseDes)
                            Case ModSoils.SOIL_PARAMETER_TYPE.GAMMAB
                                A1 = tempSpace & PAR_CHANGEcommand_Gb(MyB, nL, SL(cycle), MyU, LayerBaseDes)
                            Case ModSoils.SOIL_PARAMETER_TYPE.GAMMAW
                                A1 = tempSpace & PAR_CHANGEcommand_Gw(MyB, nL, SL(cycle), MyU, LayerBaseDes)
                            Case ModSoils.SOIL_PARAMETER_TYPE.COHESION
                                ' nL doubles as the index into isCL in the formatters that check
                                ' it.
                                A1 = tempSpace & PAR_CHANGEcommand_COHE(isCL, MyB, nL, SL(cycle), MyU, nL, LayerBaseDes)
                            Case ModSoils.SOIL_PARAMETER_TYPE.FRICTION
                                A1 = tempSpace & PAR_CHANGEcommand_FR(isCL, MyB, nL, SL(cycle), nL, LayerBaseDes)
                            Case ModSoils.SOIL_PARAMETER_TYPE.KA
                                A1 = tempSpace & PAR_CHANGEcommand_KA(isCL, MyB, nL, SL(cycle), nL, LayerBaseDes)
                            Case ModSoils.SOIL_PARAMETER_TYPE.KP
                                A1 = tempSpace & PAR_CHANGEcommand_Kp(isCL, MyB, nL, SL(cycle), nL, LayerBaseDes)
                            Case ModSoils.SOIL_PARAMETER_TYPE.RATIO     'STIFAC
                                A1 = tempSpace & PAR_CHANGEcommand_STIFAC(MyB, nL, SL(cycle), LayerBaseDes)
                            Case ModSoils.SOIL_PARAMETER_TYPE.SU
                                A1 = tempSpace & PAR_CHANGEcommand_Su(isCL, MyB, nL, SL(cycle), MyU, nL, LayerBaseDes)
                            Case ModSoils.SOIL_PARAMETER_TYPE.E0
                                A1 = tempSpace & PAR_CHANGEcommand_Eu(isCL, MyB, nL, SL(cycle), nL, LayerBaseDes)
                            Case ModSoils.SOIL_PARAMETER_TYPE.KWATER
                                A1 = tempSpace & PAR_CHANGEcommand_Kwu(isCL, MyB, nL, SL(cycle), nL, LayerBaseDes)
                            Case ModSoils.SOIL_PARAMETER_TYPE.BEHAVIOR      'UBEHAVI
                                A1 = tempSpace & PAR_CHANGEcommand_UBEHAVI(isCL, MyB, nL, SL(cycle), nL, LayerBaseDes)
                            Case ModSoils.SOIL_PARAMETER_TYPE.GPA   'UBEHAVI
                                A1 = tempSpace & PAR_CHANGEcommand_UBEHAVI(isCL, MyB, nL, SL(cycle), nL, LayerBaseDes)
                            Case ModSoils.SOIL_PARAMETER_TYPE.PERMY    '01-11-2016 only applied to cls layers
                                A1 = tempSpace & PAR_CHANGEcommand_PERM(MyB, nL, SL(cycle), LayerBaseDes)
                        End Select

                        '--------------------------
                        If A1 <> "" Then
                            A = A & A1      'on testing, the change statement cannot have an extra line break at the end in this case
                            If n3 = True Then Exit For
                        End If
                        '--------------------------
                    Next
                End If
            Next


        Catch ex As Exception
            ' Text already gathered is dropped, so a failure on any change loses the whole stage's
            ' output.
            A = ""
        End Try
        If A <> "" Then
            Return A
        End If

    End Function
    ''' <summary>
    ''' Same as PAR_GenerateSoilChangeCommands, except that in layer mode the change is matched
    ''' against LINDEX. The layer number written is the 1-based position in LINDEX, not nLayer
    ''' itself.
    ''' </summary>
    Function PAR_GenerateSoilChangeCommandsLayerLinesIndex(ByRef SL() As SOIL_CHANGE, ByRef isCL() As Boolean, ByRef MyB As Boring, ByRef LSi() As Integer, ByVal MyN As Integer, ByVal MyU As Integer, ByVal tempSpace As String, ByRef LayerBaseDes As String, ByRef LINDEX() As Integer) As String

        Dim A As String
        Dim A1 As String

        '12-02-2020
        Try
            '-------------------------------------------------------------------------------------------
            Dim cycle As Integer, i As Integer, nL1 As Integer
            Dim nV As Integer = isCL.GetUpperBound(0)
            Dim N1 As Integer
            N1 = SL.GetUpperBound(0)
            If N1 < 0 Then Throw New Exception

            Dim nL As Integer           'new layer number to used when SL is refering to a layer rather than a soil
            ' LINDEX must have entries at least up to the smaller of the isCL and LSi bounds. An
            ' out-of-range index is caught and turns the whole result into Nothing.
            Dim n2 As Integer = LINDEX.GetUpperBound(0)     'number of layer lines
            Dim n3 As Boolean = False
            '----------------------------------
            For cycle = 0 To N1
                If SL(cycle).nACT = MyN Then
                    For i = 0 To Math.Min(nV, LSi.GetUpperBound(0))
                        '-----------------------
                        If Not SL(cycle).IsAppliedToLayer Then
                            If SL(cycle).Soil_Index = LSi(i) Then
                                nL = i + 1
                                n3 = False

                            Else
                                Continue For
                            End If
                        Else
                            '-----------------------------------------
                            If SL(cycle).nLayer = LINDEX(i) Then
                                nL = i + 1
                                n3 = True           'modified in V31.5.28/5.29 to exit the loop as there can be multiple soils in the same overburden layer
                            Else
                                Continue For
                            End If
                        End If

                        '-----------------------
                        A1 = ""
                        Select Case SL(cycle).VAR
                            Case ModSoils.SOIL_PARAMETER_TYPE.GAMMAD
                                A1 = tempSpace & PAR_CHANGEcommand_Gd(isCL, MyB, nL, SL(cycle), MyU, LayerBaseDes)
                            Case ModSoils.SOIL_PARAMETER_TYPE.GAMMAB
                                A1 = tempSpace & PAR_CHANGEcommand_Gb(MyB, nL, SL(cycle), MyU, LayerBaseDes)
                            Case ModSoils.SOIL_PARAMETER_TYPE.GAMMAW
                                A1 = tempSpace & PAR_CHANGEcommand_Gw(MyB, nL, SL(cycle), MyU, LayerBaseDes)
                            Case ModSoils.SOIL_PARAMETER_TYPE.COHESION
                                A1 = tempSpace & PAR_CHANGEcommand_COHE(isCL, MyB, nL, SL(cycle), MyU, nL, LayerBaseDes)
                            Case ModSoils.SOIL_PARAMETER_TYPE.FRICTION
                                A1 = tempSpace & PAR_CHANGEcommand_FR(isCL, MyB, nL, SL(cycle), nL, LayerBaseDes)
                            Case ModSoils.SOIL_PARAMETER_TYPE.KA
                                A1 = tempSpace & PAR_CHANGEcommand_KA(isCL, MyB, nL, SL(cycle), nL, LayerBaseDes)
                            Case ModSoils.SOIL_PARAMETER_TYPE.KP
                                A1 = tempSpace & PAR_CHANGEcommand_Kp(isCL, MyB, nL, SL(cycle), nL, LayerBaseDes)
                            Case ModSoils.SOIL_PARAMETER_TYPE.RATIO     'STIFAC
                                A1 = tempSpace & PAR_CHANGEcommand_STIFAC(MyB, nL, SL(cycle), LayerBaseDes)
                            Case ModSoils.SOIL_PARAMETER_TYPE.SU
                                A1 = tempSpace & PAR_CHANGEcommand_Su(isCL, MyB, nL, SL(cycle), MyU, nL, LayerBaseDes)
                            Case ModSoils.SOIL_PARAMETER_TYPE.E0
                                A1 = tempSpace & PAR_CHANGEcommand_Eu(isCL, MyB, nL, SL(cycle), nL, LayerBaseDes)
                            Case ModSoils.SOIL_PARAMETER_TYPE.KWATER
                                A1 = tempSpace & PAR_CHANGEcommand_Kwu(isCL, MyB, nL, SL(cycle), nL, LayerBaseDes)
                            Case ModSoils.SOIL_PARAMETER_TYPE.BEHAVIOR      'UBEHAVI
                                A1 = tempSpace & PAR_CHANGEcommand_UBEHAVI(isCL, MyB, nL, SL(cycle), nL, LayerBaseDes)
                            Case ModSoils.SOIL_PARAMETER_TYPE.GPA   'UBEHAVI
                                A1 = tempSpace & PAR_CHANGEcommand_UBEHAVI(isCL, MyB, nL, SL(cycle), nL, LayerBaseDes)
                            Case ModSoils.SOIL_PARAMETER_TYPE.PERMY    '01-11-2016 only applied to cls layers
                                A1 = tempSpace & PAR_CHANGEcommand_PERM(MyB, nL, SL(cycle), LayerBaseDes)
                        End Select

                        '--------------------------
                        If A1 <> "" Then
                            A = A & A1      'change statements with a final line break give an error in Paratie (May 19, 2021)
                            If n3 = True Then Exit For
                        End If
                        '--------------------------
                    Next
                End If
            Next

        Catch ex As Exception
            ' As in the boring-based version, one failure discards all the stage's change text.
            A = ""
        End Try
        If A <> "" Then
            Return A
        End If

    End Function

    ''' <summary>
    ''' Writes one "change &lt;LayerBaseDes&gt;&lt;layer&gt; gammad &lt;value&gt;" line. The value
    ''' is divided by CM, which is 1000 by default or a UnitConvert g ratio when MyU is 2 or more.
    ''' Example: VAL = 18000 with CM = 1000 writes 18.
    ''' </summary>
    Function PAR_CHANGEcommand_Gd(ByRef IsCL() As Boolean, ByRef MyB As Boring, ByVal nL1 As Integer, ByRef SL As SOIL_CHANGE, ByVal MyU As Integer, ByRef LayerBaseDes As String) As String

        Dim A As String
        Dim A1 As String
        Dim i As Integer = nL1

        Dim CM As Double = 1000

        If MyU >= 2 Then
            CM = 1 * (UnitConvert(1).g / UnitConvert(MyU - 1).g)            'convert metric standard value to user units..
        End If

        A1 = A1 & "change " & LayerBaseDes & nL1 & " gammad " & SL.VAL / CM & vbCrLf

        If A1 <> "" Then
            Return A1
        End If

    End Function

    ''' <summary>
    ''' Same format and divisor as the gammad line, with the keyword gammab.
    ''' </summary>
    Function PAR_CHANGEcommand_Gb(ByRef MyB As Boring, ByVal nL1 As Integer, ByRef SL As SOIL_CHANGE, ByVal MyU As Integer, ByRef LayerBaseDes As String) As String

        Dim A As String
        Dim A1 As String

        Dim CM As Double = 1000

        If MyU >= 2 Then
            CM = 1 * (UnitConvert(1).g / UnitConvert(MyU - 1).g)            'convert metric standard value to user units..
        End If

        Dim i As Integer = nL1

        A1 = A1 & "change " & LayerBaseDes & nL1 & " gammab " & SL.VAL / CM & vbCrLf

        If A1 <> "" Then
            Return A1
        End If

    End Function

    ''' <summary>
    ''' Same format and divisor as the gammad line, with the keyword gammaw.
    ''' </summary>
    Function PAR_CHANGEcommand_Gw(ByRef MyB As Boring, ByVal nL1 As Integer, ByRef SL As SOIL_CHANGE, ByVal MyU As Integer, ByRef LayerBaseDes As String) As String

        Dim A As String
        Dim A1 As String

        Dim CM As Double = 1000

        If MyU >= 2 Then
            CM = 1 * (UnitConvert(1).g / UnitConvert(MyU - 1).g)            'convert metric standard value to user units..
        End If

        Dim i As Integer = nL1

        A1 = A1 & "change " & LayerBaseDes & nL1 & " gammaw " & SL.VAL / CM & vbCrLf

        If A1 <> "" Then
            Return A1
        End If

    End Function

    ''' <summary>
    ''' Friction is written without unit conversion and only for layers whose IsCL flag is False.
    ''' TYPE −1 gives u-frict, 0 gives both u-frict and d-frict, and 1 gives d-frict. Any other type
    ''' gives Nothing.
    ''' </summary>
    Function PAR_CHANGEcommand_FR(ByRef IsCL() As Boolean, ByRef MyB As Boring, ByVal nL1 As Integer, ByRef SL As SOIL_CHANGE, ByRef iSL As Integer, ByRef LayerBaseDes As String) As String

        Dim A As String
        Dim A1 As String
        Dim i As Integer = nL1

        ' IsCL is indexed by the layer number passed as iSL, so it must have an entry at that
        ' index.
        If Not IsCL(iSL) Then
            Select Case SL.TYPE
                Case -1     'user
                    A1 = A1 & "change " & LayerBaseDes & nL1 & " u-frict " & SL.VAL & vbCrLf
                Case 0      'effective and total
                    A1 = A1 & "change " & LayerBaseDes & nL1 & " u-frict " & SL.VAL & vbCrLf
                    A1 = A1 & "change " & LayerBaseDes & nL1 & " d-frict " & SL.VAL & vbCrLf
                Case 1      'effective only
                    A1 = A1 & "change " & LayerBaseDes & nL1 & " d-frict " & SL.VAL & vbCrLf
            End Select
        End If

        If A1 <> "" Then
            Return A1
        End If

    End Function

    ''' <summary>
    ''' Cohesion follows the friction pattern with u-cohe and d-cohe keywords, but the value is
    ''' divided by CM.
    ''' </summary>
    Function PAR_CHANGEcommand_COHE(ByRef IsCL() As Boolean, ByRef MyB As Boring, ByVal nL1 As Integer, ByRef SL As SOIL_CHANGE, ByVal MyU As Integer, ByRef iSL As Integer, ByRef LayerBaseDes As String) As String

        Dim A As String
        Dim A1 As String
        Dim i As Integer = nL1

        Dim CM As Double = 1000

        If MyU >= 2 Then
            ' For MyU of 2 or more, CM = 1 / GeneralInfo.ConvC. Example: ConvC = 0.5 gives CM = 2,
            ' so VAL = 10 is written as 5.
            CM = 1 * (1 / GeneralInfo.ConvC)            'convert metric standard value to user units..
        End If

        If Not IsCL(iSL) Then
            Select Case SL.TYPE
                Case -1     'user
                    A1 = A1 & "change " & LayerBaseDes & nL1 & " u-cohe " & SL.VAL / CM & vbCrLf
                Case 0      'effective and total
                    A1 = A1 & "change " & LayerBaseDes & nL1 & " u-cohe " & SL.VAL / CM & vbCrLf
                    A1 = A1 & "change " & LayerBaseDes & nL1 & " d-cohe " & SL.VAL / CM & vbCrLf
                Case 1      'effective only
                    A1 = A1 & "change " & LayerBaseDes & nL1 & " d-cohe " & SL.VAL / CM & vbCrLf
            End Select
        End If

        If A1 <> "" Then
            Return A1
        End If

    End Function

End Module
