' Builds the text summary of the analysis assumptions for one stage of a design section, in two
' forms. Generate_AssumptionsQuickTableWithSlurryCombs first checks the stage, wall and
' groundwater settings to count the rows it needs. It then resizes the caller's two-column string
' array to exactly that size and fills label/value pairs in a fixed order, ending with one row per
' slurry trench combination that belongs to the section and stage. The counting pass and the
' filling pass test the same conditions, so a row added or removed in one must be matched in the
' other, or the fill will overrun the array or leave cells empty. GET_ClassicalAssumptions packs
' the limit-equilibrium settings of a stage into one delimited string. Labels switch to the
' alternate-language text whenever the shared LangNumber equals 1.
Option Explicit On
Imports System.Drawing.Drawing2D
Imports DEEPSHEAR_SERVICES
Imports DEEPEXCAVATION2DLL
Imports CBIOS4NET

Partial Module ModMain

    ''' <summary>
    ''' Fills S so that S(0, i) holds a label and S(1, i) its value for rows 0 to k; the array
    ''' passed in is replaced by a new one. MyN indexes the stage in DS.Stages, DS.StagesR and the
    ''' per-stage groundwater arrays, and DSindex together with MyN selects which SLcomb entries are
    ''' listed. Most flags come from ST, while the adhesion rows read DS.Stages(MyN) and the second
    ''' wall reads DS.StagesR(MyN).
    ''' </summary>
    Public Sub Generate_AssumptionsQuickTableWithSlurryCombs(ByRef S(,) As String, ByRef MyN As Integer, ByRef ST As Stage, ByRef GWT As GroundWater, ByRef MyI As ProjectInformation, ByRef DS As DesignSection, ByRef MyFont As Drawing.Font, ByRef DSindex As Integer)

        Dim Dx As Integer
        Dim Sbrush As New SolidBrush(Color.Black)
        Dim MSG As String
        Dim COLLAP As String

        Dim CCA As String
        Dim STCD As String
        Dim accA As String
        Dim accV As String
        Dim EQmethod As String
        Dim EQ_WAT As String
        Dim EQhHEIGHT As String
        Dim NLargs As String
        Dim WATER As String
        Dim UNDR As String
        Dim SMALL As String

        ' k holds the last row index, not a count, so it starts at -1. With only the two code rows
        ' it ends at 1, and ReDim S(1, 1) then gives exactly two rows.
        Dim k As Integer = -1
        Dim im As Integer

        Dim n11 As SizeF

        Dim iw As Integer
        Dim NW As String

        Dim WedgeSuffix As String

        ' The "-Wedge" suffix is used only in custom line mode with layer lines. Otherwise WedgeSuffix
        ' stays Nothing, and & treats Nothing as an empty string, so the labels get no suffix.
        If DS.UseCustomLineMode Then
            If DS.LayerLines IsNot Nothing Then
                WedgeSuffix = "-Wedge"
            End If
        End If

        ' The non-linear (spring) block has five fixed rows: settings, drained state, water, drive
        ' and resist. It gets one more when the first stage uses the strip surcharge method.
        ' Earthquake rows are counted separately below.
        If ST.UseSprings Then
            k = k + 5
            If DS.Stages(0).STRIP_UseParatie Then
                k = k + 1
            End If
        End If
        ' The classical block has a header, water, drive and resist. It also has a drained-state
        ' row, written only when the spring block has not already written one, hence 4 rows with
        ' springs and 5 without.
        If ST.UseConventional Then
            If ST.UseSprings Then
                k = k + 4
            Else
                k = k + 5
            End If
        End If
        If ST.mElasticLoads > 1.0# Or ST.UseElasticityRigidityEquations Then k = k + 1
        ' Adds one row per slurry combination that matches this section and stage. The same
        ' BelongsToDSandStage test decides which rows are written at the end, so the two counts
        ' agree.
        If SLcomb IsNot Nothing Then
            For i = 0 To SLcomb.GetUpperBound(0)
                If SLcomb(i).BelongsToDSandStage(DSindex, MyN) Then k = k + 1
            Next
        End If
        ' Cmax and Iselected stay -1 unless a combination is enabled and its index falls within
        ' the combinations array. If reading the array's upper bound throws, for example because
        ' the array is Nothing, the catch leaves Iselected at -1, so no combination row is counted
        ' or written.
        Dim Cmax As Integer = -1
        Dim Iselected As Integer = -1
        If DS.UseLoadCombination And DS.LoadCombinationIndex >= 0 Then
            Try
                Cmax = LoadCombinations.GetUpperBound(0)
                If Not DS.LoadCombinationIndex > Cmax Then
                    Iselected = DS.LoadCombinationIndex
                    k = k + 1
                End If
            Catch ex As Exception
                Cmax = -1
            End Try
        End If

        ' In the classical block the second wall adds three rows (header, drive and resist); its
        ' adhesion row is counted further down.
        If ST.UseConventional And DS.UseRightWall Then k = k + 3

        ' The five earthquake rows are counted once even when both blocks are active, because the
        ' classical block writes them only when springs are off. Their text is prepared here and
        ' stays Nothing when EQ_Use is False; each later write is also guarded by EQ_Use, so that
        ' text is never read.
        If ST.EQ_Use Then
            k = k + 5
            accA = CStr(Math.Round(ST.EQ_ax, 3))
            accV = CStr(Math.Round(ST.EQ_ay, 3))
            ' The method text is built only for a non-rigid wall. A rigid wall gets a fixed label
            ' and no R suffix. Example: method 4 with springs and EQ_Ru = 0.5 gives "Wood-Auto,
            ' Ru= 0.5". An EQ_Method outside 0 to 6 matches no case and leaves EQmethod Nothing.
            If ST.EQ_WallIsRigid = False Then
                Select Case ST.EQ_Method
                    Case 0
                        EQmethod = "Semirigid"
                        EQmethod = EQmethod & ", B= " & CStr(Math.Round(ST.EQ_B, 3))
                    Case 1
                        EQmethod = "Richards-Shi"
                    Case 2
                        EQmethod = "Building code"
                        If LangNumber = 1 Then EQmethod = "Normativa"
                    Case 3
                        EQmethod = "User"
                    Case 4
                        EQmethod = "Wood-Auto"
                        If ST.UseSprings Then EQmethod = EQmethod & ", Ru= " & CStr(Math.Round(ST.EQ_Ru, 3))
                    Case 5
                        EQmethod = "Mononobe"
                    Case 6
                        EQmethod = "Wood-Manual"
                        If ST.UseSprings Then EQmethod = EQmethod & ", Ru= " & CStr(Math.Round(ST.EQ_Ru, 3))
                End Select

                ' When EQ_Rmethod is 1 a code name is appended. STCD starts as "None" and only
                ' EQ_CodeIndex 1 replaces it, so index 0, index 2 and any other value all produce
                ' ", R= None".
                If ST.EQ_Rmethod = 1 Then
                    STCD = "None"
                    Select Case ST.EQ_CodeIndex
                        Case 0
                            'nothing
                        Case 1
                            STCD = "ITA 08"
                        Case 2
                            'nothing
                    End Select
                    EQmethod = EQmethod & ", R= " & STCD
                End If
            Else
                EQmethod = "Rigid (Wall)"
                If LangNumber = 1 Then EQmethod = "Paratia rigida"
            End If
            ' An EQ_kFlag other than -1, 0 or 1 leaves EQ_WAT Nothing, and the earthquake water
            ' cell then holds Nothing.
            Select Case ST.EQ_kFlag
                Case -1
                    EQ_WAT = "Automatic EC8"
                    If LangNumber = 1 Then EQ_WAT = "Automatico EC8"
                Case 0
                    EQ_WAT = "Impervious"
                    If LangNumber = 1 Then EQ_WAT = "Impervio"
                Case 1
                    EQ_WAT = "Pervious"
                    If LangNumber = 1 Then EQ_WAT = "Pervio"
            End Select
            If ST.EQ_Hexc Then
                EQhHEIGHT = "H excavation"
                If LangNumber = 1 Then EQhHEIGHT = "H scavo"
            Else
                EQhHEIGHT = "H wall"
                If LangNumber = 1 Then EQhHEIGHT = "H paratia"
            End If

        End If

        ' Two rows are always present: the concrete code row and the steel code row.
        k = k + 2
        ' Adhesion rows are counted under the same nested conditions that write them later. These
        ' are: classical analysis, DS.Stages(MyN).UndrainedAnalysis not below 1, a positive
        ' adhesion percentage on the wall, and KaC or KpC enabled. The second wall uses the left
        ' stage's drained state but its own wall and StagesR flags.
        If ST.UseConventional Then
            If Not DS.Stages(MyN).UndrainedAnalysis < 1 Then
                If DS.MyWall(0).adhesionPerSu > 0.0# Then
                    If DS.Stages(MyN).UseWallKaC Or DS.Stages(MyN).UseWallKpC Then
                        k = k + 1
                    End If
                End If
                If DS.UseRightWall Then
                    If DS.MyWall(1).adhesionPerSu > 0.0# Then
                        If DS.StagesR(MyN).UseWallKaC Or DS.StagesR(MyN).UseWallKpC Then
                            k = k + 1
                        End If
                    End If
                End If
            End If
        End If
        ' Allocates 2 columns by k+1 rows. Example: springs and classical both on, earthquake on,
        ' nothing else: k = -1 + 5 + 4 + 5 + 2 = 15. That gives 16 rows: 2 code rows, 5 spring
        ' rows, 5 earthquake rows and 4 classical rows.
        ReDim S(1, k) 'ok!
        ' The water label includes the unit weight and ends with a line break, so the cell spans
        ' two lines. Both the spring and the classical water rows reuse it.
        WATER = "Water"
        If LangNumber = 1 Then WATER = "Acqua"
        WATER = WATER & " g= " & CStr(Math.Round(GWT.g, 3)) & " " & MyI.UnitDS & vbCrLf
        NLargs = ""

        ' NLargs holds this stage's groundwater mode text, and the lining flag swaps in a variant
        ' for each mode. A mode outside 1 to 4 leaves it empty.
        Select Case GWT.Mode(MyN)
            Case 1
                If LangNumber = 1 Then
                    NLargs = "Idrostatico"
                    If GWT.UseLining(MyN) Then NLargs = "Idrost.+tampone"
                Else
                    NLargs = "Hydrostatic"
                    If GWT.UseLining(MyN) Then NLargs = "Hydrost.+lining"
                End If
            Case 2
                If LangNumber = 1 Then
                    NLargs = "Flusso 1D"
                    If GWT.UseLining(MyN) Then NLargs = "No flusso, usare tampone"
                Else
                    NLargs = "Simple flow"
                    If GWT.UseLining(MyN) Then NLargs = "No flow, lining used."
                End If
            Case 3
                If LangNumber = 1 Then
                    NLargs = "Flownet"
                    If GWT.UseLining(MyN) Then NLargs = "Flownet (no tampone in an. classica)"
                Else
                    NLargs = "Flownet"
                    If GWT.UseLining(MyN) Then NLargs = "Flownet (No lining-classic)"
                End If
            Case 4
                If LangNumber = 1 Then
                    NLargs = "Pressioni utente"
                    If GWT.UseLining(MyN) Then NLargs = "Press. utente, tampone"
                Else
                    NLargs = "User-Tab"
                    If GWT.UseLining(MyN) Then NLargs = "User press., lining"
                End If
        End Select

        ' im is the index of the last written row and is advanced before every write, matching k's
        ' start at -1. The optional combination row, when present, therefore lands at index 0,
        ' ahead of the code rows.
        im = -1
        If Iselected >= 0 Then
            im = im + 1
            S(0, im) = "Load Combination " & CStr(Iselected)
            If LangNumber = 1 Then S(0, im) = "Comb. Carico" & CStr(Iselected)
            MSG = MOD_LoadCombinations.LoadCombinations(Iselected).Name
            S(1, im) = MSG
        End If

        '*********CODE*************************************************
        im = im + 1
        ' The code rows always show "N/A", with a note added when structural design is turned off
        ' for the section.
        S(0, im) = "Concrete Code:"
        If LangNumber = 1 Then S(0, im) = "Codice CA:"

        ' Any exception while reading the design flag replaces the value with "Not found".
        Try
            S(1, im) = "N/A"
            If DS.DoNotPerformStructuralDesign Then
                S(1, im) = S(1, im) & " (NO Wall Design)"
            End If
        Catch ex As Exception
            S(1, im) = "Not found"
        End Try

        '*********CODE*************************************************
        im = im + 1
        S(0, im) = "Steel Code:"
        If LangNumber = 1 Then S(0, im) = "Codice Acciaio:"
        Try
            S(1, im) = "N/A"
            If DS.DoNotPerformStructuralDesign Then
                S(1, im) = S(1, im) & " (NO Wall Design)"
            End If
        Catch ex As Exception
            S(1, im) = "Not found"
            If LangNumber = 1 Then S(1, im) = "N/A"
        End Try

        ' Uses the same condition as the count above, so this row exists exactly when it was
        ' counted. Example: mElasticLoads = 1.25 with rigidity equations on gives "1.25, Equations
        ' w rigidity".
        If ST.mElasticLoads > 1.0# Or ST.UseElasticityRigidityEquations Then
            im = im + 1
            S(0, im) = "mElastic.Loads"
            S(1, im) = CStr(Math.Round(ST.mElasticLoads, 3))
            If ST.UseElasticityRigidityEquations Then S(1, im) = S(1, im) & ", Equations w rigidity"
        End If

        ' Writes the spring block in a fixed order: settings, drained state, water, optional strip
        ' method, optional earthquake rows, drive, resist.
        If ST.UseSprings Then

            NW = ""
            MSG = ""
            UNDR = ""

            im = im + 1
            S(0, im) = "Non linear"
            S(1, im) = "Assumptions: "
            If LangNumber = 1 Then
                S(0, im) = "Non lineare"
                S(1, im) = "Impostazioni: "
            End If
            If DS.ControlESP Then
                S(1, im) = S(1, im) & "TSP"
            Else
                S(1, im) = S(1, im) & "ESP"
            End If

            'Undrained
            im = im + 1
            ' An UndrainedAnalysis value outside 0 to 2 leaves UNDR as the empty string set just
            ' above.
            Select Case ST.UndrainedAnalysis
                Case 0
                    UNDR = "Drained"
                    If LangNumber = 1 Then UNDR = "Drenato"
                Case 1
                    UNDR = "Undrained"
                    If LangNumber = 1 Then UNDR = "Non drenato"
                Case 2
                    UNDR = "Default"
            End Select
            S(0, im) = "Drain State Clays"
            If LangNumber = 1 Then S(0, im) = "Cond. Argille"
            S(1, im) = UNDR

            '******NON LINEARS UNIT WEIGHTS*************************
            im = im + 1
            S(0, im) = CType(WATER, String)
            S(1, im) = CType(NLargs, String)

            Dim iargs As String
            ' The strip method row tests the first stage, not stage MyN, matching the count at the
            ' top. The angle is rounded to three decimals.
            If DS.Stages(0).STRIP_UseParatie Then
                im = im + 1
                NW = "Adv. NL surcharge method"
                If LangNumber = 1 Then NW = "Metodo carico Paratie"
                iargs = "Beta= " & CStr(Math.Round(DS.Stages(0).STRIP_BETA, 3)) & " deg"
                S(0, im) = CType(NW, String)
                S(1, im) = CType(iargs, String)
            End If

            'EQ****************************************
            If ST.EQ_Use Then
                ' Earthquake rows go here when springs are used. The classical block writes them
                ' only when springs are off, so together the two blocks fill the five rows counted
                ' once above.
                im = im + 1
                S(0, im) = "EQ. Ax (g)="
                If LangNumber = 1 Then S(0, im) = "Sisma Ax (g)="
                S(1, im) = CType(accA, String)
                im = im + 1
                S(0, im) = "EQ. Az (g) +Up = "
                If LangNumber = 1 Then S(0, im) = "Sisma Az(g) +Su="
                S(1, im) = CType(accV, String)
                im = im + 1
                S(0, im) = "EQ. Method"
                If LangNumber = 1 Then S(0, im) = "Sisma Met."
                S(1, im) = CType(EQmethod, String)
                im = im + 1
                S(0, im) = "EQ. Water"
                If LangNumber = 1 Then S(0, im) = "Sisma Acqua"
                S(1, im) = CType(EQ_WAT, String)
                im = im + 1
                S(0, im) = "EQ. Height"
                If LangNumber = 1 Then S(0, im) = "Sisma Altezza"
                S(1, im) = CType(EQhHEIGHT, String)
            End If
            'EQ********************************************

            'DRIVE****
            im = im + 1
            ' The drive value starts as "Ka", or the user-defined text, and wall friction changes
            ' it only when EnableWallFrictionAdjust is on. In that case a non-custom drive becomes
            ' "Ka, + d-Coul" with wall friction or "Rankine (Coul. d=0)" without it, while a
            ' custom drive keeps its user text.
            S(0, im) = CType("Drive Ka" & WedgeSuffix, String)
            If LangNumber = 1 Then S(0, im) = CType("Agente Ka" & WedgeSuffix, String)
            NW = "Ka"
            If ST.Drive_Custom Then
                NW = "User Def."
                If LangNumber = 1 Then NW = "Utente"
            End If
            If EnableWallFrictionAdjust Then
                If ST.UseWallFRA And Not ST.Drive_Custom Then NW = NW & ", + d-Coul"
                If Not ST.UseWallFRA And Not ST.Drive_Custom Then NW = "Rankine (Coul. d=0)"
            End If
            S(1, im) = CType(NW, String)
            'RESIST***
            im = im + 1
            iargs = "Kp"
            S(0, im) = CType("Resist Kp" & WedgeSuffix, String)
            If LangNumber = 1 Then S(0, im) = CType("Resistente Kp" & WedgeSuffix, String)
            NW = "Kp"
            ' With the adjustment on and wall friction set, the text names the friction method,
            ' e.g. "Kp,+ d-Caquot". Caquot takes precedence over Lancellotta, and Coulomb is the
            ' fallback. Without wall friction the text becomes "Rankine (Coul. d=0)", and with the
            ' adjustment off it stays "Kp".
            If EnableWallFrictionAdjust Then
                If ST.UseWallFRP Then
                    NW = NW & ",+ d"
                    If ST.Resist_UseCaquot Then
                        NW = NW & "-Caquot"
                    ElseIf ST.Resist_UseLancellotta Then
                        NW = NW & "-Lancellotta"
                    Else
                        NW = NW & "-Coul."
                    End If
                Else
                    NW = "Rankine (Coul. d=0)"
                End If
            End If
            S(1, im) = CType(NW, String)
            Dx = Dx

        End If

        ' Classical block for the first wall. Its drained-state and earthquake rows are skipped
        ' when the spring block has already written them, which is why the count above uses 4
        ' instead of 5 when springs are on.
        If ST.UseConventional Then
            'ASSUMPTIONS
            im = im + 1
            If LangNumber = 1 Then
                S(0, im) = CType("Paratia 1 an. classica", String)
                S(1, im) = CType("Impostazioni", String)
                If ST.UseSimpleSpanMoments Then S(1, im) = CType("Impostazioni (hinge beam)", String)
            Else
                S(0, im) = CType("1st Wall Limit Equilibrium", String)
                S(1, im) = CType("Assumptions", String)
                If ST.UseSimpleSpanMoments Then S(1, im) = CType("Assumptions (hinge beam)", String)
            End If
            'Undrained
            If Not ST.UseSprings Then
                im = im + 1
                Select Case ST.UndrainedAnalysis
                    Case 0
                        UNDR = "Drained"
                        If LangNumber = 1 Then UNDR = "Drenato"
                    Case 1
                        UNDR = "Undrained"
                        If LangNumber = 1 Then UNDR = "Non drenato"
                    Case 2
                        UNDR = "Default"
                End Select
                S(0, im) = CType("Drain State Clays", String)
                If LangNumber = 1 Then S(0, im) = CType("Cond. Argille", String)
                S(1, im) = CType(UNDR, String)
            End If
            ' The classical water row reuses the same label and mode text as the spring block.
            im = im + 1
            S(0, im) = CType(WATER, String)
            S(1, im) = CType(NLargs, String)
            If ST.EQ_Use And Not ST.UseSprings Then
                im = im + 1
                S(0, im) = "EQ. Ax (g)="
                If LangNumber = 1 Then S(0, im) = "Sisma Ax(g)="
                S(1, im) = CType(accA, String)
                im = im + 1
                S(0, im) = "EQ. Az (g) +Up = "
                If LangNumber = 1 Then S(0, im) = "Sisma Az(g) +Su="
                S(1, im) = CType(accV, String)
                im = im + 1
                S(0, im) = "EQ. Method"
                If LangNumber = 1 Then S(0, im) = "Sisma Met."
                S(1, im) = CType(EQmethod, String)
                im = im + 1
                S(0, im) = "EQ. Water"
                If LangNumber = 1 Then S(0, im) = "Sisma Acqua"
                S(1, im) = CType(EQ_WAT, String)
                im = im + 1
                S(0, im) = "EQ. Height"
                If LangNumber = 1 Then S(0, im) = "Sisma Altezza"
                S(1, im) = CType(EQhHEIGHT, String)
            End If
            'DRIVE
            STCD = ""
            ' The drive flags are tested in sequence and each match overwrites STCD, so when
            ' several are set the last one wins: Drive_Custom over two-step, two-step over Peck,
            ' and so on. Example: Drive_Ka and Drive_Peck set with mClay = 0.4 give "Peck 1969, m=
            ' 0.4". With no flag set, STCD stays empty.
            If ST.Drive_Ka Then STCD = "Ka"
            If ST.Drive_KaTrapezoid Then
                STCD = "Ka-Trap"
                STCD = STCD & "Km= " & CStr(Math.Round(ST.Drive_Ka_Mult, 3))
                STCD = STCD & "Htr(%)= " & CStr(Math.Round(ST.Drive_Ka_Htri, 0)) & "/" & CStr(Math.Round(ST.Drive_Ka_HtriBot, 0))
            End If
            If ST.Drive_FHWA Then
                STCD = "FHWA"
                STCD = STCD & ", Km= " & CStr(Math.Round(ST.Drive_Ka_Mult, 3))
                STCD = STCD & ", m= " & CStr(Math.Round(ST.mClay, 3))
            End If
            If ST.Drive_Ko Then STCD = "Ko"
            If ST.Drive_Peck Then
                STCD = "Peck 1969"
                STCD = STCD & ", m= " & CStr(Math.Round(ST.mClay, 3))
            End If
            If ST.Drive_TwoStep_Rect Then
                STCD = "2 Step Rect"
                STCD = STCD & ", RM1= " & CStr(Math.Round(ST.Drive_TwoStep_RM1, 3)) & "x H"
                STCD = STCD & ", RM2= " & CStr(Math.Round(ST.Drive_TwoStep_RM2, 3)) & "x H"
            End If
            If ST.Drive_Custom Then
                STCD = "User Def."
                If LangNumber = 1 Then STCD = "Utente"
            End If
            ' Unlike the spring block, this wall-friction suffix does not depend on
            ' EnableWallFrictionAdjust. It is also appended to a user-defined drive.
            If ST.UseWallFRA Then STCD = STCD & ", + d-Coul"
            im = im + 1
            S(0, im) = CType("Drive" & WedgeSuffix, String)
            If LangNumber = 1 Then S(0, im) = CType("Agente" & WedgeSuffix, String)
            S(1, im) = CType(STCD, String)
            '***************RESIST*************************
            SMALL = ""
            ' As with drive, later flags overwrite earlier ones, so Resist_KpMult wins over
            ' Resist_Kp and the Ko forms; Resist_KpDIV = 1.5 yields "Kp/1.5". The friction method
            ' and then the passive cap are appended after.
            If ST.Resist_Ko Then SMALL = "Ko"
            If ST.Resist_Ko_Custom Then SMALL = "Ko x " & CStr(Math.Round(ST.Resist_Ko_M, 3))
            If ST.Resist_Kp Then SMALL = "Kp"
            If ST.Resist_KpMult Then SMALL = "Kp/" & CStr(Math.Round(ST.Resist_KpDIV, 3))
            If ST.UseWallFRP Then
                SMALL = SMALL & ",+ d"
                If ST.Resist_UseCaquot Then
                    SMALL = SMALL & "-Caquot"
                ElseIf ST.Resist_UseLancellotta Then
                    SMALL = SMALL & "-Lancellotta"
                Else
                    SMALL = SMALL & "-Coul."
                End If
            End If
            im = im + 1
            S(0, im) = CType("Resist" & WedgeSuffix, String)
            If LangNumber = 1 Then S(0, im) = CType("Resistente" & WedgeSuffix, String)
            ' The cap is appended after any friction text. For example, Kp with Caquot friction
            ' and a cap of 200 reads "Kp,+ d-Caquot (Max= 200 ", then MyI.UnitS and a closing
            ' bracket.
            If ST.UseMaxPassivePressure Then
                SMALL = SMALL & " (Max= " & CStr(Math.Round(ST.PassiveMaxPressure, 3)) & " " & MyI.UnitS & ")"
            End If
            S(1, im) = CType(SMALL, String)
            ' Written only under the conditions counted at the top. The value shows the adhesion
            ' percentage a, then KaC and KpC. An enabled factor is 2·√(1 + a/100) rounded to three
            ' decimals, and a disabled one is shown as 2. Example: 50% with only KaC enabled gives
            ' "50%, KaC= 2.449, KpC= 2".
            If Not DS.Stages(MyN).UndrainedAnalysis < 1 Then
                If DS.MyWall(0).adhesionPerSu > 0.0# Then
                    If DS.Stages(MyN).UseWallKaC Or DS.Stages(MyN).UseWallKpC Then
                        im = im + 1
                        S(0, im) = CType("Vert. adhesion Su(%)", String)
                        S(1, im) = CType(CType(DS.MyWall(0).adhesionPerSu, String) & "%, ", String)
                        If DS.Stages(MyN).UseWallKaC Then
                            S(1, im) = CType(S(1, im) & "KaC= " & CStr(Math.Round(2 * Math.Sqrt(1 + (DS.MyWall(0).adhesionPerSu / 100)), 3)), String)
                        Else
                            S(1, im) = CType(CType(S(1, im), String) & "KaC= 2", String)
                        End If
                        If DS.Stages(MyN).UseWallKpC Then
                            S(1, im) = CType(CType(S(1, im), String) & ", KpC= " & CStr(Math.Round(2 * Math.Sqrt(1 + (DS.MyWall(0).adhesionPerSu / 100)), 3)), String)
                        Else
                            S(1, im) = CType(CType(S(1, im), String) & ", KpC= 2", String)
                        End If
                    End If
                End If
            End If

            'Right wall
            If DS.UseRightWall Then
                ' The second wall's rows read DS.StagesR(MyN) with the same flag precedence as the
                ' first wall, but their labels carry no wedge suffix.
                im = im + 1
                If LangNumber = 1 Then
                    S(0, im) = CType("Paratia 2 an. classica", String)
                    S(1, im) = CType("Impostazioni", String)
                Else
                    S(0, im) = CType("2nd wall classic", String)
                    S(1, im) = CType("Assumptions", String)
                End If
                'DRIVE 2nd wall
                SMALL = ""
                If DS.StagesR(MyN).Drive_Ka Then SMALL = "Ka"
                If DS.StagesR(MyN).Drive_KaTrapezoid Then
                    SMALL = "Ka-Trap"
                    SMALL = SMALL & "Km= " & CStr(Math.Round(DS.StagesR(MyN).Drive_Ka_Mult, 3))
                    SMALL = SMALL & "Htr(%)= " & CStr(Math.Round(DS.StagesR(MyN).Drive_Ka_Htri, 0)) & "/" & CStr(Math.Round(DS.StagesR(MyN).Drive_Ka_HtriBot, 0))
                End If
                If DS.StagesR(MyN).Drive_FHWA Then
                    SMALL = "FHWA"
                    SMALL = SMALL & ", Km= " & CStr(Math.Round(DS.StagesR(MyN).Drive_Ka_Mult, 3))
                    SMALL = SMALL & ", m= " & CStr(Math.Round(DS.StagesR(MyN).mClay, 3))
                End If
                If DS.StagesR(MyN).Drive_Ko Then SMALL = "Ko"
                If DS.StagesR(MyN).Drive_Peck Then
                    SMALL = "Peck 1969"
                    SMALL = SMALL & ", m= " & CStr(Math.Round(DS.StagesR(MyN).mClay, 3))
                End If
                If DS.StagesR(MyN).Drive_TwoStep_Rect Then
                    SMALL = "2 Step Rect"
                    SMALL = SMALL & ", RM1= " & CStr(Math.Round(DS.StagesR(MyN).Drive_TwoStep_RM1, 3)) & "x H"
                    SMALL = SMALL & ", RM2= " & CStr(Math.Round(DS.StagesR(MyN).Drive_TwoStep_RM2, 3)) & "x H"
                End If
                If DS.StagesR(MyN).Drive_Custom Then
                    SMALL = "User Def."
                    If LangNumber = 1 Then SMALL = "Utente"
                End If
                If DS.StagesR(MyN).UseWallFRA Then SMALL = SMALL & ", + d-Coul"
                im = im + 1
                S(0, im) = CType("Drive", String)
                If LangNumber = 1 Then S(0, im) = CType("Agente", String)
                S(1, im) = CType(SMALL, String)

                '******RESIST 2nd wall *****************************************
                SMALL = ""

                If DS.StagesR(MyN).Resist_Ko Then SMALL = "Ko"
                If DS.StagesR(MyN).Resist_Ko_Custom Then SMALL = "Ko x " & CStr(Math.Round(DS.StagesR(MyN).Resist_Ko_M, 3))
                If DS.StagesR(MyN).Resist_Kp Then SMALL = "Kp"
                If DS.StagesR(MyN).Resist_KpMult Then SMALL = "Kp/" & CStr(Math.Round(DS.StagesR(MyN).Resist_KpDIV, 3))
                If DS.StagesR(MyN).UseWallFRP Then
                    SMALL = SMALL & ",+ d"
                    If DS.StagesR(MyN).Resist_UseCaquot Then
                        SMALL = SMALL & "-Caquot"
                    ElseIf DS.StagesR(MyN).Resist_UseLancellotta Then
                        SMALL = SMALL & "-Lancellotta"
                    Else
                        SMALL = SMALL & "-Coul."
                    End If
                End If
                im = im + 1
                S(0, im) = CType("Resist", String)
                If LangNumber = 1 Then S(0, im) = CType("Resistente", String)
                If DS.StagesR(MyN).UseMaxPassivePressure Then
                    SMALL = SMALL & " (Max= " & CStr(Math.Round(DS.StagesR(MyN).PassiveMaxPressure, 3)) & " " & MyI.UnitS & ")"
                End If
                S(1, im) = CType(SMALL, String)

                'WALL VERTICAL ADHESION
                If Not DS.Stages(MyN).UndrainedAnalysis < 1 Then
                    ' Uses the left stage's UndrainedAnalysis, as the count above does, together
                    ' with the second wall's adhesion and its KaC/KpC flags. The factors follow
                    ' the same formula as for the first wall.
                    If DS.MyWall(1).adhesionPerSu > 0.0# Then
                        If DS.StagesR(MyN).UseWallKaC Or DS.StagesR(MyN).UseWallKpC Then
                            im = im + 1
                            S(0, im) = CType("Vert. adhesion Su(%)", String)
                            S(1, im) = CType(CType(DS.MyWall(1).adhesionPerSu, String) & "%, ", String)
                            If DS.StagesR(MyN).UseWallKaC Then
                                S(1, im) = CType(S(1, im) & "KaC= " & CStr(Math.Round(2 * Math.Sqrt(1 + (DS.MyWall(1).adhesionPerSu / 100)), 3)), String)
                            Else
                                S(1, im) = CType(CType(S(1, im), String) & "KaC= 2", String)
                            End If
                            If DS.StagesR(MyN).UseWallKpC Then
                                S(1, im) = CType(CType(S(1, im), String) & ", KpC= " & CStr(Math.Round(2 * Math.Sqrt(1 + (DS.MyWall(1).adhesionPerSu / 100)), 3)), String)
                            Else
                                S(1, im) = CType(CType(S(1, im), String) & ", KpC= 2", String)
                            End If
                        End If
                    End If
                End If
            End If
        End If


        ' Rows are appended in array order for the combinations that match this section and stage.
        ' The number in each label is the array index i, so numbers skip when other combinations
        ' belong elsewhere. Units come from GeneralInfo rather than MyI.
        If SLcomb IsNot Nothing Then
            Dim nsl As Integer = SLcomb.GetUpperBound(0)
            For i = 0 To nsl
                If SLcomb(i).BelongsToDSandStage(DSindex, MyN) Then
                    im = im + 1
                    S(0, im) = "Trench comb " & CStr(i) & ": gsl= " & CStr(SLcomb(i).Gsl) & " " & GeneralInfo.UnitDS
                    S(1, im) = "Dslurry= " & CStr(SLcomb(i).Dslurry) & " " & GeneralInfo.UnitL & ", Lpanel= " & CStr(SLcomb(i).Ls) & " " & GeneralInfo.UnitL
                End If
            Next
        End If

        Dx = CType(Dx + n11.Width, Integer)
        WATER = "Water"
        If LangNumber = 1 Then WATER = "Acqua"
        WATER = WATER & " g= " & CStr(Math.Round(GWT.g, 3)) & " " & MyI.UnitDS & vbCrLf
        If LangNumber = 1 Then
            WATER = WATER & "Tipo: "
        Else
            WATER = WATER & "Mode: "
        End If
        Select Case GWT.Mode(MyN)
            Case 1
                If LangNumber = 1 Then
                    MSG = "Idrostatico"
                    If GWT.UseLining(MyN) Then MSG = "Idrost.+tampone"
                Else
                    MSG = "Hydrostatic"
                    If GWT.UseLining(MyN) Then MSG = "Hydrost.+lining"
                End If
            Case 2
                If LangNumber = 1 Then
                    MSG = "Flusso 1D"
                    If GWT.UseLining(MyN) Then MSG = "No flusso, usare tampone"
                Else
                    MSG = "Simple flow"
                    If GWT.UseLining(MyN) Then MSG = "No flow, lining used."
                End If
            Case 3
                If LangNumber = 1 Then
                    MSG = "Flownet"
                    If GWT.UseLining(MyN) Then MSG = "Flownet (no tampone in an. classica)"
                Else
                    NLargs = "Flownet"
                    If GWT.UseLining(MyN) Then MSG = "Flownet (No lining-classic)"
                End If
            Case 4
                If LangNumber = 1 Then
                    MSG = "Pressioni utente"
                    If GWT.UseLining(MyN) Then MSG = "Press. utente, tampone"
                Else
                    MSG = "User-Tab"
                    If GWT.UseLining(MyN) Then MSG = "User press., lining"
                End If
        End Select
        WATER = WATER & MSG & vbCrLf
        UNDR = "EL_L= " & CStr(Math.Round(GWT.Z(MyN), 3)) & " EL_R= " & CStr(Math.Round(GWT.Zexc(MyN), 3))
        WATER = WATER & UNDR
        Sbrush.Dispose()

    End Sub
    ''' <summary>
    ''' Returns one string summarising a stage's classical assumptions. It holds a drained-state
    ''' header line, then the drive and resist descriptions each followed by DIVS, then the
    ''' earthquake accelerations when enabled. The function name holds the header until drive takes
    ''' over as the accumulator.
    ''' </summary>
    Public Function GET_ClassicalAssumptions(ByRef ST As Stage, ByRef DIVS As String) As String

        Dim drive As String
        Dim resist As String
        Dim im As Integer = ST.SoilCode_Index
        Dim jm As Integer = ST.SoilCode_Case

        GET_ClassicalAssumptions = "Classical: "
        ' A value outside 0 to 2 adds no drained-state text, leaving "Classical: " followed only
        ' by the line break.
        Select Case ST.UndrainedAnalysis
            Case 0
                GET_ClassicalAssumptions = GET_ClassicalAssumptions & "-Drained "
            Case 1
                GET_ClassicalAssumptions = GET_ClassicalAssumptions & "-Undrained "
            Case 2
                GET_ClassicalAssumptions = GET_ClassicalAssumptions & "-Undr par. "
        End Select
        GET_ClassicalAssumptions = GET_ClassicalAssumptions & vbCrLf

        'DRIVE FLAGS
        If ST.Drive_Ka Then drive = "Ka"
        ' Each matching drive flag overwrites the previous text, so the last set flag wins. If
        ' none is set, drive stays Nothing and concatenation treats it as empty, leaving only any
        ' ", + d" suffix.
        If ST.Drive_KaTrapezoid Then
            drive = "Ka-Trap"
            drive = drive & ", Km= " & CStr(Math.Round(ST.Drive_Ka_Mult, 3))
            drive = drive & ", Htr(%)= " & CStr(Math.Round(ST.Drive_Ka_Htri, 0)) & "/" & CStr(Math.Round(ST.Drive_Ka_HtriBot, 0))
        End If
        If ST.Drive_FHWA Then
            drive = "FHWA"
            drive = drive & ", Km= " & CStr(Math.Round(ST.Drive_Ka_Mult, 3))
            drive = drive & ", m= " & CStr(Math.Round(ST.mClay, 3))
        End If
        If ST.Drive_Ko Then drive = "Ko"
        If ST.Drive_Peck Then
            drive = "Peck 1969"
            drive = drive & ", m= " & CStr(Math.Round(ST.mClay, 3))
        End If
        If ST.Drive_TwoStep_Rect Then
            drive = "2 Step Rect"
            drive = drive & ", RM1= " & CStr(Math.Round(ST.Drive_TwoStep_RM1, 3)) & "x H"
            drive = drive & ", RM2= " & CStr(Math.Round(ST.Drive_TwoStep_RM2, 3)) & "x H"
        End If
        If ST.Drive_Custom Then drive = "User Def."
        ' The friction suffix here is ", + d" with no method name, and it is appended even to
        ' "User Def.", which this function does not translate.
        If ST.UseWallFRA Then drive = drive & ", + d"

        ' From here on, drive holds the whole result so far, header included, and later parts are
        ' appended to it.
        drive = GET_ClassicalAssumptions & "Drive: " & drive
        drive = drive & DIVS

        'RESIST FLAGS
        If ST.Resist_Ko Then resist = "Ko"
        ' Resist precedence matches the table: later flags win, so a Kp divisor overrides plain Kp
        ' and the Ko forms.
        If ST.Resist_Ko_Custom Then resist = "Ko x " & CStr(Math.Round(ST.Resist_Ko_M, 3))
        If ST.Resist_Kp Then resist = "Kp"
        If ST.Resist_KpMult Then resist = "Kp/" & CStr(Math.Round(ST.Resist_KpDIV, 3))
        ' The friction method is joined with a space rather than a hyphen, giving e.g. "Kp,+ d
        ' Caquot".
        If ST.UseWallFRP Then
            resist = resist & ",+ d"
            If ST.Resist_UseCaquot Then
                resist = resist & " Caquot"
            ElseIf ST.Resist_UseLancellotta Then
                resist = resist & " Lancellotta"
            Else
                resist = resist & " Coulomb"
            End If
        End If

        ' Example with DIVS = "; ", drained, Drive_Ka with wall friction and Resist_Kp: the result
        ' is "Classical: -Drained ", a line break, then "Drive: Ka, + d; Resist: Kp;" with the
        ' separators as given.
        drive = drive & " Resist: " & resist & DIVS

        ' Accelerations are rounded to two decimals here, compared with three in the table.
        If ST.EQ_Use Then
            drive = drive & " EQ: Ax= " & CStr(Math.Round(ST.EQ_ax, 2)) & "g, Az= " & CStr(Math.Round(ST.EQ_ay, 2)) & "g "
        End If

        Return drive

    End Function

End Module
