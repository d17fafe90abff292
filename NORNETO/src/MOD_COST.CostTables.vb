' Builds three cost tables for one excavation stage (wall items, support items and dewatering) and
' hands each to DrawTable for rendering on a target at a given origin. Each routine picks unit
' labels from the project's UnitSystem, writes a heading row and a currency row, then appends one
' row per cost item taken from the StageCost record. The last row written sets how far the grid is
' trimmed before drawing. The grids are indexed column first and row second. The routines share no
' state and only read their arguments. They round and format values already stored in StageCost,
' so that record must be filled before any of them is called.
Partial Module MOD_COST

    ''' <summary>
    ''' Fills a string grid with one stage's wall costs and draws it at (MyXo, MyYo). Row 0 holds
    ''' headings, row 1 the currency label, and the rows after that depend on MyW.WallType. A
    ''' closing total row comes last, so the table has three rows plus the item rows of the chosen
    ''' wall type.
    ''' </summary>
    Public Sub Draw_WallCostTable(ByRef target As Object, ByRef MyN As Integer, ByRef SC As StageCost, ByRef C As COST, ByRef MyW As ModMain.Wall, MyXo As Integer, MyYo As Integer, ByRef MyI As MODprojectInfo.ProjectInformation)

        '1-Define CostName as the First Item of a String Matrix
        '2-Put All costs in a Table
        '3-DrawTable in the Main Target

        Dim Rows As Integer = 11 'Rows and Columns for the Data
        Dim Columns As Integer = 6 'to Be Shown
        ' Bounds are 0..5 by 0..10. That covers the largest case: the D-wall branch fills rows 2
        ' to 5 and its total lands in row 6. The first index is the column and the second the row,
        ' which lets ReDim Preserve trim rows at the end.
        Dim tableData(Columns - 1, Rows - 1) As String
        Dim ii As Integer
        Dim i As Integer
        Dim uD As String
        Dim uV As String
        Dim uV3 As String
        Dim uF As String
        Dim UnitTable As String
        ' UnitSystem 1 gives imperial labels and 2 metric ones. Any other value leaves these
        ' strings Nothing, so the Unit cells of item rows are Nothing too.
        Select Case MyI.UnitSystem
            Case Is = 1
                UnitTable = "ft2"
                uV = "C.Y"
                uV3 = "ft3"
                uD = "ft"
                uF = "Tons"
            Case Is = 2
                UnitTable = "m2"
                uV = "m3"
                uV3 = "m3"
                uD = "m"
                uF = "Tons"
        End Select
        ' Example: MyN = 3 gives the title "Wall Costs Stage 3".
        Dim MyTitle As String = "Wall Costs " + "Stage " + MyN.ToString
        tableData(0, 0) = "Item"
        tableData(1, 0) = "Unit"
        tableData(2, 0) = "Quantity"
        tableData(3, 0) = "Material"
        tableData(4, 0) = "Installation"
        tableData(5, 0) = "Total"
        ' i always indexes the newest filled row. Each item block increments it before writing, so
        ' blocks can be added or skipped without fixed row numbers.
        i = 1
        tableData(0, i) = "Description"
        tableData(1, i) = " - "
        tableData(2, i) = " "
        tableData(3, i) = "Cost (" + C.CUR.DES + ")"
        tableData(4, i) = "Cost (" + C.CUR.DES + ")"
        tableData(5, i) = "Cost (" + C.CUR.DES + ")"
        ' WallType values 0 to 5 each add their own rows. Any other value adds none, leaving only
        ' the heading, currency and total rows.
        Select Case MyW.WallType
            Case Is = 0 'Soldier
                i = i + 1
                tableData(0, i) = "Soldier piles"
                ' The beam description is appended inside its own Try. If reading it throws, the
                ' exception is swallowed and the label keeps the plain name. The length text below
                ' is guarded the same way.
                Try
                    tableData(0, i) = tableData(0, i) + MyW.Beam.DES
                Catch ex As Exception

                End Try
                Try
                    ' The length keeps two decimals, e.g. 245.678 becomes 245.68, followed by the
                    ' length unit.
                    tableData(0, i) += " Total Length= " + Math.Round((SC.Qwall_Steel_L), 2).ToString + " " + uD
                Catch ex As Exception

                End Try

                tableData(1, i) = uF
                ' Math.Round rounds midpoints to even by default, so 12.25 shows as 12.2. The
                ' Total cell rounds the sum once, so it can differ from the two shown cells: 10.04
                ' and 20.04 show as 10 and 20 but total 30.1.
                tableData(2, i) = Math.Round((SC.Qwall_Steel_W), 1).ToString
                tableData(3, i) = Math.Round((SC.Cwall_MAT_Steel), 1).ToString
                tableData(4, i) = Math.Round((SC.Cwall_INST_Steel), 1).ToString
                tableData(5, i) = Math.Round((SC.Cwall_MAT_Steel + SC.Cwall_INST_Steel), 1).ToString

                i = i + 1
                tableData(0, i) = "Lagging"
                tableData(1, i) = UnitTable
                tableData(2, i) = Math.Round((SC.Qwall_Lagging_A), 1).ToString
                tableData(3, i) = Math.Round((SC.Cwall_MAT_Lagging), 1).ToString
                tableData(4, i) = Math.Round((SC.Cwall_INST_Lagging), 1).ToString
                tableData(5, i) = Math.Round((SC.Cwall_MAT_Lagging + SC.Cwall_INST_Lagging), 1).ToString

                ' This concrete row appears only when C.C_WALL.SP_Type equals 1; otherwise the
                ' soldier case ends after lagging.
                If C.C_WALL.SP_Type = 1 Then
                    i = i + 1
                    tableData(0, i) = "Drilled Piles/Concrete"
                    tableData(1, i) = uV
                    tableData(2, i) = Math.Round((SC.Qwall_Conc_V), 1).ToString
                    tableData(3, i) = Math.Round((SC.Cwall_MAT_Conc), 1).ToString
                    ' The installation cell shows a dash, but the Total still adds
                    ' Cwall_INST_Conc, so any concrete installation cost shows only in the Total
                    ' column.
                    tableData(4, i) = " - "
                    tableData(5, i) = Math.Round((SC.Cwall_MAT_Conc + SC.Cwall_INST_Conc), 1).ToString
                End If
            Case Is = 1 'Sheet Piles

                i = i + 1
                tableData(0, i) = "Sheet Pile"
                tableData(1, i) = uF
                tableData(2, i) = Math.Round((SC.Qwall_Sheet_W), 1).ToString
                tableData(3, i) = Math.Round((SC.Cwall_MAT_Sheet), 1).ToString
                tableData(4, i) = Math.Round((SC.Cwall_INST_Sheet), 1).ToString
                tableData(5, i) = Math.Round((SC.Cwall_MAT_Sheet + SC.Cwall_INST_Sheet), 1).ToString

            Case Is = 2 'Secant Piles (Main Piles)

                i = i + 1
                ' The trailing space separates the name from the appended beam description, which
                ' this label has unlike case 0.
                tableData(0, i) = "Secant Piles "
                Try
                    tableData(0, i) = tableData(0, i) + MyW.Beam.DES
                Catch ex As Exception

                End Try
                Try
                    tableData(0, i) += " Total Length= " + Math.Round((SC.Qwall_Steel_L), 2).ToString + " " + uD
                Catch ex As Exception

                End Try

                tableData(1, i) = uF
                tableData(2, i) = Math.Round((SC.Qwall_Steel_W), 1).ToString
                tableData(3, i) = Math.Round((SC.Cwall_MAT_Steel), 1).ToString
                tableData(4, i) = Math.Round((SC.Cwall_INST_Steel), 1).ToString
                tableData(5, i) = Math.Round((SC.Cwall_MAT_Steel + SC.Cwall_INST_Steel), 1).ToString
                i = i + 1
                tableData(0, i) = "Concrete"
                tableData(1, i) = uV
                tableData(2, i) = Math.Round((SC.Qwall_Conc_V), 1).ToString
                tableData(3, i) = Math.Round((SC.Cwall_MAT_Conc), 1).ToString
                tableData(4, i) = " - "
                tableData(5, i) = Math.Round((SC.Cwall_MAT_Conc + SC.Cwall_INST_Conc), 1).ToString

            Case Is = 3 'Contiguous
                i = i + 1
                tableData(0, i) = "Contiguous Piles "
                Try
                    tableData(0, i) = tableData(0, i) + MyW.Beam.DES
                Catch ex As Exception

                End Try
                Try
                    tableData(0, i) += " Total Length= " + Math.Round((SC.Qwall_Steel_L), 2).ToString + " " + uD
                Catch ex As Exception

                End Try

                tableData(1, i) = uF
                tableData(2, i) = Math.Round((SC.Qwall_Steel_W), 1).ToString
                tableData(3, i) = Math.Round((SC.Cwall_MAT_Steel), 1).ToString
                tableData(4, i) = Math.Round((SC.Cwall_INST_Steel), 1).ToString
                tableData(5, i) = Math.Round((SC.Cwall_MAT_Steel + SC.Cwall_INST_Steel), 1).ToString
                i = i + 1
                tableData(0, i) = "Concrete"
                tableData(1, i) = uV
                tableData(2, i) = Math.Round((SC.Qwall_Conc_V), 1).ToString
                tableData(3, i) = Math.Round((SC.Cwall_MAT_Conc), 1).ToString
                tableData(4, i) = " - "
                tableData(5, i) = Math.Round((SC.Cwall_MAT_Conc + SC.Cwall_INST_Conc), 1).ToString
            ' This branch writes four item rows, the most of any case, and so sets the eleven-row
            ' size above.
            Case Is = 4 ' D-Walls

                i = i + 1
                tableData(0, i) = "Steel Reinforcement"
                tableData(1, i) = uF
                tableData(2, i) = Math.Round((SC.Qwall_Rebar_W), 1).ToString
                tableData(3, i) = Math.Round((SC.Cwall_MAT_Rebar), 1).ToString
                tableData(4, i) = Math.Round((SC.Cwall_INST_Rebar), 1).ToString
                tableData(5, i) = Math.Round((SC.Cwall_MAT_Rebar + SC.Cwall_INST_Rebar), 1).ToString
                i = i + 1
                tableData(0, i) = "Trenching in Soil"
                tableData(1, i) = uV
                tableData(2, i) = Math.Round((SC.Qwall_Tremie_Vsoil), 1).ToString
                tableData(3, i) = " - "
                ' Trench costs are rounded to whole units (no digits argument), e.g. 1834.6
                ' becomes 1835, while their quantities keep one decimal. Trenching has no material
                ' cost, so the installation and Total cells are equal.
                tableData(4, i) = Math.Round((SC.Cwall_INST_TrenchSoil)).ToString
                tableData(5, i) = Math.Round((SC.Cwall_INST_TrenchSoil)).ToString
                i = i + 1
                tableData(0, i) = "Trenching in Rock"
                tableData(1, i) = uV
                tableData(2, i) = Math.Round((SC.Qwall_Tremie_Vrock), 1).ToString
                tableData(3, i) = " - "
                tableData(4, i) = Math.Round((SC.Cwall_INST_TrenchRock)).ToString
                tableData(5, i) = Math.Round((SC.Cwall_INST_TrenchRock)).ToString
                i = i + 1
                tableData(0, i) = "Concrete Tremie Costs"
                tableData(1, i) = uV
                tableData(2, i) = Math.Round((SC.Qwall_Tremie_V), 1).ToString
                tableData(3, i) = Math.Round((SC.Cwall_MAT_Tremie), 1).ToString
                tableData(4, i) = Math.Round((SC.Cwall_INST_Tremie), 1).ToString
                tableData(5, i) = Math.Round((SC.Cwall_MAT_Tremie + SC.Cwall_INST_Tremie), 1).ToString

            ' Repeats the steel pile row of case 0 but follows it with the trenching and tremie
            ' rows of the D-wall case instead of lagging.
            Case Is = 5 'Soldier and Lagging Piles

                i = i + 1
                tableData(0, i) = "Soldier Piles "
                Try
                    tableData(0, i) = tableData(0, i) + MyW.Beam.DES
                Catch ex As Exception

                End Try
                Try
                    tableData(0, i) += " Total Length= " + Math.Round((SC.Qwall_Steel_L), 2).ToString + " " + uD
                Catch ex As Exception

                End Try

                tableData(1, i) = uF
                tableData(2, i) = Math.Round((SC.Qwall_Steel_W), 1).ToString
                tableData(3, i) = Math.Round((SC.Cwall_MAT_Steel), 1).ToString
                tableData(4, i) = Math.Round((SC.Cwall_INST_Steel), 1).ToString
                tableData(5, i) = Math.Round((SC.Cwall_MAT_Steel + SC.Cwall_INST_Steel), 1).ToString
                i = i + 1
                tableData(0, i) = "Trenching in Soil"
                tableData(1, i) = uV
                tableData(2, i) = Math.Round((SC.Qwall_Tremie_Vsoil), 1).ToString
                tableData(3, i) = " - "
                tableData(4, i) = Math.Round((SC.Cwall_INST_TrenchSoil)).ToString
                tableData(5, i) = Math.Round((SC.Cwall_INST_TrenchSoil)).ToString
                i = i + 1
                tableData(0, i) = "Trenching in Rock"
                tableData(1, i) = uV
                tableData(2, i) = Math.Round((SC.Qwall_Tremie_Vrock), 1).ToString
                tableData(3, i) = " - "
                tableData(4, i) = Math.Round((SC.Cwall_INST_TrenchRock)).ToString
                tableData(5, i) = Math.Round((SC.Cwall_INST_TrenchRock)).ToString
                i = i + 1
                tableData(0, i) = "Concrete Tremie Costs"
                tableData(1, i) = uV
                tableData(2, i) = Math.Round((SC.Qwall_Tremie_V), 1).ToString
                tableData(3, i) = Math.Round((SC.Cwall_MAT_Tremie), 1).ToString
                tableData(4, i) = Math.Round((SC.Cwall_INST_Tremie), 1).ToString
                tableData(5, i) = Math.Round((SC.Cwall_MAT_Tremie + SC.Cwall_INST_Tremie), 1).ToString

        End Select

        i = i + 1
        ' The total row reads the stage totals Cwall_MAT, Cwall_INST and Cwall directly rather
        ' than summing the rows above. It matches them only when StageCost was filled
        ' consistently. Material is rounded to whole units, the other two to one decimal.
        tableData(0, i) = "Total Wall Costs"
        tableData(1, i) = " - "
        tableData(2, i) = " - "
        tableData(3, i) = Math.Round((SC.Cwall_MAT)).ToString
        tableData(4, i) = Math.Round((SC.Cwall_INST), 1).ToString
        tableData(5, i) = Math.Round((SC.Cwall), 1).ToString

        ' Preserve keeps the written cells and drops rows past i, so DrawTable gets exactly the
        ' rows filled. Only the last dimension may change under Preserve, which is why rows are
        ' the second index.
        ReDim Preserve tableData(Columns - 1, i)
        Dim DrawTitle As Boolean = True
        ' DrawTable does all the rendering; this routine only prepares the grid, origin and title.
        DrawTable(target, MyXo, MyYo, tableData, DrawTitle, MyTitle, 10)
    End Sub

    ''' <summary>
    ''' Builds the support table with a fixed set of rows: tieback parts, a tieback total, struts,
    ''' slab parts, a slab total and wales. Every row is written whether or not its values are zero.
    ''' </summary>
    Public Sub Draw_SupportCostTable(ByRef target As Object, ByRef MyN As Integer, ByRef SC As StageCost, ByRef C As COST, MyXo As Integer, MyYo As Integer, ByRef MyI As MODprojectInfo.ProjectInformation)

        '1-Define CostName as the First Item of a String Matrix
        '2-Put All costs in a Table
        '3-DrawTable in the Main Target

        Dim Rows As Integer = 15 'Rows and Columns for the Data
        Dim Columns As Integer = 5 'to Be Shown
        ' Declared as (Columns, Rows), so the bounds are 0..5 by 0..15, giving six columns and
        ' sixteen rows. Rows 0 to 12 are filled. The column bound is Columns itself, because index
        ' 5 holds Total Cost.
        Dim tableData(Columns, Rows) As String
        Dim ii As Integer
        Dim i As Integer
        Dim uD As String
        Dim uV As String
        Dim uF As String
        Dim UnitTable As String
        ' UnitTable is not assigned in this routine. An unexpected UnitSystem leaves the unit
        ' strings Nothing, as in the wall table.
        Select Case MyI.UnitSystem
            Case Is = 1
                uF = "Tons"
                uD = "ft"
                uV = "C.Y."
            Case Is = 2
                uF = "Ton"
                uD = "m"
                uV = "m3"
        End Select
        Dim MyTitle As String = "Support Costs " + "Stage " + MyN.ToString
        tableData(0, 0) = "Item"
        tableData(1, 0) = "Unit"
        tableData(2, 0) = "Quantity"
        tableData(3, 0) = "Material"
        tableData(4, 0) = "Labor"
        tableData(5, 0) = "Total Cost"
        i = 1
        tableData(0, i) = "Description"
        tableData(1, i) = " - "
        tableData(2, i) = " "
        tableData(3, i) = "Cost (" + C.CUR.DES + ")"
        tableData(4, i) = "Cost (" + C.CUR.DES + ")"
        tableData(5, i) = "Cost (" + C.CUR.DES + ")"

        i = i + 1
        tableData(0, i) = "Tieback Strands"
        tableData(1, i) = uF
        ' Strands have no labor entry, so the total repeats the material cost.
        tableData(2, i) = Math.Round((SC.Qtb_Wsteel), 1).ToString
        tableData(3, i) = Math.Round((SC.Ctb_MAT_Steel), 1).ToString
        tableData(4, i) = " - "
        tableData(5, i) = Math.Round((SC.Ctb_MAT_Steel), 1).ToString

        i = i + 1
        tableData(0, i) = "Tieback Grout"
        tableData(1, i) = uV
        tableData(2, i) = Math.Round((SC.Qtb_Vgrout), 1).ToString
        tableData(3, i) = Math.Round((SC.Ctb_MAT_Grout), 1).ToString
        tableData(4, i) = Math.Round((SC.Ctb_INST_Grout), 1).ToString
        tableData(5, i) = Math.Round((SC.Ctb_MAT_Grout + SC.Ctb_INST_Grout), 1).ToString

        i = i + 1
        tableData(0, i) = "Tieback Drilled in Soil"
        tableData(1, i) = uD
        tableData(2, i) = Math.Round((SC.Qtb_Lsoil), 1).ToString
        tableData(3, i) = " - "
        tableData(4, i) = Math.Round((SC.Ctb_INST_Soil), 1).ToString
        tableData(5, i) = Math.Round((SC.Ctb_INST_Soil), 1).ToString

        i = i + 1
        tableData(0, i) = "Tieback Drilled in Rock"
        tableData(1, i) = uD
        ' Drilled rock length and header count keep two decimals, while the other quantities keep
        ' one.
        tableData(2, i) = Math.Round((SC.Qtb_Lrock), 2).ToString
        tableData(3, i) = " - "
        tableData(4, i) = Math.Round((SC.CTB_INST_Rock), 1).ToString
        tableData(5, i) = Math.Round((SC.CTB_INST_Rock), 1).ToString

        i = i + 1
        tableData(0, i) = "Tieback Header Assemblies"
        tableData(1, i) = "No."
        tableData(2, i) = Math.Round((SC.Qtb_Nheader), 2).ToString
        tableData(3, i) = Math.Round((SC.Ctb_MAT_Header), 1).ToString
        tableData(4, i) = " - "
        tableData(5, i) = Math.Round((SC.Ctb_MAT_Header), 1).ToString

        i = i + 1
        tableData(0, i) = "Tiebacks Total"
        tableData(1, i) = uD
        ' The quantity is the combined drilled length, e.g. 120.4 in soil plus 35.25 in rock gives
        ' 155.65. The cost cells read the subtotals Ctb_MAT and Ctb_INST rather than adding the
        ' rows above.
        tableData(2, i) = Math.Round((SC.Qtb_Lsoil + SC.Qtb_Lrock), 2).ToString
        tableData(3, i) = Math.Round((SC.Ctb_MAT), 1).ToString
        tableData(4, i) = Math.Round((SC.Ctb_INST), 1).ToString
        tableData(5, i) = Math.Round((SC.Ctb_INST + SC.Ctb_MAT), 1).ToString

        i = i + 1
        tableData(0, i) = "Struts"
        tableData(1, i) = uF
        tableData(2, i) = Math.Round((SC.Qstr_W), 1).ToString
        tableData(3, i) = Math.Round((SC.Cstr_MAT), 1).ToString
        tableData(4, i) = Math.Round((SC.Cstr_INST), 1).ToString
        tableData(5, i) = Math.Round((SC.Cstruts), 1).ToString


        i = i + 1
        tableData(0, i) = "Slabs Concrete"
        tableData(1, i) = uV
        tableData(2, i) = Math.Round((SC.Qslab_Vconc), 1).ToString
        tableData(3, i) = Math.Round((SC.Cslab_MAT_Conc), 1).ToString
        tableData(4, i) = Math.Round((SC.Cslab_INST_Conc), 1).ToString
        tableData(5, i) = Math.Round((SC.Cslab_INST_Conc + SC.Cslab_MAT_Conc), 1).ToString

        i = i + 1
        tableData(0, i) = "Slabs Rebar"
        tableData(1, i) = uF
        tableData(2, i) = Math.Round((SC.Qslab_Wrebar), 1).ToString
        tableData(3, i) = Math.Round((SC.Cslab_MAT_Rebar), 1).ToString
        tableData(4, i) = Math.Round((SC.Cslab_INST_Rebar), 1).ToString
        tableData(5, i) = Math.Round((SC.Cslab_INST_Rebar + SC.Cslab_MAT_Rebar), 1).ToString
        i = i + 1
        tableData(0, i) = "Slabs Total"
        tableData(1, i) = uV
        ' The slab total's quantity is the concrete volume alone, so rebar weight is not counted
        ' in it. Its costs come from the slab subtotals.
        tableData(2, i) = Math.Round((SC.Qslab_Vconc), 1).ToString
        tableData(3, i) = Math.Round((SC.Cslab_MAT), 1).ToString
        tableData(4, i) = Math.Round((SC.Cslab_INST), 1).ToString
        tableData(5, i) = Math.Round((SC.Cslabs), 1).ToString

        i = i + 1
        tableData(0, i) = "Wales"
        tableData(1, i) = uF
        tableData(2, i) = Math.Round((SC.Qwales_W), 1).ToString
        tableData(3, i) = Math.Round((SC.Cwales_MAT), 1).ToString
        tableData(4, i) = Math.Round((SC.Cwales_INST), 1).ToString
        tableData(5, i) = Math.Round((SC.Cwales), 1).ToString

        ' i is 12 here, the wales row, so rows 13 to 15 are dropped.
        ReDim Preserve tableData(Columns, i)
        Dim DrawTitle As Boolean = True
        DrawTable(target, MyXo, MyYo, tableData, DrawTitle, MyTitle, 10)
    End Sub

    ''' <summary>
    ''' Builds the dewatering table for one stage, with a stage cost column and a cumulative cost
    ''' column. It writes a pumps row, a wells row and a total row under the usual heading and
    ''' currency rows.
    ''' </summary>
    Public Sub Draw_DewateringCostTable(ByRef target As Object, ByRef MyN As Integer, ByRef SC As StageCost, ByRef ST As ModMain.Stage, ByRef C As COST, MyXo As Integer, MyYo As Integer, ByRef MyI As MODprojectInfo.ProjectInformation)

        '1-Define CostName as the First Item of a String Matrix
        '2-Put All costs in a Table
        '3-DrawTable in the Main Target

        Dim Rows As Integer = 15 'Rows and Columns for the Data
        Dim Columns As Integer = 6 'to Be Shown
        ' Bounds are 0..6 by 0..15, giving seven columns so that index 6 can hold Cumulative Cost.
        ' Only rows 0 to 4 are filled.
        Dim tableData(Columns, Rows) As String
        Dim ii As Integer
        Dim i As Integer
        Dim uD As String
        Dim uV As String
        Dim uF As String
        Dim UnitTable As String
        Select Case MyI.UnitSystem
            Case Is = 1
                UnitTable = "ft2"
                uF = "Tons"
                uD = "ft"
                uV = "C.Y."
            Case Is = 2
                UnitTable = "m2"
                uF = "Ton"
                uD = "m"
                uV = "m3"
        End Select
        ' The duration in the title uses the unrounded ToString, so a long fraction prints in
        ' full. The pumps row below shows the same value rounded to two decimals.
        Dim MyTitle As String = "Dewatering Costs " + "Stage " + MyN.ToString + ": Duration= " + SC.Time_Dewater.ToString + " days"
        tableData(0, 0) = "Item"
        tableData(1, 0) = "Unit"
        tableData(2, 0) = "Quantity"
        tableData(3, 0) = "Material"
        tableData(4, 0) = "Labor"
        tableData(5, 0) = "Stage Cost"
        tableData(6, 0) = "Cumulative Cost"

        i = 1
        tableData(0, i) = "Description"
        tableData(1, i) = " - "
        tableData(2, i) = " "
        tableData(3, i) = "Cost (" + C.CUR.DES + ")"
        tableData(4, i) = "Cost (" + C.CUR.DES + ")"
        tableData(5, i) = "Cost (" + C.CUR.DES + ")"
        tableData(6, i) = "Cost (" + C.CUR.DES + ")"


        i = i + 1
        ' Pumps carry labor only. The stage column repeats the labor value, and the cumulative
        ' column reads Cwtr_Pumps_IT.
        tableData(0, i) = SC.WTR_nPumpsACT.ToString + " Active Pumps for"
        tableData(1, i) = "Days"
        tableData(2, i) = Math.Round((SC.Time_Dewater), 2).ToString
        tableData(3, i) = " - "
        tableData(4, i) = Math.Round((SC.Cwtr_Pumps_I), 1).ToString
        tableData(5, i) = Math.Round((SC.Cwtr_Pumps_I), 1).ToString
        tableData(6, i) = Math.Round((SC.Cwtr_Pumps_IT), 1).ToString

        i = i + 1
        tableData(0, i) = Math.Round((SC.WTR_nWellsACT), 1).ToString + " Active" + " of " + Math.Round((SC.WTR_nWellsACT), 1).ToString + " Wells"
        tableData(1, i) = uD
        tableData(2, i) = Math.Round((SC.WTR_Lwells), 1).ToString
        tableData(3, i) = Math.Round((SC.Cwtr_Wells_MAT), 1).ToString
        tableData(4, i) = Math.Round((SC.Cwtr_Wells_INST), 1).ToString
        tableData(5, i) = Math.Round((SC.Cwtr_Wells_INST + SC.Cwtr_Wells_MAT), 1).ToString
        ' For wells, the stage and cumulative columns both show this stage's material plus
        ' installation.
        tableData(6, i) = Math.Round((SC.Cwtr_Wells_INST + SC.Cwtr_Wells_MAT), 1).ToString

        i = i + 1
        tableData(0, i) = "Dewatering Cost"
        tableData(1, i) = " - "
        tableData(2, i) = " - "
        tableData(3, i) = Math.Round((SC.Cwtr_Wells_MAT), 1).ToString
        ' Labor here combines well installation with pump costs, while material counts wells only.
        ' The stage and cumulative totals read Cwtr and Cwtr_T directly.
        tableData(4, i) = Math.Round((SC.Cwtr_Wells_INST + SC.Cwtr_Pumps_I), 1).ToString
        tableData(5, i) = Math.Round((SC.Cwtr), 1).ToString
        tableData(6, i) = Math.Round((SC.Cwtr_T), 1).ToString

        ' Trims the grid to rows 0 to 4, the last being the dewatering total.
        ReDim Preserve tableData(Columns, i)
        Dim DrawTitle As Boolean = True
        DrawTable(target, MyXo, MyYo, tableData, DrawTitle, MyTitle, 10)
    End Sub

End Module
