' Builds a two-column table of the analysis assumptions for one stage.
' Generate_AssumptionsQuickTable works in two passes. The first pass counts how many rows the
' enabled options will produce and sizes the caller's array S to that count. The second pass fills
' S in the same order, using a running row index, so both passes must agree on which conditions
' add a row. Column 0 holds the label and column 1 the value, each with an English and an Italian
' wording chosen by the module-level LangNumber (1 gives Italian). Data comes from the stage
' settings ST, the design section DS with its left and right wall stages, the groundwater data
' GWT, and module-level tables of load combinations, concrete codes and steel codes.
Partial Module ModMain


#Region "Procedure For FEM-Design-Work"

    ''' <summary>
    ''' Fills S with label/value pairs for stage MyN: S(0, r) is the label and S(1, r) the value of
    ''' row r. S is replaced by a new array, so anything it held on entry is lost. MyN indexes the
    ''' per-stage arrays of DS (Stages, StagesR) and of GWT (Mode, UseLining, Z, Zexc), so it must
    ''' be a valid stage index for each of them.
    ''' </summary>
    Public Sub Generate_AssumptionsQuickTable(ByRef S(,) As String, ByRef MyN As Integer, ByRef ST As Stage, ByRef GWT As MODwater.GroundWater, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef DS As MOD_DesignSections.DesignSection, ByRef MyFont As Drawing.Font)
        Dim MyBrush As New System.Drawing.SolidBrush(Drawing.Color.Black)
        Dim MyText As String
        Dim LeftWallAssumption As String
        Dim LeftWall_WaterAssumption As String
        Dim CombName As String = Nothing
        Dim RightWallAssumption As String = Nothing
        Dim StringHelp1, StringHelp2 As String
        Dim MySize As System.Drawing.SizeF
        Dim MyRows As Integer
        Dim DK As String = Nothing
        Dim Ax_Eq As String
        Dim Az_Eq As String
        Dim Method_EQ As String
        Dim Water_EQ As String
        Dim EQ_Height As String
        Dim cc, cL, cR As Integer
        Dim LoadCombinationIndex_Design As Integer
        Dim myMaxWidth As Integer

        ' MyRows is the last row index, not a count, so it starts at -1. For example, springs
        ' alone with no other option gives -1 + 5 + 2 = 6, which means rows 0 to 6: concrete,
        ' steel, settings, drain state, water, drive and resist.
        MyRows = -1

        ' DK is a suffix added to the drive and resist labels. It stays Nothing, which
        ' concatenates as empty text, unless custom line mode is on and layer lines exist.
        If DS.UseCustomLineMode = True Then
            If DS.LayerLines IsNot Nothing Then
                DK = "-Wedge"
            End If
        End If

        ' The non-linear block writes five rows: settings, clay drain state, water, drive Ka and
        ' resist Kp. The surcharge-method row is counted separately and looks only at the first
        ' stage, DS.Stages(0).
        If ST.UseSprings = True Then MyRows = MyRows + 5
        If ST.UseSprings = True AndAlso DS.Stages(0).STRIP_UseParatie = True Then
            MyRows = MyRows + 1
        End If

        ' The limit-equilibrium block writes header, water, drive and resist rows. It adds its own
        ' clay drain row only when the non-linear block has not already written one, hence 4 or 5.
        If ST.UseConventional = True Then
            If ST.UseSprings = True Then
                MyRows = MyRows + 4
            Else
                MyRows = MyRows + 5
            End If
        End If

        ' This must use the same condition as the mElastic.Loads row written later, or the row
        ' count and the filled rows will disagree.
        If ST.mElasticLoads > 1 Or ST.UseElasticityRigidityEquations = True Then MyRows = MyRows + 1

        cL = -1
        cR = -1
        ' The combination row is counted and written only when the index lies inside
        ' LoadCombinations. cR keeps the valid index, or -1, and is what the fill pass tests.
        If DS.UseLoadCombination = True And DS.LoadCombinationIndex >= 0 Then
            ' If LoadCombinations cannot be queried (for example when it is Nothing), the
            ' exception is caught, cL is reset and no combination row is produced.
            Try
                cL = LoadCombinations.GetUpperBound(0)
                If DS.LoadCombinationIndex <= cL Then
                    cR = DS.LoadCombinationIndex
                    MyRows = MyRows + 1
                End If
            Catch ex As Exception
                cL = -1
            End Try
        End If

        ' The second wall adds header, drive and resist rows. Its adhesion row is counted
        ' separately further down.
        If ST.UseConventional = True And DS.UseRightWall = True Then
            MyRows = MyRows + 3
        End If

        ' Five earthquake rows are counted whenever EQ_Use is set. They are written inside the
        ' non-linear block, or inside the limit-equilibrium block only when springs are off.
        If ST.EQ_Use = True Then
            MyRows = MyRows + 5
            ' Ax_Eq and Az_Eq are strings, so the rounded values are converted to text here. Az is
            ' taken from EQ_ay.
            Ax_Eq = Math.Round(ST.EQ_ax, 3)
            Az_Eq = Math.Round(ST.EQ_ay, 3)
            If ST.EQ_WallIsRigid = False Then
                ' Method text is chosen by the EQ_Method code. For the two Wood methods, Ru is
                ' shown only with spring analysis. A code outside 0 to 6 leaves Method_EQ as
                ' Nothing.
                Select Case ST.EQ_Method
                    Case 0 : Method_EQ = "Semirigid"
                        Method_EQ = Method_EQ & ", B= " & Math.Round(ST.EQ_B, 3)
                    Case 1 : Method_EQ = "Richards-Shi"
                    Case 2 : Method_EQ = "Building code" : If LangNumber = 1 Then Method_EQ = "Normativa"
                    Case 3 : Method_EQ = "User"
                    Case 4 : Method_EQ = "Wood-Auto" : If ST.UseSprings = True Then Method_EQ = Method_EQ & ", Ru= " & Math.Round(ST.EQ_Ru, 3)
                    Case 5 : Method_EQ = "Mononobe"
                    Case 6 : Method_EQ = "Wood-Manual" : If ST.UseSprings = True Then Method_EQ = Method_EQ & ", Ru= " & Math.Round(ST.EQ_Ru, 3)
                End Select

                ' When EQ_Rmethod is 1, an R suffix is added. Only code index 1 has a name; every
                ' other index shows None.
                If ST.EQ_Rmethod = 1 Then
                    Dim Mys As String = "None"
                    Select Case ST.EQ_CodeIndex
                        Case 0
                        Case 1 : Mys = "ITA 08"
                        Case 2
                    End Select
                    Method_EQ = Method_EQ & ", R= " & Mys
                End If

            Else
                ' A rigid wall replaces the method text entirely, so neither EQ_Method nor the R
                ' suffix is shown.
                Method_EQ = "Rigid (Wall)" : If LangNumber = 1 Then Method_EQ = "Paratia rigida"
            End If
            ' EQ_kFlag values -1, 0 and 1 map to automatic, impervious and pervious seismic water
            ' behaviour. Any other value leaves Water_EQ empty.
            Select Case ST.EQ_kFlag
                Case -1 : Water_EQ = "Automatic EC8" : If LangNumber = 1 Then Water_EQ = "Automatico EC8"
                Case 0 : Water_EQ = "Impervious" : If LangNumber = 1 Then Water_EQ = "Impervio"
                Case 1 : Water_EQ = "Pervious" : If LangNumber = 1 Then Water_EQ = "Pervio"
            End Select
            ' EQ_Hexc selects whether the seismic height label refers to the excavation height or
            ' the wall height.
            If ST.EQ_Hexc = True Then
                EQ_Height = "H excavation" : If LangNumber = 1 Then EQ_Height = "H scavo"
            Else
                EQ_Height = "H wall" : If LangNumber = 1 Then EQ_Height = "H paratia"
            End If
        End If

        ' Two rows are always added, for the concrete code and steel code entries.
        MyRows = MyRows + 2
        If ST.UseConventional = True Then
            ' Adhesion rows need three things: an undrained setting of at least 1 for stage MyN, a
            ' positive adhesion percentage on the wall, and KaC or KpC enabled. The right wall
            ' still tests the left-wall stage's UndrainedAnalysis, as the fill pass does.
            If DS.Stages(MyN).UndrainedAnalysis < 1 Then
            Else
                If DS.MyWall(0).adhesionPerSu > 0 Then
                    If DS.Stages(MyN).UseWallKaC = True Or DS.Stages(MyN).UseWallKpC = True Then
                        MyRows = MyRows + 1
                    End If
                End If

                If DS.UseRightWall = True Then
                    If DS.MyWall(1).adhesionPerSu > 0 Then
                        If DS.StagesR(MyN).UseWallKaC = True Or DS.StagesR(MyN).UseWallKpC = True Then
                            MyRows = MyRows + 1
                        End If
                    End If
                End If
            End If
        End If

        ' ReDim without Preserve allocates a fresh array, so any row that is never filled stays
        ' Nothing.
        ReDim S(1, MyRows)

        ' MyText becomes the water label: unit weight g with its units, then a line break, so the
        ' label spans two lines.
        MyText = "Water" : If LangNumber = 1 Then MyText = "Acqua"
        MyText = MyText & " g= " & Math.Round(GWT.g, 3) & " " & MyI.UnitDS & vbNewLine
        LeftWall_WaterAssumption = ""
        ' Picks the water mode text for the table, with a separate wording when a lining is used
        ' at this stage. Modes outside 1 to 4 leave it empty.
        Select Case GWT.Mode(MyN)
            Case 1
                If LangNumber = 1 Then
                    LeftWall_WaterAssumption = "Idrostatico"
                    If GWT.UseLining(MyN) = True Then LeftWall_WaterAssumption = "Idrost.+tampone"
                Else
                    LeftWall_WaterAssumption = "Hydrostatic"
                    If GWT.UseLining(MyN) = True Then LeftWall_WaterAssumption = "Hydrost.+lining"
                End If
            Case 2
                If LangNumber = 1 Then
                    LeftWall_WaterAssumption = "Flusso 1D"
                    If GWT.UseLining(MyN) = True Then LeftWall_WaterAssumption = "No flusso, usare tampone"
                Else
                    LeftWall_WaterAssumption = "Simple flow"
                    If GWT.UseLining(MyN) = True Then LeftWall_WaterAssumption = "No flow, lining used."

                End If
            Case 3
                If LangNumber = 1 Then
                    LeftWall_WaterAssumption = "Flownet"
                    If GWT.UseLining(MyN) = True Then LeftWall_WaterAssumption = "Flownet (no tampone in an. classica)"
                Else
                    LeftWall_WaterAssumption = "Flownet"
                    If GWT.UseLining(MyN) = True Then LeftWall_WaterAssumption = "Flownet (No lining-classic)"
                End If
            Case 4
                If LangNumber = 1 Then
                    LeftWall_WaterAssumption = "Pressioni utente"
                    If GWT.UseLining(MyN) = True Then LeftWall_WaterAssumption = "Press. utente, tampone"
                Else
                    LeftWall_WaterAssumption = "User-Tab"
                    If GWT.UseLining(MyN) = True Then LeftWall_WaterAssumption = "User press., lining"
                End If
        End Select



        ' cc is the index of the last written row. Each block increments it before writing, so it
        ' ends at MyRows only when the counts above match the rows written below.
        cc = -1
        If cR >= 0 Then
            cc = cc + 1
            S(0, cc) = "Load Combination " & cR : If LangNumber = 1 Then S(0, cc) = "Comb. Carico" & cR
            ' cR was checked against the upper bound of LoadCombinations above, so this lookup is
            ' in range.
            CombName = LoadCombinations(cR).Name
            S(1, cc) = CombName
        End If

        cc = cc + 1
        S(0, cc) = "Concrete Code:" : If LangNumber = 1 Then S(0, cc) = "Codice CA:"

        ' An invalid ConcCodeIndex, or a missing table, throws, and the value falls back to Not
        ' found. The NO Wall Design suffix marks sections where structural design is switched off.
        Try
            S(1, cc) = ConcreteCodes(DS.ConcCodeIndex).Name
            If DS.DoNotPerformStructuralDesign = True Then S(1, cc) = S(1, cc) & " (NO Wall Design)"
        Catch ex As Exception
            S(1, cc) = "Not found"
        End Try

        cc = cc + 1
        S(0, cc) = "Steel Code:" : If LangNumber = 1 Then S(0, cc) = "Codice Acciaio:"

        ' The steel code uses the same fallback, except that the Italian text shows N/A.
        Try
            S(1, cc) = SteelCodes(DS.MySteelCode).Name
            If DS.DoNotPerformStructuralDesign = True Then S(1, cc) = S(1, cc) & " (NO Wall Design)"
        Catch ex As Exception
            S(1, cc) = "Not found"
            If LangNumber = 1 Then S(1, cc) = "N/A"
        End Try


        ' mElasticLoads is rounded to three decimals and converted to text. The equations note is
        ' appended when rigidity equations are in use.
        If ST.mElasticLoads > 1 Or ST.UseElasticityRigidityEquations = True Then
            cc = cc + 1
            S(0, cc) = "mElastic.Loads"
            S(1, cc) = Math.Round(ST.mElasticLoads, 3)
            If ST.UseElasticityRigidityEquations = True Then S(1, cc) = S(1, cc) & ", Equations w rigidity"
        End If

        ' The non-linear block must write exactly the five rows counted, plus the surcharge and
        ' seismic rows when those were counted.
        If ST.UseSprings = True Then

            StringHelp1 = ""
            LeftWallAssumption = ""
            StringHelp2 = ""

            cc = cc + 1
            S(0, cc) = "Non linear"
            S(1, cc) = "Assumptions: "
            If LangNumber = 1 Then
                S(0, cc) = "Non lineare"
                S(1, cc) = "Impostazioni: "
            End If
            ' ControlESP picks the TSP or ESP tag that follows the settings label.
            If DS.ControlESP = True Then
                S(1, cc) = S(1, cc) & "TSP"
            Else
                S(1, cc) = S(1, cc) & "ESP"
            End If


            cc = cc + 1
            ' UndrainedAnalysis values 0, 1 and 2 give drained, undrained and default. Any other
            ' value leaves the text empty, as it was reset just above.
            Select Case ST.UndrainedAnalysis
                Case 0 : LeftWallAssumption = "Drained" : If LangNumber = 1 Then LeftWallAssumption = "Drenato"
                Case 1 : LeftWallAssumption = "Undrained" : If LangNumber = 1 Then LeftWallAssumption = "Non drenato"
                Case 2 : LeftWallAssumption = "Default"
            End Select

            S(0, cc) = "Drain State Clays"
            If LangNumber = 1 Then S(0, cc) = "Cond. Argille"
            S(1, cc) = LeftWallAssumption

            cc = cc + 1
            S(0, cc) = MyText
            S(1, cc) = LeftWall_WaterAssumption


            ' Only stage 0 controls this row, matching the row count. Beta is shown in degrees,
            ' rounded to three decimals.
            If DS.Stages(0).STRIP_UseParatie = True Then
                cc = cc + 1
                StringHelp1 = "Adv. NL surcharge method"
                If LangNumber = 1 Then StringHelp1 = "Metodo carico Paratie"
                StringHelp2 = "Beta= " & Math.Round(DS.Stages(0).STRIP_BETA, 3) & " deg"
                S(0, cc) = StringHelp1
                S(1, cc) = StringHelp2
            End If

            ' With springs on, the earthquake rows are written here. The limit-equilibrium block
            ' skips its copy in that case, so the rows appear once.
            If ST.EQ_Use = True Then
                cc = cc + 1
                S(0, cc) = "EQ. Ax (g)="
                If LangNumber = 1 Then S(0, cc) = "Sisma Ax (g)="
                S(1, cc) = Ax_Eq
                cc = cc + 1
                S(0, cc) = "EQ. Az (g) +Up = "
                If LangNumber = 1 Then S(0, cc) = "Sisma Az(g) +Su="
                S(1, cc) = Az_Eq
                cc = cc + 1
                S(0, cc) = "EQ. Method"
                If LangNumber = 1 Then S(0, cc) = "Sisma Met."
                S(1, cc) = Method_EQ
                cc = cc + 1
                S(0, cc) = "EQ. Water"
                If LangNumber = 1 Then S(0, cc) = "Sisma Acqua"
                S(1, cc) = Water_EQ
                cc = cc + 1
                S(0, cc) = "EQ. Height"
                If LangNumber = 1 Then S(0, cc) = "Sisma Altezza"
                S(1, cc) = EQ_Height
            End If


            ' DK adds the wedge suffix to this label when custom layer lines are active.
            cc = cc + 1
            S(0, cc) = "Drive Ka" & DK
            If LangNumber = 1 Then S(0, cc) = "Agente Ka" & DK
            StringHelp1 = "Ka"
            ' In a single-line If, every statement after the colon belongs to the Then part, so
            ' the Italian text is applied only for a custom drive.
            If ST.Drive_Custom = True Then StringHelp1 = "User Def." : If LangNumber = 1 Then StringHelp1 = "Utente"
            ' With wall friction adjustment enabled, a non-custom drive shows Ka with Coulomb
            ' friction, or Rankine when friction is off. A custom drive keeps its text. With the
            ' adjustment disabled, the text is just Ka or the custom label.
            If EnableWallFrictionAdjust = True Then
                If ST.UseWallFRA = True And ST.Drive_Custom = False Then
                    StringHelp1 = StringHelp1 + ", + d-Coul"
                ElseIf ST.UseWallFRA = False And ST.Drive_Custom = False Then
                    StringHelp1 = "Rankine (Coul. d=0)"
                End If
            End If
            S(1, cc) = StringHelp1

            cc = cc + 1
            StringHelp2 = "Kp"
            S(0, cc) = "Resist Kp" & DK
            If LangNumber = 1 Then S(0, cc) = "Resistente Kp" & DK
            StringHelp2 = "Kp"
            ' With friction adjustment on and passive friction used, the text is Kp plus the
            ' method: Caquot first, then Lancellotta, otherwise Coulomb. With friction off it
            ' shows Rankine, and with the adjustment disabled it stays plain Kp.
            If EnableWallFrictionAdjust = True Then
                If ST.UseWallFRP = True Then
                    StringHelp2 = StringHelp2 & ",+ d"
                    If ST.Resist_UseCaquot = True Then
                        StringHelp2 = StringHelp2 & "-Caquot"
                    ElseIf ST.Resist_UseLancellotta = True Then
                        StringHelp2 = StringHelp2 & "-Lancellotta"
                    Else
                        StringHelp2 = StringHelp2 & "-Coul."
                    End If
                Else
                    StringHelp2 = "Rankine (Coul. d=0)"
                End If
            End If
            S(1, cc) = StringHelp2
        End If

        ' Starts the limit-equilibrium block for the first wall. The header mentions hinge-beam
        ' span moments when UseSimpleSpanMoments is set.
        If ST.UseConventional = True Then
            cc = cc + 1
            If LangNumber = 1 Then
                S(0, cc) = "Paratia 1 an. classica"
                S(1, cc) = "Impostazioni"
                If ST.UseSimpleSpanMoments = True Then S(1, cc) = "Impostazioni (hinge beam)"
            Else
                S(0, cc) = "1st Wall Limit Equilibrium"
                S(1, cc) = "Assumptions"
                If ST.UseSimpleSpanMoments = True Then S(1, cc) = "Assumptions (hinge beam)"
            End If

            ' The clay drain state is written here only when the non-linear block did not already
            ' write it, which matches the 4-or-5 row count.
            If ST.UseSprings = False Then
                cc = cc + 1
                Select Case ST.UndrainedAnalysis
                    Case 0 : LeftWallAssumption = "Drained" : If LangNumber = 1 Then LeftWallAssumption = "Drenato"
                    Case 1 : LeftWallAssumption = "Undrained" : If LangNumber = 1 Then LeftWallAssumption = "Non drenato"
                    Case 2 : LeftWallAssumption = "Default"
                End Select

                S(0, cc) = "Drain State Clays"
                If LangNumber = 1 Then S(0, cc) = "Cond. Argille"
                S(1, cc) = LeftWallAssumption
            End If

            cc = cc + 1
            S(0, cc) = MyText
            S(1, cc) = LeftWall_WaterAssumption

            If ST.EQ_Use = True And ST.UseSprings = False Then
                cc = cc + 1
                S(0, cc) = "EQ. Ax (g)="
                If LangNumber = 1 Then S(0, cc) = "Sisma Ax(g)="
                S(1, cc) = Ax_Eq
                cc = cc + 1
                S(0, cc) = "EQ. Az (g) +Up = "
                If LangNumber = 1 Then S(0, cc) = "Sisma Az(g) +Su="
                S(1, cc) = Az_Eq
                cc = cc + 1
                S(0, cc) = "EQ. Method"
                If LangNumber = 1 Then S(0, cc) = "Sisma Met."
                S(1, cc) = Method_EQ
                cc = cc + 1
                S(0, cc) = "EQ. Water"
                If LangNumber = 1 Then S(0, cc) = "Sisma Acqua"
                S(1, cc) = Water_EQ
                cc = cc + 1
                S(0, cc) = "EQ. Height"
                If LangNumber = 1 Then S(0, cc) = "Sisma Altezza"
                S(1, cc) = EQ_Height
            End If

            ' The drive options are tested in sequence and each later match overwrites the text.
            ' Precedence is therefore custom, two-step rectangle, Peck, Ko, FHWA, trapezoid, Ka.
            ' For example, Drive_Ka and Drive_Peck both set with mClay 0.4 gives "Peck 1969, m=
            ' 0.4". If no option is set, the text stays empty.
            StringHelp1 = ""
            If ST.Drive_Ka = True Then StringHelp1 = "Ka"
            If ST.Drive_KaTrapezoid = True Then
                StringHelp1 = "Ka-Trap"
                StringHelp1 = StringHelp1 & "Km= " & Math.Round(ST.Drive_Ka_Mult, 3)
                StringHelp1 = StringHelp1 & "Htr(%)= " & Math.Round(ST.Drive_Ka_Htri, 0) & "/" & Math.Round(ST.Drive_Ka_HtriBot, 0)
            End If

            If ST.Drive_FHWA = True Then
                StringHelp1 = "FHWA"
                StringHelp1 = StringHelp1 & ", Km= " & Math.Round(ST.Drive_Ka_Mult, 3)
                StringHelp1 = StringHelp1 & ", m= " & Math.Round(ST.mClay, 3)
            End If
            If ST.Drive_Ko = True Then StringHelp1 = "Ko"

            If ST.Drive_Peck = True Then
                StringHelp1 = "Peck 1969"
                StringHelp1 = StringHelp1 & ", m= " & Math.Round(ST.mClay, 3)
            End If

            If ST.Drive_TwoStep_Rect = True Then
                StringHelp1 = "2 Step Rect"
                StringHelp1 = StringHelp1 & ", RM1= " & Math.Round(ST.Drive_TwoStep_RM1, 3) & "x H"
                StringHelp1 = StringHelp1 & ", RM2= " & Math.Round(ST.Drive_TwoStep_RM2, 3) & "x H"
            End If

            If ST.Drive_Custom = True Then StringHelp1 = "User Def." : If LangNumber = 1 Then StringHelp1 = "Utente"
            ' Wall friction is appended whichever drive option won, including the empty case.
            If ST.UseWallFRA = True Then StringHelp1 += ", + d-Coul"
            cc = cc + 1
            S(0, cc) = "Drive" & DK
            If LangNumber = 1 Then S(0, cc) = "Agente" & DK
            S(1, cc) = StringHelp1


            ' Resistance uses the same overwrite pattern: KpMult beats Kp, which beats custom Ko,
            ' which beats Ko. For example, Resist_KpDIV 1.5 shows Kp/1.5.
            StringHelp2 = ""
            If ST.Resist_Ko = True Then StringHelp2 = "Ko"
            If ST.Resist_Ko_Custom = True Then StringHelp2 = "Ko x " & Math.Round(ST.Resist_Ko_M, 3)
            If ST.Resist_Kp = True Then StringHelp2 = "Kp"

            If ST.Resist_KpMult = True Then StringHelp2 = "Kp/" & Math.Round(ST.Resist_KpDIV, 3)
            ' The passive friction suffix tries Caquot first, then Lancellotta, and otherwise uses
            ' Coulomb.
            If ST.UseWallFRP = True Then
                StringHelp2 = StringHelp2 & ",+ d"
                If ST.Resist_UseCaquot = True Then
                    StringHelp2 = StringHelp2 & "-Caquot"
                ElseIf ST.Resist_UseLancellotta = True Then
                    StringHelp2 = StringHelp2 & "-Lancellotta"
                Else
                    StringHelp2 = StringHelp2 & "-Coul."
                End If
            End If

            cc = cc + 1
            S(0, cc) = "Resist" & DK
            If LangNumber = 1 Then S(0, cc) = "Resistente" & DK
            ' The passive pressure cap is appended after the friction text, in the stress unit
            ' MyI.UnitS.
            If ST.UseMaxPassivePressure = True Then StringHelp2 = StringHelp2 & " (Max= " & Math.Round(ST.PassiveMaxPressure, 3) & " " & MyI.UnitS & ")"
            S(1, cc) = StringHelp2


            ' The adhesion row condition mirrors the count pass: an undrained setting of at least
            ' 1, a positive adhesionPerSu on wall 0, and KaC or KpC enabled for this stage.
            If DS.Stages(MyN).UndrainedAnalysis < 1 Then
            Else
                If DS.MyWall(0).adhesionPerSu > 0 Then
                    If DS.Stages(MyN).UseWallKaC = True Or DS.Stages(MyN).UseWallKpC = True Then
                        cc = cc + 1
                        S(0, cc) = "Vert. adhesion Su(%)"
                        S(1, cc) = DS.MyWall(0).adhesionPerSu & "%, "
                        If DS.Stages(MyN).UseWallKaC = True Then

                            ' KaC = 2*sqrt(1 + a/100), where a is the adhesion percentage. For
                            ' example, a = 50 gives 2*sqrt(1.5) = 2.449. Without the flag, the
                            ' plain value 2 is shown; KpC below follows the same rule.
                            S(1, cc) = S(1, cc) & "KaC= " & Math.Round(2 * Math.Sqrt(1 + (DS.MyWall(0).adhesionPerSu / 100)), 3)
                        Else
                            S(1, cc) = S(1, cc) & "KaC= 2"
                        End If

                        If DS.Stages(MyN).UseWallKpC = True Then

                            S(1, cc) = S(1, cc) & ", KpC= " & Math.Round(2 * Math.Sqrt(1 + (DS.MyWall(0).adhesionPerSu / 100)), 3)
                        Else
                            S(1, cc) = S(1, cc) & ", KpC= 2"
                        End If

                    End If
                End If
            End If


            ' The second-wall block reads DS.StagesR(MyN) and wall index 1, but otherwise repeats
            ' the first wall's option precedence.
            If DS.UseRightWall = True Then
                cc = cc + 1
                If LangNumber = 1 Then
                    S(0, cc) = "Paratia 2 an. classica"
                    S(1, cc) = "Impostazioni"
                Else
                    S(0, cc) = "2nd wall classic"
                    S(1, cc) = "Assumptions"
                End If
                RightWallAssumption = ""
                If DS.StagesR(MyN).Drive_Ka = True Then RightWallAssumption = "Ka"
                If DS.StagesR(MyN).Drive_KaTrapezoid = True Then
                    RightWallAssumption = "Ka-Trap"
                    RightWallAssumption = RightWallAssumption & "Km= " & Math.Round(DS.StagesR(MyN).Drive_Ka_Mult, 3)
                    RightWallAssumption = RightWallAssumption & "Htr(%)= " & Math.Round(DS.StagesR(MyN).Drive_Ka_Htri, 0) & "/" & Math.Round(DS.StagesR(MyN).Drive_Ka_HtriBot, 0)
                End If

                If DS.StagesR(MyN).Drive_FHWA = True Then
                    RightWallAssumption = "FHWA"
                    RightWallAssumption = RightWallAssumption & ", Km= " & Math.Round(DS.StagesR(MyN).Drive_Ka_Mult, 3)
                    RightWallAssumption = RightWallAssumption & ", m= " & Math.Round(DS.StagesR(MyN).mClay, 3)
                End If
                If DS.StagesR(MyN).Drive_Ko = True Then RightWallAssumption = "Ko"

                If DS.StagesR(MyN).Drive_Peck = True Then
                    RightWallAssumption = "Peck 1969"
                    RightWallAssumption = RightWallAssumption & ", m= " & Math.Round(DS.StagesR(MyN).mClay, 3)
                End If

                If DS.StagesR(MyN).Drive_TwoStep_Rect = True Then
                    RightWallAssumption = "2 Step Rect"
                    RightWallAssumption = RightWallAssumption & ", RM1= " & Math.Round(DS.StagesR(MyN).Drive_TwoStep_RM1, 3) & "x H"
                    RightWallAssumption = RightWallAssumption & ", RM2= " & Math.Round(DS.StagesR(MyN).Drive_TwoStep_RM2, 3) & "x H"
                End If

                ' A custom drive again overrides every earlier option, and the friction suffix
                ' follows it.
                If DS.StagesR(MyN).Drive_Custom = True Then RightWallAssumption = "User Def." : If LangNumber = 1 Then RightWallAssumption = "Utente"
                If DS.StagesR(MyN).UseWallFRA = True Then RightWallAssumption += ", + d-Coul"

                cc = cc + 1
                S(0, cc) = "Drive"
                If LangNumber = 1 Then S(0, cc) = "Agente"
                S(1, cc) = RightWallAssumption

                StringHelp1 = ""
                If DS.StagesR(MyN).Resist_Ko = True Then StringHelp1 = "Ko"
                If DS.StagesR(MyN).Resist_Ko_Custom = True Then StringHelp1 = "Ko x " & Math.Round(DS.StagesR(MyN).Resist_Ko_M, 3)
                If DS.StagesR(MyN).Resist_Kp = True Then StringHelp1 = "Kp"
                If DS.StagesR(MyN).Resist_KpMult = True Then StringHelp1 = "Kp/" & Math.Round(DS.StagesR(MyN).Resist_KpDIV, 3)
                ' The passive friction suffix for the second wall has the same order: Caquot, then
                ' Lancellotta, otherwise Coulomb.
                If DS.StagesR(MyN).UseWallFRP = True Then
                    StringHelp1 = StringHelp1 & ",+ d"
                    If DS.StagesR(MyN).Resist_UseCaquot = True Then
                        StringHelp1 = StringHelp1 & "-Caquot"
                    ElseIf DS.StagesR(MyN).Resist_UseLancellotta = True Then
                        StringHelp1 = StringHelp1 & "-Lancellotta"
                    Else
                        StringHelp1 = StringHelp1 & "-Coul."
                    End If
                End If

                cc = cc + 1
                S(0, cc) = "Resist"
                If LangNumber = 1 Then S(0, cc) = "Resistente"
                ' The second wall's passive pressure cap also uses the stress unit MyI.UnitS.
                If DS.StagesR(MyN).UseMaxPassivePressure = True Then StringHelp1 = StringHelp1 & " (Max= " & Math.Round(DS.StagesR(MyN).PassiveMaxPressure, 3) & " " & MyI.UnitS & ")"
                S(1, cc) = StringHelp1

                ' This undrained test reads the left-wall stage DS.Stages(MyN), which is the same
                ' condition used when counting this row.
                If DS.Stages(MyN).UndrainedAnalysis < 1 Then
                Else
                    If DS.MyWall(1).adhesionPerSu > 0 Then
                        If DS.StagesR(MyN).UseWallKaC = True Or DS.StagesR(MyN).UseWallKpC = True Then
                            cc = cc + 1
                            S(0, cc) = "Vert. adhesion Su(%)"
                            S(1, cc) = DS.MyWall(1).adhesionPerSu & "%, "
                            If DS.StagesR(MyN).UseWallKaC = True Then

                                ' Uses the same KaC formula with the second wall's adhesion
                                ' percentage. For example, a = 20 gives 2*sqrt(1.2) = 2.191.
                                S(1, cc) = S(1, cc) & "KaC= " & Math.Round(2 * Math.Sqrt(1 + (DS.MyWall(1).adhesionPerSu / 100)), 3)
                            Else
                                S(1, cc) = S(1, cc) & "KaC= 2"
                            End If

                            If DS.StagesR(MyN).UseWallKpC = True Then

                                S(1, cc) = S(1, cc) & ", KpC= " & Math.Round(2 * Math.Sqrt(1 + (DS.MyWall(1).adhesionPerSu / 100)), 3)
                            Else
                                S(1, cc) = S(1, cc) & ", KpC= 2"
                            End If

                        End If
                    End If
                End If

            End If

        End If


        myMaxWidth = myMaxWidth + MySize.Width


        ' MyText is rebuilt as a longer water description: the unit weight line, then a Mode/Tipo
        ' line, then the water levels.
        MyText = "Water" : If LangNumber = 1 Then MyText = "Acqua"
        MyText = MyText & " g= " & Math.Round(GWT.g, 3) & " " & MyI.UnitDS & vbNewLine
        If LangNumber = 1 Then
            MyText = MyText & "Tipo: "
        Else
            MyText = MyText & "Mode: "
        End If

        ' The mode wording is chosen by GWT.Mode(MyN) and the lining flag for this stage.
        Select Case GWT.Mode(MyN)
            Case 1
                If LangNumber = 1 Then
                    StringHelp2 = "Idrostatico"
                    If GWT.UseLining(MyN) = True Then StringHelp2 = "Idrost.+tampone"
                Else
                    StringHelp2 = "Hydrostatic"
                    If GWT.UseLining(MyN) = True Then StringHelp2 = "Hydrost.+lining"
                End If
            Case 2
                If LangNumber = 1 Then
                    StringHelp2 = "Flusso 1D"
                    If GWT.UseLining(MyN) = True Then StringHelp2 = "No flusso, usare tampone"
                Else
                    StringHelp2 = "Simple flow"
                    If GWT.UseLining(MyN) = True Then StringHelp2 = "No flow, lining used."

                End If
            Case 3
                If LangNumber = 1 Then
                    StringHelp2 = "Flownet"
                    If GWT.UseLining(MyN) = True Then StringHelp2 = "Flownet (no tampone in an. classica)"
                Else
                    LeftWall_WaterAssumption = "Flownet"
                    If GWT.UseLining(MyN) = True Then StringHelp2 = "Flownet (No lining-classic)"
                End If
            Case 4
                If LangNumber = 1 Then
                    StringHelp2 = "Pressioni utente"
                    If GWT.UseLining(MyN) = True Then StringHelp2 = "Press. utente, tampone"
                Else
                    StringHelp2 = "User-Tab"
                    If GWT.UseLining(MyN) = True Then StringHelp2 = "User press., lining"
                End If
        End Select

        MyText = MyText & StringHelp2 & vbNewLine
        ' EL_L and EL_R are taken from GWT.Z and GWT.Zexc for stage MyN, each rounded to three
        ' decimals.
        StringHelp1 = "EL_L= " & Math.Round(GWT.Z(MyN), 3) & " EL_R= " & Math.Round(GWT.Zexc(MyN), 3)
        MyText = MyText & StringHelp1

    End Sub

#End Region

End Module
