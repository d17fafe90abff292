' Produces two things for cost estimating: a text sheet of the basic cost inputs painted onto a
' control's graphics surface, and a cumulative cost-versus-day curve built from dated stages.
' Draw_BasicCostData picks unit labels from the project's unit system. It then draws numbered
' sections one below another, reading everything from the passed COST, wall and project records
' and moving a running vertical offset down by a fixed amount after each block.
' SetGraphStageDates_And_Costs turns each stage's dates into day offsets from a base date and each
' stage's cost into a daily rate. It merges those offsets into one sorted list without repeats and
' rebuilds the caller's day and cost arrays from it. The two routines share no state.
Partial Module MOD_COST

    Public Function Draw_BasicCostData(ByRef target As Object, ByRef MyW As ModMain.Wall, ByRef C As COST, ByRef MyXo As Integer, ByRef MyYo As Integer, ByRef MyI As MODprojectInfo.ProjectInformation) As Integer

        ' target is late-bound, so whatever object is passed must expose a CreateGraphics method
        ' returning a Graphics; the Graphics is owned here and disposed at the end.
        Dim gs As Graphics = target.Creategraphics
        Dim textheight As Integer = 12
        ' The names are crossed: MyYo becomes Xo, the vertical position that every block advances,
        ' and MyXo becomes Yo, the fixed left edge; each DrawString passes Yo as x and Xo as y.
        Dim Xo As Double = CDbl(MyYo)
        Dim Yo As Double = CDbl(MyXo)

        Dim auxfont As New System.Drawing.Font("Arial", textheight, FontStyle.Bold)
        Dim auxfont1 As New System.Drawing.Font("Arial", 8, FontStyle.Regular)
        Dim Pen1 As New System.Drawing.Pen(Color.Black)
        Dim Mystring As String
        Dim aux As String
        Dim My_Brush As New SolidBrush(Color.Black)

        Dim Cost_ST As Double
        Dim Cost_IN As Double
        Dim ActSize As Double
        Dim SizeFactor As Double

        Dim Unit_per_Length_ft As String
        Dim Unit_cost_Length_ft As String
        Dim Unit_cost_volume As String
        Dim Unit_cost_mass As String
        Dim Unit_mass_per_L As String
        Dim Unit_cost_mass_ton As String
        Dim Unit_Length_in As String
        Dim Unit_CostArea As String
        Dim Unit_cost_volume_cf As String

        ' Only unit systems 1 and 2 set the labels; any other value leaves them Nothing, which VB
        ' string concatenation treats as empty, so numbers then print without units.
        Select Case MyI.UnitSystem

            Case 1

                Unit_per_Length_ft = " ft"
                Unit_cost_Length_ft = " " + C.CUR.DES + "/ft"
                Unit_cost_volume = " " + C.CUR.DES + "/CY"
                Unit_cost_mass = " " + C.CUR.DES + "/lb"
                Unit_mass_per_L = "lb/ft"
                Unit_cost_mass_ton = " " + C.CUR.DES + "/Ton"
                Unit_Length_in = " in"
                Unit_CostArea = " " + C.CUR.DES + "/s.f."
                Unit_cost_volume_cf = " " + C.CUR.DES + "/c.f"

            Case 2

                Unit_per_Length_ft = "m "
                Unit_cost_Length_ft = " " + C.CUR.DES + "/m"
                Unit_cost_volume = " " + C.CUR.DES + "/m3"
                Unit_cost_mass = " " + C.CUR.DES + "/kg"
                Unit_mass_per_L = "kg/m"
                Unit_cost_mass_ton = " " + C.CUR.DES + "/Ton"
                Unit_Length_in = " cm"
                Unit_CostArea = " " + C.CUR.DES + "/m2"
                Unit_cost_volume_cf = " " + C.CUR.DES + "/m3"

        End Select

        'Title
        Mystring = "BASIC COST ESTIMATE DATA"
        ' The title uses the 12-point bold font; every later block uses the 8-point regular font.
        gs.DrawString(Mystring, auxfont, My_Brush, CSng(Yo), CSng(Xo))
        Xo = Xo + 15


        ' ----------------------
        ' 1. Basic City Data
        ' -------------------
        Mystring = "1. Basic City Data"
        gs.DrawString(Mystring, auxfont1, My_Brush, CSng(Yo), CSng(Xo))
        Xo = Xo + 20

        Mystring = "City: " + C.CityCST.City + " , State: " + C.StateDes + " , Country: " + C.CountryDes
        gs.DrawString(Mystring, auxfont1, My_Brush, CSng(Yo), CSng(Xo))
        Xo = Xo + 15

        ' Most values on the sheet are rounded to three decimals; a few (such as SW_Over,
        ' M_Obstruct, f and m) go through CStr unrounded.
        Mystring = "Currency: " + C.CUR.DES + " , Conversion Factor to US Dollars= " + CStr(Math.Round(C.CUR.CONV, 3))
        gs.DrawString(Mystring, auxfont1, My_Brush, CSng(Yo), CSng(Xo))
        Xo = Xo + 15

        Mystring = "Cost Factors (%): a) Material = " + CStr(Math.Round(C.CityCST.M_mat, 3)) + " b) Installation= " + CStr(Math.Round(C.CityCST.M_Inst, 3)) + " c) Total= " + CStr(Math.Round(C.CityCST.M_Tot, 3))
        gs.DrawString(Mystring, auxfont1, My_Brush, CSng(Yo), CSng(Xo))

        ' ----------------------
        ' 2. WALL DATA
        ' -------------------

        Select Case MyW.WallType


            ' The wall section is chosen by MyW.WallType 0 to 5, and each case builds its whole
            ' multi-line text in Mystring before anything is drawn.
            Case 0
                Select Case C.C_WALL.SP_Type
                    Case 0
                        Mystring = "Soldier pile wall, Driven Soldier Piles, Installation Cost = "
                    Case 1
                        Mystring = "Soldier pile wall, Drilled Soldier Piles, Installation Cost = "

                End Select

                ' SP_INST holds one rate per soldier pile type and is indexed by SP_Type, e.g.
                ' SP_Type 1 prints SP_INST(1), the drilled rate.
                Mystring = Mystring + CStr(Math.Round(C.C_WALL.SP_INST(C.C_WALL.SP_Type), 3)) + Unit_cost_Length_ft + vbCrLf
                aux = "Lagging Cost, MATERIAL= " + CStr(Math.Round(C.C_WALL.SP_Lagging_M, 3)) + Unit_CostArea + " , INSTALL=" + CStr(Math.Round(C.C_WALL.SP_Lagging_I, 3)) + Unit_CostArea
                Mystring = Mystring + vbCrLf + aux


            Case 1
                Select Case C.C_WALL.SHP_Type

                    Case 0
                        Mystring = "Sheet pile wall left in place. " + vbCrLf

                    Case 1
                        Mystring = "Sheet pile wall extracted and salvaged. " + vbCrLf

                End Select
                ' Material and installation rates for sheet piles are both looked up by SHP_Type,
                ' so left-in-place (0) and extracted (1) each have their own pair.
                Mystring = Mystring + "Sheet pile material cost MAT= " + CStr(Math.Round(C.C_WALL.SHP_MAT(C.C_WALL.SHP_Type), 3)) + Unit_cost_mass_ton


                Mystring = Mystring + " , Install= " + CStr(Math.Round(C.C_WALL.SHP_INST(C.C_WALL.SHP_Type), 3)) + Unit_cost_mass_ton

            Case 2

                ' Secant walls read SCP_INST(1) and tangent walls read SCP_INST(0) from the same
                ' array.
                Mystring = "Secant pile wall, Installation cost = " + CStr(Math.Round(C.C_WALL.SCP_INST(1), 3)) + Unit_cost_Length_ft

            Case 3
                Mystring = "Tangent pile wall, Installation cost= " + CStr(Math.Round(C.C_WALL.SCP_INST(0), 3)) + Unit_cost_Length_ft

            Case 4

                Mystring = "Diaphragm Wall Costs. Trench in Soil (INST)= " + CStr(Math.Round(C.C_WALL.SW_Trench_SOIL, 3)) + Unit_cost_volume + " , Trench in Rock(INST)= " + CStr(Math.Round(C.C_WALL.SW_Trench_ROCK, 3)) + Unit_cost_volume + vbCrLf
                Mystring = Mystring + "Tremie MAT: " + CStr(Math.Round(C.C_WALL.SW_Tremie_MAT, 3)) + Unit_cost_volume + " , Tremie INST: " + CStr(Math.Round(C.C_WALL.SW_Tremie_INST, 3)) + Unit_cost_volume + vbCrLf
                Mystring = Mystring + "Diaphragm wall reinforcement installation multiplier = " + CStr(Math.Round(C.C_WALL.SW_M_R, 3)) + " , Overpour= " + CStr(C.C_WALL.SW_Over) + " %"
            Case 5

                Mystring = "Soldier Pile & Tremie Concrete Wall Costs. Trench in Soil (INST)= " + CStr(Math.Round(C.C_WALL.SW_Trench_SOIL, 3)) + Unit_cost_volume + " , Trench in Rock(INST)= " + CStr(Math.Round(C.C_WALL.SW_Trench_ROCK, 3)) + Unit_cost_volume + vbCrLf
                Mystring = Mystring + "Tremie MAT: " + CStr(Math.Round(C.C_WALL.SW_Tremie_MAT, 3)) + Unit_cost_volume + " , Tremie INST: " + CStr(Math.Round(C.C_WALL.SW_Tremie_INST, 3)) + Unit_cost_volume + vbCrLf
                Mystring = Mystring + "Overpour= " + CStr(C.C_WALL.SW_Over) + " %"

        End Select

        ' The section header is prepended only after the case text is built, so it sits above
        ' whichever wall description was chosen.
        Mystring = "2. WALL COST DATA" + vbCrLf + Mystring

        If C.C_WALL.Use_M_Obstruct = True Then
            Mystring = Mystring + vbCrLf + "Wall Installation Multiplier for obstructions = " + CStr(C.C_WALL.M_Obstruct) + " is used." + vbCrLf
        End If

        ' Unlike the other sections, this one also computes and prints the resulting size factor
        ' from the wall's actual dimension, as SizeFactor = f * (actual / standard) ^ m.
        If C.C_WALL.Use_SizeFactors Then
            Dim M As Double = C.C_WALL.m
            Dim F As Double = C.C_WALL.f
            ' The first line states f and m; the next Select adds the standard size that matches
            ' the wall type.
            aux = "Wall size installation factors are used with f= " + CStr(C.C_WALL.f) + " , and m= " + CStr(C.C_WALL.m) + vbCrLf

            Select Case MyW.WallType
                Case 0
                    aux = aux + "Standard Beam Size= " + CStr(C.C_WALL.SP_ST_D) + Unit_Length_in
                Case 1
                    aux = aux + "Standard Sheet Pile Length= " + CStr(C.C_WALL.SHP_ST_D) + Unit_per_Length_ft
                Case 2
                    aux = aux + "Standard Pile Diameter= " + CStr(C.C_WALL.SCP_ST_D) + Unit_per_Length_ft
                Case 3
                    aux = aux + "Standard Pile Diameter= " + CStr(C.C_WALL.SCP_ST_D) + Unit_per_Length_ft
                Case 4
                    aux = aux + "Standard Wall Length= " + CStr(C.C_WALL.SW_ST_D) + Unit_per_Length_ft
                Case 5
                    aux = aux + "Standard Wall Length= " + CStr(C.C_WALL.SW_ST_D) + Unit_per_Length_ft
            End Select

            Select Case MyW.WallType


                Case 0
                    ActSize = MyW.Beam.D
                    ' Example: f = 1, m = 0.5, beam depth 16 and SP_ST_D 4 give 1 * (16 / 4) ^ 0.5
                    ' = 2.
                    SizeFactor = F * ((ActSize / C.C_WALL.SP_ST_D) ^ M)
                Case 1
                    ActSize = MyW.L
                    SizeFactor = F * ((ActSize / C.C_WALL.SHP_ST_D) ^ M)
                Case 2
                    ' Pile width W is divided by 12 in unit system 1 and multiplied by 100 in
                    ' system 2 before comparison with SCP_ST_D; e.g. W = 36 in system 1 gives 3,
                    ' and with SCP_ST_D 2, f 1, m 1 the factor is 1.5.
                    If MyI.UnitSystem = 1 Then ActSize = MyW.W / 12
                    If MyI.UnitSystem = 2 Then ActSize = MyW.W * 100
                    SizeFactor = F * ((ActSize / C.C_WALL.SCP_ST_D) ^ M)
                Case 3
                    If MyI.UnitSystem = 1 Then ActSize = MyW.W / 12
                    If MyI.UnitSystem = 2 Then ActSize = MyW.W * 100
                    SizeFactor = F * ((ActSize / C.C_WALL.SCP_ST_D) ^ M)
                Case 4
                    ActSize = MyW.L
                    SizeFactor = F * ((ActSize / C.C_WALL.SW_ST_D) ^ M)
                Case 5
                    ActSize = MyW.L
                    SizeFactor = F * ((ActSize / C.C_WALL.SW_ST_D) ^ M)
            End Select
            ' When DoNotAllowLessThan1 is set, the factor is raised to at least 1, so a computed
            ' 0.8 prints as 1.
            If C.C_WALL.DoNotAllowLessThan1 Then SizeFactor = Math.Max(1, SizeFactor)

            If C.C_WALL.DoNotAllowLessThan1 Then SizeFactor = Math.Max(1, SizeFactor)
            aux = aux + " Size Factor= " + CStr(Math.Round(SizeFactor, 3))
            Mystring = Mystring + aux
        End If


        ' Vertical steps are fixed amounts and are not measured from the drawn text, however many
        ' lines the block has.
        Xo = Xo + 15
        ' DrawString breaks at each vbCrLf, so the whole multi-line wall block is drawn in one
        ' call.
        gs.DrawString(Mystring, auxfont1, My_Brush, CSng(Yo), CSng(Xo))
        Xo = Xo + 80

        ' ----------------------
        ' 3. TIEBACK DATA
        ' -------------------

        Mystring = "3. TIEBACK BASIC COST PARAMETERS" + vbCrLf

        Select Case C.C_TB.S_Type
            Case 0
                aux = " Soft soil drilling "
            Case 1
                aux = " Med. soil drilling "
            Case 2
                aux = " Hard. soil drilling "

        End Select
        ' SC holds one drilling rate per soil class and is indexed by S_Type (0 soft, 1 medium, 2
        ' hard).
        aux = aux + " INST= " + CStr(Math.Round(C.C_TB.SC(C.C_TB.S_Type), 3)) + Unit_cost_Length_ft

        Mystring = Mystring + aux + vbCrLf
        If C.C_TB.Use_M_Obstruct Then Mystring = Mystring + "Tieback factor for obstructions is used. Mobst= " + CStr(C.C_TB.M_Obstruct) + vbCrLf

        ' Tieback size factors are only listed here; no tieback size factor is computed.
        If C.C_TB.UseSizeFactors Then
            Mystring = Mystring + "Tieback size installation factors are used, f= " + CStr(C.C_TB.f) + " , m= " + CStr(C.C_TB.m) + vbCrLf
            Mystring = Mystring + " Standard tieback diameter = " + CStr(C.C_TB.ST_D) + Unit_Length_in + vbCrLf
        End If

        aux = "Grout cost, MAT= " + CStr(Math.Round(C.C_TB.grout_MAT, 3)) + Unit_cost_volume_cf + " , INST= " + CStr(Math.Round(C.C_TB.grout_INST, 3)) + Unit_cost_volume_cf + " , Overpour= " + CStr(Math.Round(C.C_TB.grout_Over, 3)) + " %"
        Mystring = Mystring + aux + vbCrLf
        ' Strand_MAT is read at indices 0 to 3, one entry per bar or strand grade.
        aux = "Steel bars MAT: a) Regular bars= " + CStr(Math.Round(C.C_TB.Strand_MAT(0), 3)) + Unit_cost_mass
        aux = aux + " b) Med. Strength= " + CStr(Math.Round(C.C_TB.Strand_MAT(1), 3)) + Unit_cost_mass
        aux = aux + " c) High Strength= " + CStr(Math.Round(C.C_TB.Strand_MAT(2), 3)) + Unit_cost_mass
        aux = aux + " d) Strands = " + CStr(Math.Round(C.C_TB.Strand_MAT(3), 3)) + Unit_cost_mass
        Mystring = Mystring + aux + vbCrLf
        gs.DrawString(Mystring, auxfont1, My_Brush, CSng(Yo), CSng(Xo))
        Xo = Xo + 100

        ' --------------------------------------
        ' 4. STRUT AND STRUCTURAL STEEL COSTS
        ' ---------------------------------

        Mystring = "4. STRUT AND STRUCTURAL STEEL COSTS" + vbCrLf
        aux = "Strut costs: a) Reg. strength MAT= " + CStr(Math.Round(C.C_STR.Steel_C_36, 3)) + Unit_cost_mass_ton + " , b) High strength MAT= " + CStr(Math.Round(C.C_STR.Steel_C_50, 3)) + Unit_cost_mass_ton + " , INST= " + CStr(Math.Round(C.C_STR.INST, 3)) + Unit_cost_mass_ton

        Mystring = Mystring + aux

        gs.DrawString(Mystring, auxfont1, My_Brush, CSng(Yo), CSng(Xo))
        Xo = Xo + 40


        ' ----------------------
        ' 5. STRUCTURAL DATA
        ' -------------------
        Mystring = "5. SLAB & CONCRETE COST DATA" + vbCrLf
        aux = "Reinforcement cost: a) MAT= " + CStr(Math.Round(C.C_SLB.R_MAT, 3)) + Unit_cost_mass_ton + " , b) INST= " + CStr(Math.Round(C.C_SLB.R_INST, 3)) + Unit_cost_mass_ton + " , c) Tie multiplier= " + CStr(C.C_SLB.Mties)
        Mystring = Mystring + aux + vbCrLf

        ' The Mtop multiplier line appears only when Conventional is False.
        If C.C_SLB.Conventional = False Then Mystring = Mystring + " Top-down slabs use multiplier Rm= " + CStr(C.C_SLB.Mtop) + vbCrLf
        aux = "Concrete cost: a) MAT= " + CStr(Math.Round(C.C_SLB.C_MAT, 3)) + Unit_cost_volume + " , b) INST= " + CStr(Math.Round(C.C_SLB.C_INST, 3)) + Unit_cost_volume
        Mystring = Mystring + aux + vbCrLf
        gs.DrawString(Mystring, auxfont1, My_Brush, CSng(Yo), CSng(Xo))
        Xo = Xo + 80

        ' ----------------------
        ' 6. WALE DATA
        ' -------------------

        Mystring = "6. WALE COST DATA" + vbCrLf
        ' When wales are excluded, only a single sentence is printed, but the offset still moves
        ' by the same 60.
        If C.C_WALE.Include Then
            aux = "Estimate uses cost of wales" + vbCrLf
            aux = aux + "Wale weight= " + CStr(C.C_WALE.W_User) + Unit_mass_per_L + " , INST COST= " + CStr(Math.Round(C.C_WALE.INST, 3)) + Unit_cost_mass_ton
        Else
            aux = "Estimate does not use cost of wales"
        End If
        Mystring = Mystring + aux
        gs.DrawString(Mystring, auxfont1, My_Brush, CSng(Yo), CSng(Xo))
        Xo = Xo + 60

        ' ----------------------
        ' 7. EXCAVATION AND CONTAMINATION  DATA
        ' -------------------

        Mystring = "7.A EXCAVATION COST DATA" + vbCrLf
        aux = "Labor/Inst Costs: a) Exc. Soil= " + CStr(Math.Round(C.C_EXC.S_L, 3)) + Unit_cost_volume + " , b) Exc. Rock= " + CStr(Math.Round(C.C_EXC.R_L, 3)) + " , c) Backfill= " + CStr(Math.Round(C.C_EXC.B_L, 3)) + Unit_cost_volume + " , d) Compact= " + CStr(C.C_EXC.C_L) + Unit_cost_volume + " , e) Hauling= " + CStr(Math.Round(C.C_EXC.H_E, 3)) + Unit_cost_volume
        Mystring = Mystring + aux + vbCrLf
        ' VOL_EXP is rounded to a whole number, unlike the three-decimal rounding used for the
        ' other values.
        aux = "Material costs: Backfilling= " + CStr(Math.Round(C.C_EXC.B_M, 3)) + Unit_cost_volume + ", Volume expansion for hauling= " + CStr(Math.Round(C.C_EXC.VOL_EXP)) + " %" + vbCrLf
        Mystring = Mystring + aux + vbCrLf
        If C.C_EXC.Use_Mcompact Then Mystring = Mystring + "When Backfill is used it is compacted" + vbCrLf
        If C.C_EXC.Use_Exc_Mult Then Mystring = Mystring + "Excavation costs ONLY are multiplied by factor = " + CStr(C.C_EXC.Exc_Mult) + vbCrLf

        gs.DrawString(Mystring, auxfont1, My_Brush, CSng(Yo), CSng(Xo))
        Xo = Xo + 70

        ' This optional line takes its own 20-unit step only when it is drawn, so the
        ' contamination block moves up when size factors are off.
        If C.C_EXC.Use_Sizefactors = True Then
            Mystring = "Size excavation factors are used, f= " + CStr(C.C_EXC.f) + " , m= " + CStr(C.C_EXC.m) + ", Standard depth= " + CStr(Math.Round(C.C_EXC.ST_D, 3)) + Unit_per_Length_ft
            gs.DrawString(Mystring, auxfont1, My_Brush, CSng(Yo), CSng(Xo))
            Xo = Xo + 20
        End If

        Mystring = "7.B CONTAMINATION COST DATA" + vbCrLf
        Select Case C.C_EXC.ContaminationType

            Case 0
                aux = "Estimate assumes no soil contamination."

            Case 1
                aux = "Estimate assumes ALL soil contamination." + vbCrLf
                ' The multiplier is looked up by ContaminationM, not by ContaminationType, so all
                ' three contaminated cases share the same MC table.
                aux = aux + "Multiplier for contaminated soil excavation & hauling = " + CStr(C.C_EXC.MC(C.C_EXC.ContaminationM))

            Case 2
                aux = "Estimate assumes soil contaminated from depth " + CStr(Math.Round(C.C_EXC.D1, 3)) + Unit_per_Length_ft + " to " + CStr(Math.Round(C.C_EXC.D2, 3)) + Unit_per_Length_ft + vbCrLf
                aux = aux + "Multiplier for contaminated soil excavation & hauling = " + CStr(C.C_EXC.MC(C.C_EXC.ContaminationM))

            Case 3
                aux = "Estimate assumes " + CStr(Math.Round(C.C_EXC.CP, 3)) + "% soil contamination." + vbCrLf
                aux = aux + "Multiplier for contaminated soil excavation & hauling = " + CStr(C.C_EXC.MC(C.C_EXC.ContaminationM))

        End Select
        Mystring = Mystring + aux

        gs.DrawString(Mystring, auxfont1, My_Brush, CSng(Yo), CSng(Xo))
        Xo = Xo + 70


        ' ----------------------
        ' 8. DEWATERING COSTS DATA
        ' -------------------

        Mystring = "8. DEWATERING COST DATA" + vbCrLf
        ' The dewatering block advances 70 when dewatering is included and 40 when it is not.
        If C.C_WTR.Include Then
            Mystring = Mystring + "Dewatering cost estimations are included." + vbCrLf
            If C.C_WTR.Include_Pumps Then
                ' The pump rate is printed unrounded, followed by C.CUR.DES and "/pump/day".
                aux = "Pump cost is included at " + CStr(C.C_WTR.Pumps_INST) + C.CUR.DES + "/pump/day" + vbCrLf
                If C.C_WTR.Pumps_User = True Then
                    aux = aux + "User assumes: " + CStr(C.C_WTR.Pumps_Nuser) + " number of pumps" + vbCrLf
                Else
                    aux = aux + "Pumps are estimated from " + CStr(C.C_WTR.Pumps_Nwell) + " number of wells per pump" + vbCrLf
                End If
            Else
                aux = "Estimate does not include cost of pumps"
            End If
            Mystring = Mystring + aux

            If C.C_WTR.Include_wells Then
                aux = "Well cost is included: a) MAT= " + CStr(Math.Round(C.C_WTR.Wells_MAT, 3)) + Unit_cost_Length_ft + " , b) INST= " + CStr(Math.Round(C.C_WTR.Wells_INST, 3)) + Unit_cost_Length_ft + " , Length/well = " + CStr(C.C_WTR.Wells_ST_D) + Unit_per_Length_ft + vbCrLf
                If C.C_WTR.Wells_User = True Then
                    aux = aux + "User assumes: " + CStr(C.C_WTR.Wells_Nuser) + " number of wells" + vbCrLf
                Else
                    aux = aux + "No. of Wells are estimated from " + CStr(C.C_WTR.Wells_SP) + Unit_per_Length_ft + " well spacing." + vbCrLf

                End If
            Else
                aux = "Estimate does not include cost of wells"
            End If
            Mystring = Mystring + aux
            gs.DrawString(Mystring, auxfont1, My_Brush, CSng(Yo), CSng(Xo))
            Xo = Xo + 70

        Else
            Mystring = Mystring + "Dewatering cost estimations are not included."
            aux = ""
            Mystring = Mystring + aux
            gs.DrawString(Mystring, auxfont1, My_Brush, CSng(Yo), CSng(Xo))
            Xo = Xo + 40

        End If
        ' ----------------------
        ' 9. COST CALCULATIONS
        ' -------------------

        Mystring = "9. COST CALCULATIONS" + vbCrLf
        aux = ""
        ' Each included line also adds 20 to Xo before the single DrawString below. The final
        ' block therefore starts 20 units lower for every line it contains.
        If C.Include_MOB = True Then
            aux = aux + "Estimate includes " + CStr(C.P_MOB) + " % mobilization cost" + vbCrLf
            Xo = Xo + 20
        End If
        If C.Include_Cont Then
            aux = aux + "Estimate includes " + CStr(C.P_Cont) + " % contigency" + vbCrLf
            Xo = Xo + 20
        End If
        If C.Include_Over Then
            aux = aux + "Estimate includes " + CStr(C.P_Over) + " % profit and overhead" + vbCrLf
            Xo = Xo + 20
        End If
        If C.Include_MGlobal Then
            aux = aux + "Estimate includes an additional " + CStr(C.M_Global) + " cost multiplier" + vbCrLf
            Xo = Xo + 20
        End If
        If C.Use_Length Then
            aux = aux + " Cost is reported for: a) Wall length= " + CStr(Math.Round(C.Exc_L, 3)) + Unit_per_Length_ft + " , b) Excavation Length= " + CStr(Math.Round(C.Exc_PER, 3)) + Unit_per_Length_ft
            Xo = Xo + 20
        End If
        Mystring = Mystring + aux

        gs.DrawString(Mystring, auxfont1, My_Brush, CSng(Yo), CSng(Xo))

        ' Every GDI object created in this function, including the Graphics, is released here.
        My_Brush.Dispose()
        Pen1.Dispose()
        auxfont1.Dispose()
        auxfont.Dispose()
        gs.Dispose()

    End Function

    Public Sub SetGraphStageDates_And_Costs(ByRef ST() As ModMain.Stage, ByRef DT0 As Date, ByRef xT() As Double, ByRef yT() As Double)
        ' **************************************************************************************
        ' ----
        ' This routine converts stages to actual calendar days.  It returns the elapsed time 
        ' in days between each stage; it returns the cumulative time from the beginning to the
        ' end of each stage; and the cumulative costs of work at the end of each stages.
        ' ------
        ' **************************************************************************************
        Dim K, i, j, kmax As Integer
        ' def is only a swap temporary for the sort below.
        Dim def As Double
        Dim st_Si() As Double
        Dim en_Si() As Double
        Dim Cost_Si() As Double
        Dim Slope_K() As Double
        Dim xT0() As Double
        Dim yT0() As Double

        ' ----
        ' This routine is called from any stage analysis output i.e. Soldier Pile Tieback Wall
        ' ----
        kmax = ST.GetUpperBound(0)

        ReDim st_Si(kmax)
        ReDim en_Si(kmax)
        ReDim Cost_Si(kmax)
        ReDim Slope_K(kmax)
        ' xT0 holds two day values per stage, the start at index 2K and the end at 2K+1, so it has
        ' 2 * (stage count) entries before duplicates are removed.
        ReDim xT0((kmax * 2) + 1)

        For K = 0 To kmax
            ' ToOADate gives days as a Double, so each entry is the number of days (including
            ' fractions) from DT0; a stage starting three days after DT0 gives 3.
            xT0(K * 2) = (ST(K).Stage_StartDate.ToOADate - DT0.ToOADate)
            st_Si(K) = xT0(K * 2)
            xT0((K * 2) + 1) = (ST(K).Stage_EndDate.ToOADate - DT0.ToOADate)
            en_Si(K) = xT0((K * 2) + 1)
            ' yT is read as cumulative cost at stage boundaries and must hold at least one more
            ' entry than ST. Example: yT = {0, 100, 250} gives stage costs 100 and 150. Only
            ' differences are used, so the rebuilt curve starts from 0 whatever yT(0) was.
            Cost_Si(K) = yT(K + 1) - yT(K)

            Try
                ' A stage whose start equals its end gets slope 0, so its cost never enters the
                ' curve; any exception in the division also falls back to 0.
                If ST(K).Stage_EndDate.ToOADate - ST(K).Stage_StartDate.ToOADate = 0 Then
                    Slope_K(K) = 0
                Else
                    ' Slope is cost per day, e.g. 100 spread over 4 days gives 25 per day.
                    Slope_K(K) = (Cost_Si(K) / (ST(K).Stage_EndDate.ToOADate - ST(K).Stage_StartDate.ToOADate))
                End If
            Catch ex As Exception
                Slope_K(K) = 0
            End Try


        Next K
