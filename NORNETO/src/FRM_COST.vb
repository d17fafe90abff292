' Fills a cost-settings form from a cost record. UpdateCostForm first reloads the country/city
' cost table and the currency table from text files under ParentDirectory into PCR and CuRRs,
' fills the country combo and currency list from them, and then calls the per-section routines.
' UpdateCostForm_2 calls only the section routines, so the lists must already be filled.
' Update_City_Cost_Data finds the currency by matching its description against LST_Currencies,
' which is why the list is filled before the sections run. Update_UnitLabels sets unit suffixes
' for the chosen unit system, and picking a country refills the state combo from PCR.
Imports System.Runtime.CompilerServices
Imports NORNETO.MOD_COST

Partial Public Class FRM_COST
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' C is passed ByRef, but every section routine below only reads from it.
    ''' </summary>
    Private Sub UpdateCostForm(ByRef C As MOD_COST.COST)
        Dim I As Integer, U As Integer, NN As Integer, NU As Integer, NUC As Integer
        Dim MyDB_File As String = ParentDirectory
        ' The relative path is appended to ParentDirectory with no separator added, so
        ' ParentDirectory must already end with a backslash.
        MyDB_File = MyDB_File & "TXTdata\DEEP_CityCosts.txt"
        Dim MyCur_File As String = ParentDirectory + "TXTdata\Currencies.txt"

        ' PCR is reloaded before the combo is rebuilt, so the combo items always mirror the table
        ' just read.
        MOD_COST.UpdateCostListFromDB(PCR, MyDB_File)

        ' GetUpperBound(0) is the last index, so the loop is inclusive: 5 countries give NN = 4
        ' and indices 0 to 4. A zero-length array gives -1 and the loop is skipped.
        NN = PCR.GetUpperBound(0)
        CBX_Country.Items.Clear()
        For I = 0 To NN
            ' The item order equals the PCR order, and CBX_Country_SelectedIndexChanged depends on
            ' that because it uses SelectedIndex as a PCR index.
            CBX_Country.Items.Add(PCR(I).Name.ToString)
        Next I
        MOD_COST.UpdateCurrencyListFromDB(CuRRs, MyCur_File)

        NN = CuRRs.GetUpperBound(0)
        LST_Currencies.Items.Clear()
        For I = 0 To NN
            ' The items are the DES strings, and Update_City_Cost_Data selects the record's
            ' currency by comparing C.CUR.DES with these strings.
            LST_Currencies.Items.Add(CuRRs(I).DES)
        Next I

        ' Any exception while reading the currency description is ignored, and the label keeps its
        ' previous text.
        Try
            LAB_CUR.Text = C.CUR.DES
        Catch ex3 As Exception

        End Try

        ' Each section has its own Try. A failure shows the full exception text in a message box,
        ' and the later sections are still filled.
        Try
            Update_City_Cost_Data(C)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Try
            Update_Wall_COST_Data(C)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Try
            Update_TIEBACK_COST_Data(C)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Try
            Update_STRUT_COST_Data(C)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Try
            Update_Slab_Cost_data(C)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Try
            Update_Excavation_Cost(C)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Try
            Update_Dewatering_Cost(C)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Try
            Update_Cost_Options(C)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Runs the same section sequence without reloading the files. It suits cases where PCR, CuRRs
    ''' and the currency list are already current.
    ''' </summary>
    Private Sub UpdateCostForm_2(ByRef C As MOD_COST.COST)
        Try
            Update_City_Cost_Data(C)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Try
            Update_Wall_COST_Data(C)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Try
            Update_TIEBACK_COST_Data(C)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Try
            Update_STRUT_COST_Data(C)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Try
            Update_Slab_Cost_data(C)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Try
            Update_Excavation_Cost(C)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Try
            Update_Dewatering_Cost(C)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Try
            Update_Cost_Options(C)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Layout is suspended on the three location combos while their text is set, then resumed.
    ''' </summary>
    Private Sub Update_City_Cost_Data(ByRef C As MOD_COST.COST)

        Me.CBX_City.SuspendLayout()
        Me.CBX_Country.SuspendLayout()
        Me.CBX_State.SuspendLayout()

        ' Country is set before state and city. A country text that matches an item can select it
        ' and raise CBX_Country_SelectedIndexChanged, which refills the states and resets the
        ' indices. Setting state and city afterwards keeps the record's values.
        Me.CBX_Country.Text = C.CountryDes
        Me.CBX_State.Text = C.StateDes
        Me.CBX_City.Text = C.CityCST.City

        Me.CBX_Country.ResumeLayout()
        Me.CBX_State.ResumeLayout()
        Me.CBX_City.ResumeLayout()

        Try
            ' A ZIP2 of a single space means no second code. ZIP1 "10001" with ZIP2 "10005" shows
            ' "10001 - 10005", while ZIP2 " " shows just "10001". Errors here are ignored.
            If StrComp(C.CityCST.ZIP2, " ") <> 0 Then
                Me.CBX_ZIP.Text = C.CityCST.ZIP1 & " - " & C.CityCST.ZIP2
            Else
                Me.CBX_ZIP.Text = C.CityCST.ZIP1
            End If

        Catch ex As Exception

        End Try

        Me.TXT_M_Inst.Text = C.CityCST.M_Inst
        Me.TXT_M_mat.Text = C.CityCST.M_mat
        Me.TXT_M_tot.Text = C.CityCST.M_Tot
        ' The checkbox shows whether the total multiplier is used instead of the separate
        ' install/material ones.
        Me.CHK_Total.Checked = C.Use_total_M


        ''find currency
        Dim NN As Integer = Me.LST_Currencies.Items.Count
        ' The loop does not stop at a match, so with duplicate descriptions the last one wins.
        ' With no match, the current selection is left as it was.
        For I As Integer = 0 To NN - 1
            Dim Xs As String = CStr(Me.LST_Currencies.Items(I))
            If StrComp(Xs, C.CUR.DES) = 0 Then Me.LST_Currencies.SelectedIndex = I
        Next
        Me.TXT_CurF.Text = C.CUR.CONV

    End Sub
    ''' <summary>
    ''' Only the two listed enum values check a radio button; any other value leaves both as they
    ''' were. In SP_INST, index 0 holds the driven-pile rate and index 1 the drilled-pile rate.
    ''' </summary>
    Private Sub Update_Wall_COST_Data(ByRef C As MOD_COST.COST)

        Select Case C.C_WALL.SP_Type
            Case MOD_COST.PILES_TYPE.BY_DRIVING : Me.RB_DrivePiles.Checked = True
            Case MOD_COST.PILES_TYPE.BY_Excavation : Me.RB_DrillPiles.Checked = True
        End Select
        Me.TXT_DrivePiles.Text = C.C_WALL.SP_INST(0)
        Me.TXT_DrillPiles.Text = C.C_WALL.SP_INST(1)
        Me.TXT_Lagging_INST.Text = C.C_WALL.SP_Lagging_I
        Me.TXT_Lagging_MAT.Text = C.C_WALL.SP_Lagging_M

        Me.TXT_SP_ST_D.Text = C.C_WALL.SP_ST_D

        Select Case C.C_WALL.SHP_Type
            Case MOD_COST.OCCURE_TYPE.BY_INSTALL : Me.RB_SheetDrive.Checked = True
            Case MOD_COST.OCCURE_TYPE.BY_EXCAVATION : Me.RB_SheetExtract.Checked = True
        End Select
        ' In SHP_INST and SHP_MAT, index 0 is the driving value and index 1 the salvage value.
        Me.TXT_Sheet_Drive.Text = C.C_WALL.SHP_INST(0)
        Me.TXT_Sheet_Salvage.Text = C.C_WALL.SHP_INST(1)
        Me.TXT_SHP_Drive_MAT.Text = C.C_WALL.SHP_MAT(0)
        Me.TXT_SHP_Salvage_MAT.Text = C.C_WALL.SHP_MAT(1)
        Me.TXT_Sheet_ST_D.Text = C.C_WALL.SHP_ST_D
        Me.TXT_Tangent.Text = C.C_WALL.SCP_INST(0)
        Me.TXT_Secant.Text = C.C_WALL.SCP_INST(1)
        Me.TXT_Secant_ST_D.Text = C.C_WALL.SCP_ST_D
        Me.TXT_Diaphragm_Tremie_I.Text = C.C_WALL.SW_Tremie_INST
        Me.TXT_Diaphragm_Tremie_M.Text = C.C_WALL.SW_Tremie_MAT
        Me.TXT_DiaphragmInst_Soil.Text = C.C_WALL.SW_Trench_SOIL
        Me.TXT_DiaphragmInst_Rock.Text = C.C_WALL.SW_Trench_ROCK
        Me.TXT_Diaphragm_ST_D.Text = C.C_WALL.SW_ST_D
        Me.TXT_SW_Over.Text = C.C_WALL.SW_Over
        Me.CHK_Wall_Fact_GR1.Checked = C.C_WALL.DoNotAllowLessThan1
        Me.CHK_Use_Wall_sizeFactors.Checked = C.C_WALL.Use_SizeFactors
        Me.TXT_Wall_f.Text = C.C_WALL.f
        Me.TXT_Wall_m.Text = C.C_WALL.m
        Me.TXT_Wall_Mobst.Text = C.C_WALL.M_Obstruct
        Me.CHK_Use_Wall_Mobst.Checked = C.C_WALL.Use_M_Obstruct

    End Sub
    ''' <summary>
    ''' SC and RC are read at indices 0 to 2 as soft, medium and hard, and Strand_MAT at 0 to 3, so
    ''' those arrays must have at least 3 and 4 elements.
    ''' </summary>
    Private Sub Update_TIEBACK_COST_Data(ByRef C As MOD_COST.COST)
        Me.TXT_TB_soft.Text = C.C_TB.SC(0)
        Me.TXT_TB_Med.Text = C.C_TB.SC(1)
        Me.TXT_TB_Hard.Text = C.C_TB.SC(2)
        Me.TXT_TB_Rock_Soft.Text = C.C_TB.RC(0)
        Me.TXT_TB_Rock_Med.Text = C.C_TB.RC(1)
        Me.TXT_TB_Rock_Hard.Text = C.C_TB.RC(2)
        Me.TXT_TB_Header.Text = C.C_TB.Header
        Me.TXT_TB_STR_0.Text = C.C_TB.Strand_MAT(0)
        Me.TXT_TB_STR_1.Text = C.C_TB.Strand_MAT(1)
        Me.TXT_TB_STR_2.Text = C.C_TB.Strand_MAT(2)
        Me.TXT_TB_STR_3.Text = C.C_TB.Strand_MAT(3)
        Me.TXT_Grout_INST.Text = C.C_TB.grout_INST
        Me.TXT_Grout_MAT.Text = C.C_TB.grout_MAT
        Me.CHK_TB_SizeFactors.Checked = C.C_TB.UseSizeFactors
        Me.TXT_TB_fOD.Text = C.C_TB.f
        Me.TXT_TB_mOD.Text = C.C_TB.m
        Me.CHK_M_tb_obstruct.Checked = C.C_TB.Use_M_Obstruct
        Me.TXT_TB_ST_D.Text = C.C_TB.ST_D
        ' Soil and rock hardness are chosen independently; a value outside SOFT/MEDIUM/HARD leaves
        ' that radio group unchanged.
        Select Case C.C_TB.S_Type
            Case MOD_COST.GEO_TYPE_EX.SOFT : Me.RB_TB_Soil_Soft.Checked = True
            Case MOD_COST.GEO_TYPE_EX.MEDIUM : Me.RB_TB_Soil_Med.Checked = True
            Case MOD_COST.GEO_TYPE_EX.HARD : Me.RB_TB_Soil_Hard.Checked = True
        End Select
        Select Case C.C_TB.R_Type
            Case MOD_COST.GEO_TYPE_EX.SOFT : Me.RB_TB_Rock_Soft.Checked = True
            Case MOD_COST.GEO_TYPE_EX.MEDIUM : Me.RB_TB_Rock_Med.Checked = True
            Case MOD_COST.GEO_TYPE_EX.HARD : Me.RB_TB_Rock_Hard.Checked = True
        End Select


    End Sub
    Private Sub Update_STRUT_COST_Data(ByRef C As MOD_COST.COST)
        Me.TXT_Strut_Install.Text = C.C_STR.INST
        Me.TXT_Strut_Steel_36.Text = C.C_STR.Steel_C_36
        Me.TXT_Strut_Steel_50.Text = C.C_STR.Steel_C_50
        ' TXT_Well_INST is also written by Update_Dewatering_Cost. That routine runs later in both
        ' callers, so the box ends up showing C.C_WTR.Wells_INST.
        Me.TXT_Well_INST.Text = C.C_WALE.INST
        Me.CHK_UseWales.Checked = C.C_WALE.Include
        Me.TXT_Wale_W.Text = C.C_WALE.W_User
        Me.TXT_Wale_INST.Text = C.C_WALE.INST

    End Sub
    Private Sub Update_Slab_Cost_data(ByRef C As MOD_COST.COST)
        Me.TXT_Slab_R_Install.Text = C.C_SLB.R_INST
        Me.TXT_Slab_R_Mat.Text = C.C_SLB.R_MAT
        Me.TXT_Concrete_MAT.Text = C.C_SLB.C_MAT
        Me.TXT_Concrete_INST.Text = C.C_SLB.C_INST
        ' Conventional = False selects top-down construction, and True selects conventional.
        Select Case C.C_SLB.Conventional
            Case False : Me.RB_Slab_TopDown.Checked = True
            Case True : Me.RB_Slab_Conventional.Checked = True

        End Select
        Me.TXT_Slab_R_Mties.Text = C.C_SLB.Mties
        Me.TXT_TopDownMult.Text = C.C_SLB.Mtop
        ' The diaphragm-wall multiplier comes from the wall record, although it is shown with the
        ' slab fields.
        Me.TXT_Diaphragm_R_M.Text = C.C_WALL.SW_M_R
    End Sub
    Private Sub Update_Excavation_Cost(ByRef C As MOD_COST.COST)
        Me.TXT_Exc_Soil_Equip.Text = C.C_EXC.S_L
        Me.TXT_Exc_Rock_Equip.Text = C.C_EXC.R_L
        Me.TXT_Back_LAB.Text = C.C_EXC.B_L
        Me.TXT_Back_MAT.Text = C.C_EXC.B_M
        Me.TXT_Haul_Equip.Text = C.C_EXC.H_E
        Me.TXT_Compaction.Text = C.C_EXC.C_L
        Me.TXT_Exc_ST_D.Text = C.C_EXC.ST_D
        Me.CHK_UseExcMult.Checked = C.C_EXC.Use_Exc_Mult
        Me.TXT_Exc_Mult.Text = C.C_EXC.Exc_Mult
        Me.TXT_Exc_ST_D.Text = C.C_EXC.ST_D
        Me.TXT_Exc_f.Text = C.C_EXC.f
        Me.TXT_Exc_m.Text = C.C_EXC.m
        ' CBool converts Use_Sizefactors, so any nonzero numeric value checks the box.
        Me.CHK_Exc_UseCostFactors.Checked = CBool(C.C_EXC.Use_Sizefactors)
        Me.TXT_Contaminate_D1.Text = C.C_EXC.D1
        Me.TXT_Contaminate_D2.Text = C.C_EXC.D2
        Me.TXT_Contaminate_PerCent.Text = C.C_EXC.CP

        ' MC holds the contamination multipliers at indices 0 to 2 for low, medium and high.
        Me.TXT_ContaminateLow.Text = C.C_EXC.MC(0)
        Me.TXT_ContaminateMed.Text = C.C_EXC.MC(1)
        Me.TXT_ContaminateHigh.Text = C.C_EXC.MC(2)
        ' ContaminationM values 0 to 2 pick the matching level radio; other values leave the group
        ' unchanged.
        Select Case C.C_EXC.ContaminationM
            Case 0 : Me.RB_Cont_0.Checked = True
            Case 1 : Me.RB_Cont_1.Checked = True
            Case 2 : Me.RB_Cont_2.Checked = True
        End Select
        ' ContaminationType picks the mode: 0 none, 1 all soil, 2 between depths D1 and D2, 3 a
        ' percentage CP. Values outside 0 to 3 check nothing.
        Select Case C.C_EXC.ContaminationType
            Case 0 : Me.RB_Contaminate_No.Checked = True
            Case 1 : Me.RB_ContaminateALL.Checked = True
            Case 2 : Me.RB_Contaminate_FromTo.Checked = True
            Case 3 : Me.RB_Contaminate_PerCent.Checked = True

        End Select

        Me.TXT_Exc_ST_D.Text = C.C_EXC.ST_D
        Me.TXT_EXC_Expand.Text = C.C_EXC.VOL_EXP
        Me.CHK_UseCompaction.Checked = C.C_EXC.Use_Mcompact
        ' Excavation length and supported length are read from the top-level record, not from
        ' C_EXC.
        Me.TXT_Exc_Length.Text = C.Exc_L
        Me.TXT_EXC_SupL.Text = C.Exc_Lsup

    End Sub
    Private Sub Update_Dewatering_Cost(ByRef C As MOD_COST.COST)
        Me.TXT_Well_INST.Text = C.C_WTR.Wells_INST
        Me.TXT_Well_MAT.Text = C.C_WTR.Wells_MAT
        Me.TXT_Pump_INST.Text = C.C_WTR.Pumps_INST
        Me.TXT_Wells_ST_D.Text = C.C_WTR.Wells_ST_D
        Me.CHK_Include_Pumps.Checked = C.C_WTR.Include_Pumps
        Me.CHK_Dewater_Wells.Checked = C.C_WTR.Include_wells
        ' Include chooses the yes/no dewatering radio, and Pumps_User and Wells_User choose
        ' between automatic and user-entered counts.
        Select Case C.C_WTR.Include
            Case False : Me.RB_Dewatering_No.Checked = True
            Case True : Me.RB_Dewatering_Yes.Checked = True

        End Select
        Select Case C.C_WTR.Pumps_User
            Case False : Me.RB_Pump_Nauto.Checked = True
            Case True : Me.RB_Pump_N_User.Checked = True

        End Select
        ' Both pump counts are filled whichever radio is checked, so switching modes shows the
        ' stored value.
        Me.TXT_Pumps_N.Text = C.C_WTR.Pumps_Nuser
        Me.TXT_Pumps_Nwell.Text = C.C_WTR.Pumps_Nwell
        Select Case C.C_WTR.Wells_User
            Case False : Me.RB_Wells_Auto.Checked = True
            Case True : Me.RB_Wells_User.Checked = True
        End Select
        Me.TXT_Well_SP.Text = C.C_WTR.Wells_SP
        Me.TXT_Well_N.Text = C.C_WTR.Wells_Nuser

    End Sub
    Private Sub Update_Cost_Options(ByRef C As MOD_COST.COST)
        Me.CHK_Mobilization.Checked = C.Include_MOB
        Me.CHK_Overhead.Checked = C.Include_Over
        Me.CHK_GlobalCostMult.Checked = C.Include_MGlobal
        Me.CHK_Contigency.Checked = C.Include_Cont
        Me.CHK_ReportForLength.Checked = C.Use_Length
        Me.CHK_UseHeader.Checked = C.C_TB.Use_Header
        ' TimeType 2 and any other value outside 0 and 1 leave both time radios unchanged.
        Select Case C.TimeType
            Case 0 : Me.RB_Time_0.Checked = True
            Case 1 : Me.RB_Time_1.Checked = True
            Case 2

        End Select
        Me.TXT_Mob.Text = C.P_MOB
        Me.TXT_Overhead.Text = C.P_Over
        Me.TXT_Contigency.Text = C.P_Cont
        Me.TXT_GlobalCostMult.Text = C.M_Global
        Me.TXT_Exc_PER.Text = C.Exc_PER

    End Sub
    ''' <summary>
    ''' MyU = 1 sets feet, pounds and cubic yards, and MyU = 2 sets metres, kilograms and cubic
    ''' metres. Any other value leaves every suffix Nothing, which blanks the labels. LAB_LL7 and
    ''' LAB_LL8 are written only for MyU = 2, so case 1 keeps whatever text they hold.
    ''' </summary>
    Private Sub Update_UnitLabels(ByVal MyU As Integer)
        Dim MyUL_V As String = Nothing
        Dim MyUL_L As String = Nothing
        Dim MyUL_Lbig As String = Nothing
        Dim MyUL_W As String = Nothing
        Dim MyUL_T As String = Nothing
        Dim MyUL_Dx As String = Nothing
        Dim MyUL_WLF As String = Nothing
        Dim MyUL_A As String = Nothing

        Select Case MyU
            Case 1
                MyUL_Lbig = "ft" : MyUL_L = "/ft" : MyUL_V = "/CY"
                MyUL_W = "/lb" : MyUL_WLF = "lb/ft" : MyUL_T = "/Ton"

                MyUL_Dx = "in" : MyUL_A = "/s.f."
                Me.GRB_DRILL_ROCK.Text = "Drilling Cost in Rock (/ft)"
                Me.GRB_DRILL_SOIL.Text = "Drilling Cost in Soil (/ft)"
                Me.LAB_Vcf1.Text = "(/c.f)"
            Case 2
                MyUL_Lbig = "m" : MyUL_L = "/m" : MyUL_V = "/m3"
                MyUL_W = "/kg" : MyUL_WLF = "kg/m" : MyUL_T = "/Ton"

                MyUL_Dx = "cm" : MyUL_A = "/m2"
                Me.GRB_DRILL_ROCK.Text = "Drilling Cost in Rock (/m)"
                Me.GRB_DRILL_SOIL.Text = "Drilling Cost in Soil (/m)"
                Me.LAB_Vcf1.Text = "(/m3)"
                Me.LAB_LL7.Text = "m of excavation perimeter"
                Me.LAB_LL8.Text = "m for bracing"
        End Select

        ' Each group of labels gets the same suffix, so adding a label of a given kind only needs
        ' it added to that group.
        Me.LAB_A1.Text = MyUL_A
        Me.LAB_A2.Text = MyUL_A

        Me.LAB_DX1.Text = MyUL_Dx
        Me.LAB_DX2.Text = MyUL_Dx
        Me.LAB_DX3.Text = MyUL_Dx

        Me.LAB_L1.Text = MyUL_L
        Me.LAB_L2.Text = MyUL_L
        Me.LAB_L3.Text = MyUL_L
        Me.LAB_L4.Text = MyUL_L
        Me.LAB_L9.Text = MyUL_L
        Me.LAB_L10.Text = MyUL_L

        Me.LAB_LL1.Text = MyUL_Lbig
        Me.LAB_LL2.Text = MyUL_Lbig
        Me.LAB_LL3.Text = MyUL_Lbig
        Me.LAB_LL4.Text = MyUL_Lbig
        Me.LAB_LL5.Text = MyUL_Lbig
        Me.LAB_LL6.Text = MyUL_Lbig

        Me.LAB_T1.Text = MyUL_T
        Me.LAB_T2.Text = MyUL_T
        Me.LAB_T3.Text = MyUL_T
        Me.LAB_T4.Text = MyUL_T
        Me.LAB_T5.Text = MyUL_T
        Me.LAB_T6.Text = MyUL_T
        Me.LAB_T7.Text = MyUL_T
        Me.LAB_T8.Text = MyUL_T
        Me.LAB_T9.Text = MyUL_T
        Me.LAB_T10.Text = MyUL_T


        Me.LAB_V1.Text = MyUL_V
        Me.LAB_V2.Text = MyUL_V
        Me.LAB_V3.Text = MyUL_V
        Me.LAB_V4.Text = MyUL_V
        Me.LAB_V5.Text = MyUL_V
        Me.LAB_V6.Text = MyUL_V
        Me.LAB_V7.Text = MyUL_V
        Me.LAB_V8.Text = MyUL_V
        Me.LAB_V9.Text = MyUL_V
        Me.LAB_V10.Text = MyUL_V
        Me.LAB_V11.Text = MyUL_V


        Me.LAB_W1.Text = MyUL_W
        Me.LAB_W2.Text = MyUL_W
        Me.LAB_W3.Text = MyUL_W
        Me.LAB_W4.Text = MyUL_W

        Me.LAB_WLF.Text = MyUL_WLF


    End Sub


    ''' <summary>
    ''' Refills the state combo for the chosen country and records the index in nCountry.
    ''' </summary>
    Private Sub CBX_Country_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBX_Country.SelectedIndexChanged


        Dim I As Integer
        Dim NJ As Integer
        Dim NN As Integer
        NN = Me.CBX_Country.SelectedIndex

        Try
            If NN >= 0 Then
                ' SelectedIndex is -1 when nothing is chosen. The If skips that case, so nCountry
                ' always holds a valid PCR index.
                nCountry = NN

                NJ = PCR(NN).States.GetUpperBound(0)
                Me.CBX_State.Items.Clear()
                For I = 0 To NJ

                    Me.CBX_State.Items.Add(PCR(NN).States(I).Name)
                Next I
                ' Both combos are reset to their first entry. If either list is empty, setting
                ' index 0 throws, and the Catch ignores it.
                Me.CBX_State.SelectedIndex = 0
                Me.CBX_City.SelectedIndex = 0


            End If
        Catch ex As Exception

        End Try


    End Sub
End Class
