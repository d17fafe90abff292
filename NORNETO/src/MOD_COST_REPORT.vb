' Renders cost information onto a print page through PrintPageEventArgs. The dewatering routine
' fills a string grid for one stage and passes it to MODgraphs.DrawTableP. The grid's first index
' is the column and its second the row. It then adds the height that call returns to the caller's
' Y, so later output lands below the table. The basic-data routine writes numbered text blocks of
' cost inputs straight onto the page's Graphics, stepping a local Y by fixed amounts between
' blocks. Both pick unit labels from a unit-system enum and tag money with the currency label
' C.CUR.DES.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

Partial Module MOD_COST
    ''' <summary>
    ''' Draws the dewatering table for stage MyN from the stage cost record SC. MyYo is ByRef and
    ''' comes back moved down by the drawn table's height, so the caller must pass its current print
    ''' position and keep using the updated value.
    ''' </summary>
    Public Sub Draw_DewateringCostTableP(ByRef target As System.Drawing.Printing.PrintPageEventArgs, ByRef MyFontSize As Integer, ByVal MyWidth As Integer, ByVal MyHeight As Integer, ByRef MyN As Integer, ByRef SC As StageCost, ByRef ST As Stage, ByRef C As COST, ByVal MyXo As Integer, ByRef MyYo As Integer, ByRef MyI As ProjectInformation)
        ' The first index is the column (seven columns, 0 to 6) and the second is the row. Sixteen
        ' rows are reserved, and the grid is trimmed at the end to the rows actually filled.
        Dim Deewtr(6, 15) As String ' create the matrix
        Dim i, ni As Integer
        Dim L, Perim, A, V As Double
        Dim U, UL, UA, UV As String
        ' Only UL is placed in the grid, as the unit of the total well length in the well row.
        Select Case MyI.UnitSystem
            Case UNITS.English_Ft
                UA = "ft2" : UV = "Tons" : UL = "ft" : U = "C.Y."
            Case UNITS.SI_m
                UA = "m2" : UV = "Ton" : UL = "m" : U = "m3"
        End Select
        ' The title embeds the stage number and the unrounded dewatering duration, while the pump
        ' row below shows the same duration rounded to 2 decimals.
        Dim MyTitle As String = "Dewatering Costs Stage " & MyN & ": Duration= " & SC.Time_Dewater & " days"
        ' Row 0 holds the column headings; row 1 is a sub-heading giving the currency for the four
        ' cost columns.
        Deewtr(0, 0) = "Item" : Deewtr(1, 0) = "Unit" : Deewtr(2, 0) = "Quantity" : Deewtr(3, 0) = "Material" : Deewtr(4, 0) = "Labor" : Deewtr(5, 0) = "Stage Cost" : Deewtr(6, 0) = "Cumulative Cost"
        ni = 1
        Deewtr(0, ni) = "Description" : Deewtr(1, ni) = " - " : Deewtr(2, ni) = " " : Deewtr(3, ni) = "Cost (" & C.CUR.DES & ")" : Deewtr(4, ni) = "Cost (" & C.CUR.DES & ")" : Deewtr(5, ni) = "Cost (" & C.CUR.DES & ")" : Deewtr(6, ni) = "Cost (" & C.CUR.DES & ")"
        ni = ni + 1
        ' Pump row: the quantity is the duration in days and the cost is all labor, so the stage
        ' column repeats the labor figure and the cumulative column uses the running pump total
        ' Cwtr_Pumps_IT. Math.Round returns a Double that becomes text when stored in the String
        ' array, e.g. 3.14159 days shows as 3.14.
        Deewtr(0, ni) = SC.WTR_nPumpsACT & " Active Pumps for" : Deewtr(1, ni) = "Days" : Deewtr(2, ni) = Math.Round(SC.Time_Dewater, 2) : Deewtr(3, ni) = " - " : Deewtr(4, ni) = Math.Round(SC.Cwtr_Pumps_I, 1) : Deewtr(5, ni) = Math.Round(SC.Cwtr_Pumps_I, 1) : Deewtr(6, ni) = Math.Round(SC.Cwtr_Pumps_IT, 1)
        ni = ni + 1
        ' Well row: the quantity is total well length, and the stage cost is material plus
        ' installation, e.g. 1000 + 2500 gives 3500.
        Deewtr(0, ni) = Math.Round(SC.WTR_nWellsACT, 1) & " Active of " & Math.Round(SC.WTR_nWellsACT, 1) & " Wells" : Deewtr(1, ni) = UL : Deewtr(2, ni) = Math.Round(SC.WTR_Lwells, 1) : Deewtr(3, ni) = Math.Round(SC.Cwtr_Wells_MAT, 1) : Deewtr(4, ni) = Math.Round(SC.Cwtr_Wells_INST, 1) : Deewtr(5, ni) = Math.Round(SC.Cwtr_Wells_INST + SC.Cwtr_Wells_MAT, 1) : Deewtr(6, ni) = Math.Round(SC.Cwtr_Wells_INST + SC.Cwtr_Wells_MAT, 1)
        ni = ni + 1
        ' Total row: material is only the well material, and labor adds well installation to pump
        ' labor. Stage and cumulative figures come from the precomputed Cwtr and Cwtr_T rather
        ' than being summed here. Example: wells MAT 1000, INST 2500, pumps 800 gives labor 3300.
        Deewtr(0, ni) = "Dewatering Cost" : Deewtr(1, ni) = " - " : Deewtr(2, ni) = " - " : Deewtr(3, ni) = Math.Round(SC.Cwtr_Wells_MAT, 1) : Deewtr(4, ni) = Math.Round(SC.Cwtr_Wells_INST + SC.Cwtr_Pumps_I, 1) : Deewtr(5, ni) = Math.Round(SC.Cwtr, 1) : Deewtr(6, ni) = Math.Round(SC.Cwtr_T, 1)
        ' ReDim Preserve may change only the last dimension, which is why rows are the second
        ' index. This drops rows 5 to 15, so GetUpperBound(1) returns 4, the last data row.
        ReDim Preserve Deewtr(6, ni)
        ' The row range 0 to the last row and the grid are passed for drawing. The returned value
        ' is added to MyYo, so whatever the caller draws next starts below this table.
        MyYo = MyYo + MODgraphs.DrawTableP(target, True, 0, Deewtr.GetUpperBound(1), 1, MyXo, MyYo, Deewtr, True, MyTitle, MyFontSize)
    End Sub
    ''' <summary>
    ''' Writes the printable summary of cost inputs in numbered sections 1 to 9, starting at (MyXo,
    ''' MyYo). Positions are kept in the local doubles myXL and myYL, so the ByRef coordinates are
    ''' not moved by this function.
    ''' </summary>
    Function Draw_BasicCostDataP(ByRef target As System.Drawing.Printing.PrintPageEventArgs, ByRef MyFontSize As Integer, ByRef MyW As Wall, ByRef C As COST, ByRef MyXo As Integer, ByRef MyYo As Integer, ByRef MyI As ProjectInformation) As Integer
        Dim g As Graphics = target.Graphics
        Dim MyText As String
        Dim FTS As Integer = 12
        Dim myYL As Double = MyYo
        Dim myXL As Double = MyXo
        ' The bold 12-point font is used only for the main heading; every numbered section is
        ' drawn with the 8-point font.
        Dim MyFont As New Font("Arial", FTS, FontStyle.Bold)
        Dim afont = New Font("Arial", 8, FontStyle.Regular)
        Dim MyPen As New Pen(Color.Black)
        Dim UTS As String
        Dim myBrush As New SolidBrush(Color.Black)
        Dim myX, myY As Double
        'TABLE 1 Basic cost estimate
        'TABLE 2 Wall informaton1
        Dim MyTips, MyTws, M_MktuA, M_MkTL, MyTcdf, MyTdf As Double
        'TABLE 3 Tieback information
        Dim MyNtb1, MyNtbC, MyNtb2, MyLtb2, MyTcost1, MyTcost1Sh, MyLtb1, MyTcost2, MyTcost2sh, MyTftb, MyTt, cumT, MyTTotal As Double 'tieback data variables
        Dim Myi_W, Myi_L, MyTi As Double
        'TABLE 4 Struts
        'TABLE 5 Slabs
        'TABLE 7 EXCAVATION DATA
        Dim MySpi, MySpcost As Double
        Dim MyLw, MyPerim, MyPaint, MyTs, MyTb, MyTex As Double 'excavation data variables
        Dim MyStructSteelT, MyShT, MyCl, MyTl As Double 'struct steel cost
        Dim MyD1, MyD2, MyD3, MyD4 As Double 'excavation variables
        Dim MyTdw, WWtr_freq As Double 'dewatering table
        Dim ii, Ni As Integer
        Dim MyString, MyString1, MyString2, MyString3, MyString4, MyString5, MyString6 As String
        Dim MyChar As String
        Dim UP, UL, UM, UT, MyUnitM, MyUnitP, MyUnitA, UV As String
        Dim D1, D2, D3, D4 As Double
        Dim m, f As Double
        'get unit system for data
        Select Case MODprojectInfo.GeneralInfo.UnitSystem
            Case UNITS.English_Ft
                ' UP is currency per length, UL per volume (also used for trench, tremie and
                ' concrete rates), UM per weight, UT per ton, UV per volume for grout, and MyUnitA
                ' per area. MyUnitP is the small length unit for beam and tieback diameters, and
                ' UTS is the plain length unit.
                UTS = " ft" : UP = " " & C.CUR.DES & "/ft" : UL = " " & C.CUR.DES & "/CY" : UM = " " & C.CUR.DES & "/lb" : MyUnitM = "lb/ft" : UT = " " & C.CUR.DES & "/Ton" : MyUnitP = " in" : MyUnitA = " " & C.CUR.DES & "/s.f." : UV = " " & C.CUR.DES & "/c.f"
            Case UNITS.SI_m
                UTS = "m " : UP = " " & C.CUR.DES & "/m" : UL = " " & C.CUR.DES & "/m3" : UM = " " & C.CUR.DES & "/kg" : MyUnitM = "kg/m" : UT = " " & C.CUR.DES & "/Ton" : MyUnitP = " cm" : MyUnitA = " " & C.CUR.DES & "/m2" : UV = " " & C.CUR.DES & "/m3"
        End Select
        'BASIC DATA
        MyChar = "BASIC COST ESTIMATE DATA"
        g.DrawString(MyChar, MyFont, myBrush, myXL, myYL)
        ' Y advances 20 after the heading and 15 after each single line of section 1.
        myYL = myYL + 20
        MyChar = "1. BASIC CITY DATA"
        g.DrawString(MyChar, afont, myBrush, myXL, myYL)
        myYL = myYL + 15
        MyChar = "City: " & C.CityCST.City & " , State: " & C.StateDes & " , Country: " & C.CountryDes
        g.DrawString(MyChar, afont, myBrush, myXL, myYL)
        myYL = myYL + 15
        MyChar = "Currency: " & C.CUR.DES & " , Conversion Factor to US Dollars= " & Math.Round(C.CUR.CONV, 3)
        g.DrawString(MyChar, afont, myBrush, myXL, myYL)
        myYL = myYL + 15
        MyChar = "Cost Factors (%): a) Material = " & Math.Round(C.CityCST.M_mat, 3) & " b) Installation= " & Math.Round(C.CityCST.M_Inst, 3) & " c) Total= " & Math.Round(C.CityCST.M_Tot, 3)
        g.DrawString(MyChar, afont, myBrush, myXL, myYL)
        ' Section 2 text depends on the wall type. Rates are looked up in arrays indexed by the
        ' chosen pile-type enum, so the printed label and rate come from the same selection.
        Select Case MyW.WallType
            Case WALLTYPES.Soldier_Pile_N_Lagging
                Select Case C.C_WALL.SP_Type
                    Case SOLDIERS.Driven
                        MyChar = "Soldier pile wall, Driven Soldier Piles, Installation Cost = "
                    Case SOLDIERS.Drilled
                        MyChar = "Soldier pile wall, Drilled Soldier Piles, Installation Cost = "
                End Select
                ' Driven and drilled soldier piles share SP_INST, selected by SP_Type. The two
                ' line breaks leave an empty line between the rate and the lagging line.
                MyChar = MyChar & Math.Round(C.C_WALL.SP_INST(C.C_WALL.SP_Type), 3) & UP & ControlChars.NewLine
                MyString = "Lagging Cost, MATERIAL= " & Math.Round(C.C_WALL.SP_Lagging_M, 3) & MyUnitA & " , INSTALL=" & Math.Round(C.C_WALL.SP_Lagging_I, 3) & MyUnitA
                MyChar = MyChar & ControlChars.NewLine & MyString
            Case WALLTYPES.Sheet_Pile
                Select Case C.C_WALL.SHP_Type
                    Case SHEET_PILES.Left_In_Place
                        MyChar = "Sheet pile wall left in place. " & ControlChars.NewLine
                    Case SHEET_PILES.Extracted
                        MyChar = "Sheet pile wall extracted and salvaged. " & ControlChars.NewLine
                End Select
                ' Sheet pile material and install rates are per ton and indexed by whether the
                ' piles stay in place or are extracted.
                MyChar = MyChar & "Sheet pile material cost MAT= " & Math.Round(C.C_WALL.SHP_MAT(C.C_WALL.SHP_Type), 3) & UT
                MyChar = MyChar & " , Install= " & Math.Round(C.C_WALL.SHP_INST(C.C_WALL.SHP_Type), 3) & UT
            Case WALLTYPES.Secant_Piles
                ' Secant and tangent walls share SCP_INST. The SOLDIERS enum values select the
                ' entry: Drilled for secant and Driven for tangent.
                MyChar = "Secant pile wall, Installation cost = " & Math.Round(C.C_WALL.SCP_INST(SOLDIERS.Drilled), 3) & UP
            Case WALLTYPES.Tangent_Piles
                MyChar = "Tangent pile wall, Installation cost= " & Math.Round(C.C_WALL.SCP_INST(SOLDIERS.Driven), 3) & UP
            Case WALLTYPES.Diaphragm_Wall
                MyChar = "Diaphragm Wall Costs. Trench in Soil (INST)= " & Math.Round(C.C_WALL.SW_Trench_SOIL, 3) & UL & " , Trench in Rock(INST)= " & Math.Round(C.C_WALL.SW_Trench_ROCK, 3) & UL & ControlChars.NewLine
                MyChar = MyChar & "Tremie MAT: " & Math.Round(C.C_WALL.SW_Tremie_MAT, 3) & UL & " , Tremie INST: " & Math.Round(C.C_WALL.SW_Tremie_INST, 3) & UL & ControlChars.NewLine
                MyChar = MyChar & "Diaphragm wall reinforcement installation multiplier = " & Math.Round(C.C_WALL.SW_M_R, 3) & " , Overpour= " & C.C_WALL.SW_Over & " %"
            Case WALLTYPES.Concrete_n_Soldiers
                MyChar = "Soldier Pile & Tremie Concrete Wall Costs. Trench in Soil (INST)= " & Math.Round(C.C_WALL.SW_Trench_SOIL, 3) & UL & " , Trench in Rock(INST)= " & Math.Round(C.C_WALL.SW_Trench_ROCK, 3) & UL & ControlChars.NewLine
                MyChar = MyChar & "Tremie MAT: " & Math.Round(C.C_WALL.SW_Tremie_MAT, 3) & UL & " , Tremie INST: " & Math.Round(C.C_WALL.SW_Tremie_INST, 3) & UL & ControlChars.NewLine
                MyChar = MyChar & "Overpour= " & C.C_WALL.SW_Over & " %"
        End Select
        ' The heading is prepended after the wall-specific text is built, so each branch above can
        ' start MyChar afresh.
        MyChar = "2. WALL COST DATA" & ControlChars.NewLine & MyChar
        If C.C_WALL.Use_M_Obstruct Then MyChar = MyChar & ControlChars.NewLine & "Wall Installation Multiplier for obstructions = " & C.C_WALL.M_Obstruct & " is used." & ControlChars.NewLine
        ' The size factor scales installation by base f times (actual size / standard size)^m, and
        ' the same exponent applies to every wall type.
        If C.C_WALL.Use_SizeFactors Then
            m = C.C_WALL.m
            f = C.C_WALL.f
            MyString = "Wall size installation factors are used with f= " & C.C_WALL.f & " , and m= " & C.C_WALL.m & ControlChars.NewLine
            Select Case MyW.WallType
                Case WALLTYPES.Soldier_Pile_N_Lagging
                    MyString = MyString & "Standard Beam Size= " & C.C_WALL.SP_ST_D & MyUnitP
                Case WALLTYPES.Sheet_Pile
                    MyString = MyString & "Standard Sheet Pile Length= " & C.C_WALL.SHP_ST_D & UTS
                Case WALLTYPES.Secant_Piles
                    MyString = MyString & "Standard Pile Diameter= " & C.C_WALL.SCP_ST_D & UTS
                Case WALLTYPES.Tangent_Piles
                    MyString = MyString & "Standard Pile Diameter= " & C.C_WALL.SCP_ST_D & UTS
                Case WALLTYPES.Diaphragm_Wall
                    MyString = MyString & "Standard Wall Length= " & C.C_WALL.SW_ST_D & UTS
                Case WALLTYPES.Concrete_n_Soldiers
                    MyString = MyString & "Standard Wall Length= " & C.C_WALL.SW_ST_D & UTS
            End Select
            Select Case MyW.WallType
                Case WALLTYPES.Soldier_Pile_N_Lagging
                    ' Example: base f = 1.2, m = 0.5, beam depth 24 against a standard 12 gives
                    ' 1.2 × 2^0.5 ≈ 1.697, which is printed. The standard size is a divisor, so it
                    ' must be non-zero.
                    D1 = MyW.Beam.D : f = C.C_WALL.f * (D1 / C.C_WALL.SP_ST_D) ^ m
                Case WALLTYPES.Sheet_Pile
                    D2 = MyW.L : f = C.C_WALL.f * (D2 / C.C_WALL.SHP_ST_D) ^ m
                Case WALLTYPES.Secant_Piles
                    ' Pile width is converted before it is compared with SCP_ST_D, so the standard
                    ' diameter must be stored in the converted unit for the ratio to be
                    ' meaningful.
                    If MyI.UnitSystem = UNITS.English_Ft Then D3 = MyW.W / 12 'convert inches to feet
                    If MyI.UnitSystem = UNITS.SI_m Then D3 = MyW.W * 100 'convert meters to centimeters
                    f = C.C_WALL.f * (D3 / C.C_WALL.SCP_ST_D) ^ m
                Case WALLTYPES.Tangent_Piles
                    If MyI.UnitSystem = UNITS.English_Ft Then D3 = MyW.W / 12 'convert inches to feet
                    If MyI.UnitSystem = UNITS.SI_m Then D3 = MyW.W * 100 'convert meters to centimeters
                    f = C.C_WALL.f * (D3 / C.C_WALL.SCP_ST_D) ^ m
                Case WALLTYPES.Diaphragm_Wall
                    D4 = MyW.L : f = C.C_WALL.f * (D4 / C.C_WALL.SW_ST_D) ^ m
                Case WALLTYPES.Concrete_n_Soldiers
                    D4 = MyW.L : f = C.C_WALL.f * (D4 / C.C_WALL.SW_ST_D) ^ m
            End Select
            ' With this flag, a computed factor below 1 (e.g. 0.85) is raised to 1, so smaller
            ' elements never lower the installation cost.
            If C.C_WALL.DoNotAllowLessThan1 Then
                f = Math.Max(1, f)
            End If
            ' The factor is computed only for display here; it is not written back into the cost
            ' data.
            MyString = MyString & " Size Factor= " & Math.Round(f, 3)
            MyChar = MyChar & MyString
        End If
        ' Section 2 starts 25 below section 1. The multi-line string is drawn in one call, and
        ' DrawString breaks it at each NewLine.
        myYL = myYL + 25
        g.DrawString(MyChar, afont, myBrush, myXL, myYL)
        'TIEBACK COST DATA
        myYL = myYL + 75
        MyChar = "3. TIEBACK BASIC COST PARAMETERS" & ControlChars.NewLine
        ' The drilling rate SC is indexed by the same soil type used for the label, so the label
        ' and rate match.
        Select Case C.C_TB.S_Type
            Case SOIL_TYPE.TypeA
                MyString = " Soft soil drilling "
            Case SOIL_TYPE.TypeB
                MyString = " Med. soil drilling "
            Case SOIL_TYPE.TypeC
                MyString = " Hard. soil drilling "
        End Select
        MyString = MyString & " INST= " & Math.Round(C.C_TB.SC(C.C_TB.S_Type), 3) & UP
        MyChar = MyChar & MyString & ControlChars.NewLine
        If C.C_TB.Use_M_Obstruct Then MyChar = MyChar & "Tieback factor for obstructions is used. Mobst= " & C.C_TB.M_Obstruct & ControlChars.NewLine
        If C.C_TB.UseSizeFactors Then
            MyChar = MyChar & "Tieback size installation factors are used, f= " & C.C_TB.f & " , m= " & C.C_TB.m & ControlChars.NewLine
            MyChar = MyChar & " Standard tieback diameter = " & C.C_TB.ST_D & MyUnitP & ControlChars.NewLine
        End If
        MyString = "Grout cost, MAT= " & Math.Round(C.C_TB.grout_MAT, 3) & UV & " , INST= " & Math.Round(C.C_TB.grout_INST, 3) & UV & " , Overpour= " & Math.Round(C.C_TB.grout_Over, 3) & " %"
        MyChar = MyChar & MyString & ControlChars.NewLine
        ' Strand_MAT entries 0 to 3 are printed in order as regular bars, medium strength, high
        ' strength and strands.
        MyString = "Steel bars MAT: a) Regular bars= " & Math.Round(C.C_TB.Strand_MAT(0), 3) & UM
        MyString = MyString & " b) Med. Strength= " & Math.Round(C.C_TB.Strand_MAT(1), 3) & UM
        MyString = MyString & " c) High Strength= " & Math.Round(C.C_TB.Strand_MAT(2), 3) & UM
        MyString = MyString & " d) Strands = " & Math.Round(C.C_TB.Strand_MAT(3), 3) & UM
        MyChar = MyChar & MyString & ControlChars.NewLine
        g.DrawString(MyChar, afont, myBrush, myXL, myYL)
        'STRUTS & SLAB COST DATA
        myYL = myYL + 80
        MyChar = "4. STRUT AND STRUCTURAL STEEL COSTS" & ControlChars.NewLine
        MyString = "Strut costs: a) Reg. strength MAT= " & Math.Round(C.C_STR.Steel_C_36, 3) & UT & " , b) High strength MAT= " & Math.Round(C.C_STR.Steel_C_50, 3) & UT & " , INST= " & Math.Round(C.C_STR.INST, 3) & UT
        MyChar = MyChar & MyString
        g.DrawString(MyChar, afont, myBrush, myXL, myYL)
        myYL = myYL + 40
        MyChar = "5. SLAB & CONCRETE COST DATA" & ControlChars.NewLine
        MyString = "Reinforcement cost: a) MAT= " & Math.Round(C.C_SLB.R_MAT, 3) & UT & " , b) INST= " & Math.Round(C.C_SLB.R_INST, 3) & UT & " , c) Tie multiplier= " & C.C_SLB.Mties
        MyChar = MyChar & MyString & ControlChars.NewLine
        ' The top-down multiplier line appears only when slabs are not conventional.
        If Not C.C_SLB.Conventional Then MyChar = MyChar & " Top-down slabs use multiplier Rm= " & C.C_SLB.Mtop & ControlChars.NewLine
        MyString = "Concrete cost: a) MAT= " & Math.Round(C.C_SLB.C_MAT, 3) & UL & " , b) INST= " & Math.Round(C.C_SLB.C_INST, 3) & UL
        MyChar = MyChar & MyString & ControlChars.NewLine
        g.DrawString(MyChar, afont, myBrush, myXL, myYL)
        myYL = myYL + 60
        'WALE DATA
        MyChar = "6. WALE COST DATA" & ControlChars.NewLine
        ' When wales are excluded, only a single notice line is printed under the heading.
        If C.C_WALE.Include Then
            MyString = "Estimate uses cost of wales" & ControlChars.NewLine
            MyString = MyString & "Wale weight= " & C.C_WALE.W_User & MyUnitM & " , INST COST= " & Math.Round(C.C_WALE.INST, 3) & UT
        Else
            MyString = "Estimate does not use cost of wales"
        End If
        MyChar = MyChar & MyString
        g.DrawString(MyChar, afont, myBrush, myXL, myYL)
        'EXCAVATION DATA
        myYL = myYL + 50
        MyChar = "7.A EXCAVATION COST DATA" & ControlChars.NewLine
        MyString = "Labor/Inst Costs: a) Exc. Soil= " & Math.Round(C.C_EXC.S_L, 3) & UL & " , b) Exc. Rock= " & Math.Round(C.C_EXC.R_L, 3) & " , c) Backfill= " & Math.Round(C.C_EXC.B_L, 3) & UL & " , d) Compact= " & C.C_EXC.C_L & UL & " , e) Hauling= " & Math.Round(C.C_EXC.H_E, 3) & UL
        MyChar = MyChar & MyString & ControlChars.NewLine
        ' Volume expansion is rounded to a whole percent. This string already ends in a line break
        ' and another is added, which leaves a blank line.
        MyString = "Material costs: Backfilling= " & Math.Round(C.C_EXC.B_M, 3) & UL & ", Volume expansion for hauling= " & Math.Round(C.C_EXC.VOL_EXP) & " %" & ControlChars.NewLine
        MyChar = MyChar & MyString & ControlChars.NewLine
        If C.C_EXC.Use_Mcompact Then MyChar = MyChar & "When Backfill is used it is compacted" & ControlChars.NewLine
        If C.C_EXC.Use_Exc_Mult Then MyChar = MyChar & "Excavation costs ONLY are multiplied by factor = " & C.C_EXC.Exc_Mult & ControlChars.NewLine
        g.DrawString(MyChar, afont, myBrush, myXL, myYL)
        'CONTAMINATION COSTS
        myYL = myYL + 70
        ' When present, the size-factor line adds 20 to Y before section 7.B, so the two blocks
        ' don't overlap.
        If C.C_EXC.Use_Sizefactors = True Then
            MyChar = "Size excavation factors are used, f= " & C.C_EXC.f & " , m= " & C.C_EXC.m & ", Standard depth= " & Math.Round(C.C_EXC.ST_D, 3) & UTS
            g.DrawString(MyChar, afont, myBrush, myXL, myYL)
            myYL = myYL + 20
        End If
        MyChar = "7.B CONTAMINATION COST DATA" & ControlChars.NewLine
        ' ContaminationType 0 to 3 means none, all soil, a depth band from D1 to D2, or a
        ' percentage CP. The three contaminated cases print the multiplier MC selected by
        ' ContaminationM.
        Select Case C.C_EXC.ContaminationType
            Case 0 'NoContamination
                MyString = "Estimate assumes no soil contamination."
            Case 1 'All
                MyString = "Estimate assumes ALL soil contamination." & ControlChars.NewLine
                MyString = MyString & "Multiplier for contaminated soil excavation & hauling = " & C.C_EXC.MC(C.C_EXC.ContaminationM)
            Case 2 'Depth
                MyString = "Estimate assumes soil contaminated from depth " & Math.Round(C.C_EXC.D1, 3) & UTS & " to " & Math.Round(C.C_EXC.D2, 3) & UTS & ControlChars.NewLine
                MyString = MyString & "Multiplier for contaminated soil excavation & hauling = " & C.C_EXC.MC(C.C_EXC.ContaminationM)
            Case 3 'Percentage
                MyString = "Estimate assumes " & Math.Round(C.C_EXC.CP, 3) & "% soil contamination." & ControlChars.NewLine
                MyString = MyString & "Multiplier for contaminated soil excavation & hauling = " & C.C_EXC.MC(C.C_EXC.ContaminationM)
        End Select
        MyChar = MyChar & MyString
        g.DrawString(MyChar, afont, myBrush, myXL, myYL)
        'DEWATERING COSTS
        myYL = myYL + 70
        MyChar = "8. DEWATERING COST DATA" & ControlChars.NewLine
        ' The included branch advances Y by 50 and the excluded branch by 40 before section 9.
        If C.C_WTR.Include Then
            MyChar = MyChar & "Dewatering cost estimations are included." & ControlChars.NewLine
            ' The pump count comes either from a user-given number or from a wells-per-pump ratio.
            ' The wells block likewise reports either a user count or the spacing used to estimate
            ' the number of wells.
            If C.C_WTR.Include_Pumps Then
                MyString = "Pump cost is included at " & C.C_WTR.Pumps_INST & " " & C.CUR.DES & "/pump/day" & ControlChars.NewLine
                If C.C_WTR.Pumps_User Then
                    MyString = MyString & "User assumes: " & C.C_WTR.Pumps_Nuser & " number of pumps" & ControlChars.NewLine
                Else
                    MyString = MyString & "Pumps are estimated from " & C.C_WTR.Pumps_Nwell & " number of wells per pump" & ControlChars.NewLine
                End If
            Else
                MyString = "Estimate does not include cost of pumps"
            End If
            MyChar = MyChar & MyString
            If C.C_WTR.Include_wells Then
                MyString = "Well cost is included: a) MAT= " & Math.Round(C.C_WTR.Wells_MAT, 3) & UP & " , b) INST= " & Math.Round(C.C_WTR.Wells_INST, 3) & UP & " , Length/well = " & C.C_WTR.Wells_ST_D & UTS & ControlChars.NewLine
                If C.C_WTR.Wells_User Then
                    MyString = MyString & "User assumes: " & C.C_WTR.Wells_Nuser & " number of wells" & ControlChars.NewLine
                Else
                    MyString = MyString & "No. of Wells are estimated from " & C.C_WTR.Wells_SP & UTS & " well spacing." & ControlChars.NewLine
                End If
            Else
                MyString = "Estimate does not include cost of wells"
            End If
            MyChar = MyChar & MyString
            g.DrawString(MyChar, afont, myBrush, myXL, myYL)
            myYL = myYL + 50
        Else
            MyChar = MyChar & "Dewatering cost estimations are not included."
            g.DrawString(MyChar, afont, myBrush, myXL, myYL)
            myYL = myYL + 40
        End If
        'COST CALCULATIONS
        MyChar = "9. COST CALCULATIONS" & ControlChars.NewLine
        ' The section body starts empty, so each included setting appends its own line.
        MyString = ""
        ' Each included setting adds 20 to Y before the block is drawn, so the whole section is
        ' placed lower as more settings are on. With all five flags set it shifts by 100.
        If C.Include_MOB Then
            MyString = MyString & "Estimate includes " & C.P_MOB & " % mobilization cost" & ControlChars.NewLine
            myYL = myYL + 20
        End If
        If C.Include_Cont Then
            MyString = MyString & "Estimate includes " & C.P_Cont & " % contigency" & ControlChars.NewLine
            myYL = myYL + 20
        End If
        If C.Include_Over Then
            MyString = MyString & "Estimate includes " & C.P_Over & " % profit and overhead" & ControlChars.NewLine
            myYL = myYL + 20
        End If
        If C.Include_MGlobal Then
            MyString = MyString & "Estimate includes an additional " & C.M_Global & " cost multiplier" & ControlChars.NewLine
            myYL = myYL + 20
        End If
        If C.Use_Length Then
            ' The three lengths report the wall, excavation and support lengths that the reported
            ' costs refer to.
            MyString = MyString & " Cost reported for: a) Wall length= " & Math.Round(C.Exc_L, 3) & UTS & " , b) Excavation Length= " & Math.Round(C.Exc_PER, 3) & UTS & " , c) Supports based on length= " & Math.Round(C.Exc_Lsup, 3) & UTS
            myYL = myYL + 20
        End If
        MyChar = MyChar & MyString
        g.DrawString(MyChar, afont, myBrush, myXL, myYL)
        ' The fonts, pen and brush are GDI+ objects and are disposed once all drawing is done. The
        ' page Graphics belongs to the print event and is left for it to manage.
        MyFont.Dispose() : afont.Dispose() : MyPen.Dispose() : myBrush.Dispose()
    End Function

End Module