' On finding any equal pair, the later entry is removed by shifting the tail down and shrinking
' the array by one. The scan then restarts from the top, so it ends only when no value repeats;
' e.g. {0, 4, 4, 10} becomes {0, 4, 10}.
again:  kmax = xT0.GetUpperBound(0)

        ' With only two entries (upper bound 1) this pass is skipped, so a single stage whose
        ' start equals its end keeps both equal entries.
        If kmax > 1 Then
            For j = 0 To (kmax - 1)
                For i = (j + 1) To kmax
                    If xT0(i) = xT0(j) Then
                        For K = i To kmax - 1
                            xT0(K) = xT0(K + 1)
                        Next K
                        ReDim Preserve xT0(kmax - 1)
                        GoTo again
                    End If
                Next i
            Next j
        End If


        ' ----
        ' sort on days
        ' -------
        kmax = xT0.GetUpperBound(0)
        ' Exchange sort into ascending day order; the curve below needs xT0 increasing.
        For j = 0 To (kmax - 1)
            For i = (j + 1) To kmax
                If xT0(i) < xT0(j) Then
                    def = xT0(i)
                    xT0(i) = xT0(j)
                    xT0(j) = def
                End If
            Next i
        Next j


        ' --- define costs in days
        kmax = xT0.GetUpperBound(0)
        ' ReDim zero-fills yT0, which the loop below accumulates into.
        ReDim yT0(kmax)
        ' ----------------------------
        ' DEFINE CUMULATIVE COSTS
        ' ----------------------------
        ' It is assumed that the cost increases linearly from beginning to end of startup period 
        ' of each stage and remains constant at the end of each stage.
        '  this is money = Cost/stage_days(j) * xInstage

        kmax = ST.GetUpperBound(0)

        ' For each day, each stage adds slope times the days worked so far: a partial amount while
        ' in progress, its full cost once finished, and nothing on or before its start day.
        ' Example: stage A runs 0 to 4 with cost 100 (25 per day) and B runs 2 to 10 with cost 160
        ' (20 per day). At day 4 the total is 100 + 40 = 140, and at day 10 it is 100 + 160 = 260.
        For j = 0 To xT0.GetUpperBound(0)
            For K = 0 To kmax
                If xT0(j) > st_Si(K) And xT0(j) <= en_Si(K) Then
                    yT0(j) += Slope_K(K) * (xT0(j) - st_Si(K))
                ElseIf xT0(j) > en_Si(K) Then
                    yT0(j) += Slope_K(K) * (en_Si(K) - st_Si(K))
                End If
            Next K
        Next j

        kmax = xT0.GetUpperBound(0)
        ' The caller's xT and yT are resized to the number of distinct days and fully overwritten
        ' with the sorted days and their cumulative costs; the incoming contents of xT are never
        ' read.
        ReDim Preserve xT(kmax)
        ReDim Preserve yT(kmax)
        For K = 0 To kmax
            xT(K) = xT0(K)
            yT(K) = yT0(K)
        Next K

    End Sub


End Module
