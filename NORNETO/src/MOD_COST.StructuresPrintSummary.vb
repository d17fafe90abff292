' Defines the cost-estimate data model and prints the cost tables for a report page. COST holds
' the user's estimate settings, with nested structures for each item's unit prices, the location
' and the currency, while StageCost holds the quantities and costs worked out for one stage.
' PrintCostTables is the entry point during printing. It first draws the summary table for the
' last stage in the array, then the wall, support, excavation and dewatering tables for stage MyN,
' all on one page. A shared vertical cursor, MyYoCost, is moved down by 30 between tables, and
' each table is drawn inside its own Try, so a failure in one still lets the rest print.
Partial Module MOD_COST
#Region "data structures"
    ''' <summary>
    ''' Estimate settings shared by every stage. The summary routine reads the Include_ flags to
    ''' decide which markup rows to add. It reads the P_ values as percentages for the row labels,
    ''' Exc_L and Exc_PER for the footnote line, and CUR.DES for the column headers.
    ''' </summary>
    Structure COST
        Dim Include_MOB As Boolean
        Dim Include_Over As Boolean
        Dim Include_Cont As Boolean
        Dim Include_MGlobal As Boolean
        Dim P_MOB As Double
        Dim P_Over As Double
        Dim P_Cont As Double
        Dim M_Global As Double
        Dim Use_total_M As Boolean

        Dim UnitSystem As Integer
        Dim Currency_AutoConvert As Boolean
        Dim Use_Length As Boolean
        Dim Exc_L As Double
        Dim Exc_PER As Double
        Dim Exc_Lsup As Double

        Dim TimeType As Integer
        Dim TimePerStage As Double
        Dim TimeTotal As Double

        Dim CityCST As CityCost
        Dim CountryDes As String
        Dim StateDes As String

        Dim CUR As Currency

        Dim C_WALL As WallCost
        Dim C_TB As TiebackCost
        Dim C_STR As StrutCost
        Dim C_SLB As SlabCost
        Dim C_WALE As WaleCost
        Dim C_EXC As ExcavationCost
        Dim C_WTR As DewaterCost
    End Structure
    ''' <summary>
    ''' Results for one stage, read by the print routines through a stage's Cost_S. The summary
    ''' table builds its material and labor totals from several of these fields and takes the Total
    ''' column directly from C_Total.
    ''' </summary>
    Structure StageCost
        Dim C_Total As Double
        Dim C_TotalPerExcA As Double
        Dim C_TotalBasic As Double
        Dim C_Over As Double
        Dim C_Cont As Double
        Dim C_Mob As Double

        Dim Cwall As Double
        Dim Cwall_MAT As Double
        Dim Cwall_INST As Double
        Dim Cwall_MOB As Double

        Dim Qwall_Conc_V As Double
        Dim Qwall_Lagging_A As Double
        Dim Qwall_Tremie_V As Double
        Dim Qwall_Tremie_Vsoil As Double
        Dim Qwall_Tremie_Vrock As Double
        Dim Qwall_Rebar_W As Double
        Dim Qwall_Lpile As Double
        Dim Qwall_Steel_W As Double
        Dim Qwall_Steel_L As Double
        Dim Qwall_Sheet_L As Double
        Dim Qwall_Sheet_W As Double
        Dim Qwall_Sheet_A As Double

        Dim Cwall_MAT_Conc As Double
        Dim Cwall_MAT_Tremie As Double
        Dim Cwall_MAT_Steel As Double
        Dim Cwall_MAT_Rebar As Double
        Dim Cwall_MAT_Sheet As Double
        Dim Cwall_MAT_Lagging As Double

        Dim Cwall_INST_Conc As Double
        Dim Cwall_INST_Tremie As Double
        Dim Cwall_INST_Trench As Double
        Dim Cwall_INST_Steel As Double
        Dim Cwall_INST_Rebar As Double
        Dim Cwall_INST_TrenchRock As Double
        Dim Cwall_INST_TrenchSoil As Double
        Dim Cwall_INST_Sheet As Double
        Dim Cwall_INST_Lagging As Double

        Dim Ctb As Double
        Dim Ctb_INST As Double
        Dim Ctb_MAT As Double

        Dim Ctb_INST_Soil As Double
        Dim CTB_INST_Rock As Double
        Dim Ctb_MAT_Steel As Double
        Dim Ctb_MAT_Grout As Double
        Dim Ctb_INST_Grout As Double
        Dim Ctb_MAT_Header As Double

        Dim Qtb_Nheader As Double
        Dim Qtb_Wsteel As Double
        Dim Qtb_Lsoil As Double
        Dim Qtb_Lrock As Double
        Dim Qtb_Vgrout As Double
        ''' <summary>
        ''' An array field of a Structure declared without bounds is Nothing until it is ReDim'd, so
        ''' code must size it before indexing it.
        ''' </summary>
        Dim TB_N() As Double

        Dim Cstruts As Double
        Dim Cstr_INST As Double
        Dim Cstr_MAT As Double
        Dim Qstr_W As Double
        Dim Strut_N() As Double

        Dim Cslabs As Double
        Dim Cslab_MAT_Conc As Double
        Dim Cslab_MAT_Rebar As Double
        Dim Cslab_INST As Double
        Dim Cslab_MAT As Double
        Dim Cslab_INST_Rebar As Double
        Dim Cslab_INST_Conc As Double
        Dim Qslab_Vconc As Double
        Dim Qslab_Wrebar As Double

        Dim Cwales As Double
        Dim Cwales_MAT As Double
        ''' <summary>
        ''' There is no As clause here, so under the project's option settings this field is typed
        ''' Object, not Double like its neighbours.
        ''' </summary>
        Dim Cwales_INST
        Dim Qwales_W As Double
        Dim Lwales As Double

        Dim CexcT As Double
        Dim Cexc_SoilT As Double
        Dim Cexc_BackT As Double
        Dim Cexc_BackMT As Double
        Dim Cexc_BackIT As Double
        Dim Cexc_CompT As Double
        Dim Cexc_RockT As Double
        Dim Cexc_ContT As Double
        Dim Cexc_HaulT As Double

        Dim Cexc As Double
        Dim Cexc_Soil As Double
        Dim Cexc_Back As Double
        Dim Cexc_BackM As Double
        Dim Cexc_BackI As Double
        Dim Cexc_Comp As Double
        Dim Cexc_Rock As Double
        Dim Cexc_Cont As Double
        Dim Cexc_Haul As Double

        Dim Vexc_Soil As Double
        Dim Vexc_Back As Double
        Dim Vexc_Comp As Double
        Dim Vexc_Rock As Double
        Dim Vexc_Cont As Double
        Dim Vexc_Haul As Double

        Dim Vexc_SoilT As Double
        Dim Vexc_BackT As Double
        Dim Vexc_CompT As Double
        Dim Vexc_RockT As Double
        Dim Vexc_ContT As Double
        Dim Vexc_HaulT As Double

        Dim Cwtr As Double
        Dim Cwtr_T As Double

        Dim Time_Dewater As Double
        Dim A_Dewater As Double
        Dim WTR_nWells As Double
        Dim WTR_nWellsACT As Double
        Dim WTR_nPumps As Double
        Dim WTR_nPumpsACT As Double
        Dim WTR_Lwells As Double
        Dim Cwtr_Wells_MAT As Double
        Dim Cwtr_Wells_INST As Double
        Dim Cwtr_Pumps_I As Double
        Dim Cwtr_Pumps_IT As Double

    End Structure
    ''' <summary>
    ''' Wall unit prices and multipliers. The SP_, SCP_ and SHP_ arrays start as Nothing and must be
    ''' sized before use.
    ''' </summary>
    Structure WallCost
        Dim SP_Type As Integer
        Dim SP_INST() As Double
        Dim SP_Lagging_I As Double
        Dim SP_Lagging_M As Double
        Dim SP_ST_D As Double

        Dim SCP_Type As Integer
        Dim SCP_INST() As Double
        Dim SCP_ST_D As Double


        Dim SHP_Type As Integer
        Dim SHP_INST() As Double
        Dim SHP_MAT() As Double
        Dim SHP_ST_D As Double

        Dim SW_Trench_SOIL As Double
        Dim SW_Trench_ROCK As Double
        Dim SW_Tremie_MAT As Double
        Dim SW_Tremie_INST As Double
        Dim SW_ST_D As Double
        Dim SW_Over As Double
        Dim SW_M_R As Double

        Dim Use_M_Obstruct As Boolean
        Dim M_Obstruct As Double

        Dim f As Double
        Dim m As Double
        Dim Use_SizeFactors As Boolean

        Dim DoNotAllowLessThan1 As Boolean
    End Structure
    ''' <summary>
    ''' Tieback unit prices. SC, RC and Strand_MAT are arrays that need sizing before they are
    ''' indexed.
    ''' </summary>
    Structure TiebackCost
        Dim S_Type As Integer
        Dim Use_M_Obstruct As Boolean
        Dim M_Obstruct As Double
        Dim SC() As Double

        Dim R_Type As Integer
        Dim RC() As Double

        Dim Use_Header As Boolean
        Dim Header As Double

        Dim UseSizeFactors As Boolean
        Dim f As Double
        Dim m As Double
        Dim ST_D As Double

        Dim Strand_MAT() As Double

        Dim grout_MAT As Double
        Dim grout_INST As Double
        Dim grout_Over As Double

    End Structure
    Structure StrutCost
        Dim Steel_C_36 As Double
        Dim Steel_C_50 As Double
        Dim INST As Double
    End Structure
    Structure WaleCost
        Dim Include As Boolean
        Dim Cost_MAT_36 As Double
        Dim Cost_MAT_50 As Double
        Dim INST As Double
        Dim Use_Assume_Weight As Boolean
        Dim W_User As Double
    End Structure
    Structure SlabCost
        Dim R_MAT As Double
        Dim C_MAT As Double
        Dim Mties As Double
        Dim R_INST As Double
        Dim C_INST As Double
        Dim Mtop As Double
        Dim Conventional As Boolean
        Dim SW_M As Double
    End Structure
    Structure ExcavationCost
        Dim S_L As Double
        Dim R_L As Double
        Dim B_L As Double
        Dim B_M As Double
        Dim H_E As Double
        Dim C_L As Double
        Dim C_M As Double
        Dim Use_Exc_Mult As Boolean
        Dim Exc_Mult As Double
        Dim VOL_EXP As Double
        Dim Use_Mcompact As Boolean
        ''' <summary>
        ''' There is no As clause here, so this field is Object, while the matching flags in the
        ''' other cost structures are Boolean.
        ''' </summary>
        Dim Use_Sizefactors
        Dim f As Double
        Dim m As Double
        Dim ST_D As Double

        Dim ContaminationType As Integer
        Dim D1 As Double
        Dim D2 As Double
        Dim CP As Double

        Dim ContaminationM As Integer
        Dim MC() As Double

    End Structure
    Structure DewaterCost
        Dim Include As Boolean
        Dim Include_Pumps As Boolean
        Dim Include_wells As Boolean
        Dim Wells_INST As Double
        Dim Wells_MAT As Double
        Dim Wells_Nuser As Integer
        Dim Wells_SP As Double
        Dim Wells_User As Boolean
        Dim Wells_ST_D As Double
        Dim Pumps_INST As Double
        Dim Pumps_Nwell As Integer
        Dim Pumps_Nuser As Integer
        Dim Pumps_User As Boolean
    End Structure
    ''' <summary>
    ''' Location cost factors. StateCost and CountryCost nest arrays of these to form a country,
    ''' state and city lookup.
    ''' </summary>
    Structure CityCost
        Dim Type As Integer
        Dim M_Inst As Double
        Dim M_lab As Double
        Dim M_mat As Double
        Dim M_Tot As Double
        Dim Use_Mtot As Boolean

        Dim ZIP1 As String
        Dim ZIP2 As String
        Dim City As String
    End Structure
    Structure StateCost
        Dim Name As String
        Dim Cities() As CityCost
    End Structure
    Structure CountryCost
        Dim Name As String
        Dim States() As StateCost
    End Structure
    ''' <summary>
    ''' Currency record. DES is the label printed in the summary column headers.
    ''' </summary>
    Structure Currency
        Dim DES As String
        Dim Countries() As Integer
        Dim CONV As Double
    End Structure

#End Region

    ''' <summary>
    ''' Draws the cost summary table for one stage. On success it moves MyYo (ByRef) down by the
    ''' height returned from DrawTableP plus 20. The table uses MyFontSize, but the footnote line
    ''' uses a fixed 8 pt Arial font.
    ''' </summary>
    Public Sub DRAW_COST_EstimationP(ByRef target As Printing.PrintPageEventArgs, ByVal MyFontSize As Integer, ByRef ST As Stage, ByRef MyN As Integer, ByRef C As COST, ByRef MyXo As Integer, ByRef MyYo As Integer, ByRef MyI As MODprojectInfo.ProjectInformation)
        Dim MyGraph As Graphics = target.Graphics
        Dim MyPen As New Pen(Color.Black)
        MyPen.Width = 1
        Dim X As Integer
        Dim MyFont As New Font("Arial", 8, FontStyle.Regular)
        Dim _PrintBrush As SolidBrush = New SolidBrush(Color.Black)
        Dim _ColorBrush As SolidBrush = New SolidBrush(Color.Black)
        Dim Text As String
        Dim CNAME As String = DEEP_COST(0).CUR.DES
        ' Column index comes first and row index second. ReDim Preserve can only change the last
        ' dimension, so this layout lets unused rows be trimmed later. The size allows 4 columns
        ' and up to 16 rows.
        Dim MyStr(3, 15) As String

        'CHECK
        Dim Mtxt_L, MTxt_Area, MTXT_vol, MTxt_w As String
        ' Any UnitSystem other than 1 or 2 leaves these labels Nothing. String concatenation then
        ' treats them as empty, so the footnote prints numbers with no units.
        Select Case MyI.UnitSystem
            Case 1
                MTxt_Area = "ft2"
                MTxt_w = "Tons"
                MTxt_L = " FT"
                MTXT_vol = "C.Y."
            Case 2
                MTxt_Area = "m2"
                MTxt_w = "Ton"
                MTxt_L = "m"
                MTXT_vol = "m3"
        End Select

        Dim DgrTitle As String = "1. COST ESTIMATE SUMMARY TABLE"
        MyStr(0, 0) = "Item"
        MyStr(1, 0) = "Material"
        MyStr(2, 0) = "Labor"
        MyStr(3, 0) = "Total"

        ' When the stage has no calculated cost, only a one-line notice is drawn and MyYo is left
        ' unchanged.
        If ST.CostIsCalculated Then
            Dim R As Integer = 1
            MyStr(0, R) = "Description"
            MyStr(1, R) = "Cost (" & C.CUR.DES & ")"
            MyStr(2, R) = "Cost (" & C.CUR.DES & ")"
            MyStr(3, R) = "Cost (" & C.CUR.DES & ")"

            R = 2
            MyStr(0, R) = "Total Project Cost"
            ' Material column: wall, tieback, backfill material, well material, strut and slab
            ' material costs.
            Dim MyCost As Double = ST.Cost_S.Cwall_MAT + ST.Cost_S.Ctb_MAT + ST.Cost_S.Cexc_BackMT + ST.Cost_S.Cwtr_Wells_MAT + ST.Cost_S.Cstr_MAT + ST.Cost_S.Cslab_MAT
            ' Assigning a Double to a String element converts it using the current culture's
            ' number format.
            MyStr(1, R) = Math.Round(MyCost, 1)
            ' Labor column. Backfill material is subtracted from CexcT because it was already
            ' counted in the material column, so it is not counted twice.
            MyCost = ST.Cost_S.Cwall_INST + ST.Cost_S.Ctb_INST + (ST.Cost_S.CexcT - ST.Cost_S.Cexc_BackMT) + ST.Cost_S.Cwtr_Wells_INST + ST.Cost_S.Cwtr_Pumps_IT + ST.Cost_S.Cstr_INST + ST.Cost_S.Cslab_INST
            MyStr(2, R) = Math.Round(MyCost, 1)
            MyStr(3, R) = Math.Round(ST.Cost_S.C_Total, 1)

            R = 3
            MyStr(0, R) = "Basic Project Cost"
            MyStr(1, R) = " - "
            MyStr(2, R) = " - "
            MyStr(3, R) = Math.Round(ST.Cost_S.C_TotalBasic, 1)

            ' Each included markup adds one row after row 3. With all three included R ends at 6,
            ' giving rows 0 to 6; with none it stays at 3.
            If C.Include_MOB Then
                R = R + 1
                MyStr(0, R) = "Mobilization at " & Math.Round(C.P_MOB, 2) & " %"
                MyStr(1, R) = " - "
                MyStr(2, R) = " - "
                MyStr(3, R) = Math.Round(ST.Cost_S.C_Mob, 1)
            End If
            If C.Include_Over Then
                R = R + 1
                MyStr(0, R) = "Profit & Overhead at " & Math.Round(C.P_Over, 2) & " %"
                MyStr(1, R) = " - "
                MyStr(2, R) = " - "
                MyStr(3, R) = Math.Round(ST.Cost_S.C_Over, 1)

            End If
            If C.Include_Cont Then
                R = R + 1
                ' The row label is printed exactly as written here.
                MyStr(0, R) = "Contigency included at " & Math.Round(C.P_Cont, 2) & " %"
                MyStr(1, R) = " - "
                MyStr(2, R) = " - "
                MyStr(3, R) = Math.Round(ST.Cost_S.C_Cont, 1)
            End If

            ' Trims the unused rows. DrawTableP is given GetUpperBound(1) as the last row, so it
            ' draws only the rows that were filled.
            ReDim Preserve MyStr(3, R)
            ' The value returned by DrawTableP is added to MyYo, which places the footnote below
            ' the table.
            MyYo = MyYo + MODgraphs.DrawTableP(target, True, 0, MyStr.GetUpperBound(1), 1, MyXo, MyYo, MyStr, True, DgrTitle, MyFontSize)

            Text = "ESTIMATE FOR " & Math.Round(C.Exc_L, 1) & MTxt_L & " WALL LENGTH & EXCAVATION PERIMETER= " & Math.Round(C.Exc_PER, 1) & MTxt_L

            ' The footnote is drawn 25 below the table, and the cursor is then pulled back by 5,
            ' for a net move of 20 that the caller sees through MyYo.
            MyYo = MyYo + 25
            MyGraph.DrawString(Text, MyFont, _PrintBrush, MyXo, MyYo)
            MyYo = MyYo - 5
        Else
            Text = "STAGE COST NOT ESTIMATED"
            MyGraph.DrawString(Text, MyFont, _PrintBrush, MyXo, MyYo)
        End If
        ' The pen, font and brushes are disposed because they hold GDI+ resources. _ColorBrush and
        ' MyPen are created and disposed without being drawn with.
        MyPen.Dispose()
        MyFont.Dispose()
        _PrintBrush.Dispose()
        _ColorBrush.Dispose()

    End Sub


    ''' <summary>
    ''' Prints the summary table and the four detail tables for one report page. It works on a local
    ''' cursor, so the caller's MyYo is read but never changed.
    ''' </summary>
    Public Sub PrintCostTables(ByRef target As Printing.PrintPageEventArgs, ByRef MyFontSize As Integer, ByRef MyW As Wall, ByRef ST() As Stage, ByRef C As COST, ByRef MyXo As Integer, ByRef MyYo As Integer, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef MyN As Integer, ByVal MyWidth As Integer, ByVal MyHeight As Integer)
        Dim MyYoCost As Integer
        ' Drawing starts 20 above the caller's position.
        MyYoCost = MyYo - 20

        Try
            ' The summary always uses the last stage in ST, found with GetUpperBound, regardless
            ' of MyN. Because MyYoCost is passed ByRef, it comes back below the summary.
            DRAW_COST_EstimationP(target, MyFontSize, ST(ST.GetUpperBound(0)), ST.GetUpperBound(0), C, MyXo, MyYoCost, MyI)
        Catch ex As Exception
        End Try
        Try
            ' Adds a 30-unit gap before each table.
            MyYoCost = MyYoCost + 30
            ' The detail tables use stage MyN's Cost_S. MyN must be a valid index into ST, or this
            ' Try catches the out-of-range error and skips the table.
            Draw_WallCostTableP(target, MyFontSize, MyWidth, MyHeight, MyN, ST(MyN).Cost_S, C, MyW, MyXo, MyYoCost, MyI)
        Catch ex As Exception

        End Try
        Try
            MyYoCost = MyYoCost + 30
            Draw_SupportCostTableP(target, MyFontSize, MyWidth, MyHeight, MyN, ST(MyN).Cost_S, C, MyXo, MyYoCost, MyI)
        Catch ex As Exception

        End Try
        ' This increment sits outside the Try, but it has the same effect as the ones inside.
        MyYoCost = MyYoCost + 30
        Try
            Draw_ExcavationCostTableP(target, MyFontSize, MyWidth, MyHeight, MyN, ST(MyN).Cost_S, C, MyXo, MyYoCost, MyI)
        Catch ex As Exception

        End Try
        MyYoCost = MyYoCost + 30
        Try
            ' Dewatering is the only table that also receives the whole Stage as well as its
            ' Cost_S.
            Draw_DewateringCostTableP(target, MyFontSize, MyWidth, MyHeight, MyN, ST(MyN).Cost_S, ST(MyN), C, MyXo, MyYoCost, MyI)
        Catch ex As Exception

        End Try

    End Sub

End Module
