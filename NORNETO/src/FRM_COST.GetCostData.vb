' Handles the cost dialog's events and copies its controls into a COST record. Picking a state
' fills parallel city and ZIP lists from PCR. Picking a city or ZIP stores its position in nCity
' and shows that city's multipliers. A state must be chosen before a city or ZIP, because both
' handlers index PCR with nState. Choosing a currency can convert the working record Ctemp and
' redraw the form. Get_Cost_Data runs the section readers in a fixed order, and OK or Cancel
' records the outcome in GetVals. Late binding stays on so the validators can read sender.Text
' without a cast.
Option Strict Off
Imports System.ComponentModel

Partial Public Class FRM_COST
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the city and ZIP lists in the same loop, so the same index in CBX_City and CBX_ZIP
    ''' names the same city. The ZIP handler relies on this. nCountry must already point at the
    ''' right PCR entry.
    ''' </summary>
    Private Sub CBX_State_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CBX_State.SelectedIndexChanged
        Dim i, NC As Integer
        Dim S As String
        i = CBX_State.SelectedIndex
        ' SelectedIndex is -1 when nothing is selected, for example after the list has been
        ' cleared.
        If i < 0 Then Exit Sub

        nState = i
        ' GetUpperBound returns the last index, not the count, so the loop below runs 0 To NC
        ' inclusive: three cities give NC = 2.
        NC = PCR(nCountry).States(nState).Cities.GetUpperBound(0)
        CBX_City.Items.Clear()
        CBX_ZIP.Items.Clear()

        For i = 0 To NC
            CBX_City.Items.Add(PCR(nCountry).States(nState).Cities(i).City)
            S = PCR(nCountry).States(nState).Cities(i).ZIP1
            ' Each ZIP entry is ZIP1 and ZIP2 joined by " - ", so ZIP1 "A" and ZIP2 "B" appear as
            ' "A - B".
            S = S & " - " & PCR(nCountry).States(nState).Cities(i).ZIP2
            CBX_ZIP.Items.Add(S)
        Next

    End Sub

    ''' <summary>
    ''' Stores the chosen position in nCity and shows that city's material, installation and total
    ''' multipliers. The ZIP box text is then set to that city's range.
    ''' </summary>
    Private Sub CBX_City_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CBX_City.SelectedIndexChanged
        Dim i As Integer
        i = CBX_City.SelectedIndex
        Dim S As String

        If i < 0 Then Exit Sub

        nCity = i

        TXT_M_mat.Text = CStr(PCR(nCountry).States(nState).Cities(nCity).M_mat)
        TXT_M_Inst.Text = CStr(PCR(nCountry).States(nState).Cities(nCity).M_Inst)
        TXT_M_tot.Text = CStr(PCR(nCountry).States(nState).Cities(nCity).M_Tot)

        S = PCR(nCountry).States(nState).Cities(nCity).ZIP1
        S = S & " - " & PCR(nCountry).States(nState).Cities(nCity).ZIP2
        CBX_ZIP.Text = S

    End Sub

    ''' <summary>
    ''' Uses the ZIP index directly as the city index. This is correct only because both lists were
    ''' filled in the same order by the state handler.
    ''' </summary>
    Private Sub CBX_ZIP_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CBX_ZIP.SelectedIndexChanged
        Dim i As Integer
        i = CBX_ZIP.SelectedIndex
        Dim S As String

        If i < 0 Then Exit Sub

        nCity = i

        TXT_M_mat.Text = CStr(PCR(nCountry).States(nState).Cities(nCity).M_mat)
        TXT_M_Inst.Text = CStr(PCR(nCountry).States(nState).Cities(nCity).M_Inst)
        TXT_M_tot.Text = CStr(PCR(nCountry).States(nState).Cities(nCity).M_Tot)

        S = PCR(nCountry).States(nState).Cities(nCity).City

        ' Keeps the city box in step with the chosen ZIP range.
        CBX_City.Text = S

    End Sub

    ''' <summary>
    ''' The factor and label are always refreshed. Conversion happens only when auto-conversion is
    ''' checked and the chosen currency differs from Ctemp's current one.
    ''' </summary>
    Private Sub LST_Currencies_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LST_Currencies.SelectedIndexChanged
        Dim i, n As Integer
        n = LST_Currencies.SelectedIndex
        If n < 0 Then Exit Sub

        ' The counter is raised before the check below. That check therefore stops here only if
        ' the counter is still under 1 after the increment, which means it was below zero
        ' beforehand.
        nChangeCur += 1
        TXT_CurF.Text = CStr(CuRRs(n).CONV)
        LAB_CUR.Text = CuRRs(n).DES

        If nChangeCur < 1 Then Exit Sub
        If Not CHK_Currency_Auto.Checked Then Exit Sub
        ' A zero from StrComp means the descriptions match, so Ctemp is already in this currency
        ' and is left unconverted.
        If StrComp(CuRRs(n).DES, Ctemp.CUR.DES) = 0 Then Exit Sub
        ' Converts Ctemp from its current currency to the chosen one, then redraws the form from
        ' the converted record.
        Convert_Cost_Data_Currency(Ctemp.CUR, CuRRs(n), Ctemp, True)
        Call UpdateCostForm_2(Ctemp)

    End Sub

    ''' <summary>
    ''' Hides rather than disposes the form, so the caller can still read the controls after GetVals
    ''' and DialogResult are set.
    ''' </summary>
    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles BTNOk.Click
        GetVals = True 'getting values
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Cancel clears GetVals, which tells the caller to discard the form's values.
    ''' </summary>
    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles BTNCancel.Click
        GetVals = False ' cancel
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Each section reader has its own Try, so a bad entry such as "abc" in a wall box shows the
    ''' exception text and stops only that section. Fields filled before the failure stay set, and
    ''' the later sections still run. C is ByRef, so every assignment lands in the caller's record.
    ''' </summary>
    Private Sub Get_Cost_Data(ByRef C As COST)
        Dim f As Double
        Try
            Get_City_Cost_Data(C)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Try
            Get_Wall_COST_Data(C)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Try
            Get_TIEBACK_COST_Data(C)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Try
            Get_STRUT_COST_Data(C)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Try
            Get_Slab_Cost_data(C)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Try
            Get_Excavation_Cost(C)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Try
            Get_Dewatering_Cost(C)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Try
            Get_Cost_Options(C)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        ' With auto-currency on and a changed factor, TEAM is scaled by the ratio. For example,
        ' C.CUR.CONV = 2 and CUR_F0 = 0.5 give f = 4, which is passed to MODIFY_UNITS_TEAM.
        If CHK_Currency_Auto.Checked Then
            If Not C.CUR.CONV = CUR_F0 Then
                f = C.CUR.CONV / CUR_F0
                Call MODIFY_UNITS_TEAM(1, TEAM, False, True, f)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Text fields fall back to a single space if reading fails. The numeric fields below have no
    ''' such guard, so a failure there goes up to Get_Cost_Data.
    ''' </summary>
    Private Sub Get_City_Cost_Data(ByRef C As COST)
        Dim i As Integer

        Try
            C.CityCST.City = CBX_City.Text
        Catch ex As Exception
            C.CityCST.City = " "
        End Try
        Try
            C.StateDes = CBX_State.Text
        Catch ex As Exception
            C.StateDes = " "
        End Try
        Try
            C.CountryDes = CBX_Country.Text
        Catch ex As Exception
            C.CountryDes = " "
        End Try
        Try
            ' The whole combined "ZIP1 - ZIP2" text from the combo box goes into ZIP1, and ZIP2 is
            ' set to a single space.
            C.CityCST.ZIP1 = CBX_ZIP.Text
            C.CityCST.ZIP2 = " "
        Catch ex As Exception
            C.CityCST.ZIP1 = " "
            C.CityCST.ZIP2 = " "
        End Try
        ' CDbl throws on non-numeric text, which leaves the currency fields below unchanged for
        ' this call.
        C.CityCST.M_Inst = CDbl(TXT_M_Inst.Text)
        C.CityCST.M_mat = CDbl(TXT_M_mat.Text)
        C.CityCST.M_Tot = CDbl(TXT_M_tot.Text)
        C.Use_total_M = CHK_Total.Checked
        ' With no currency selected, the index is -1 and Items.Item throws; Get_Cost_Data catches
        ' this.
        i = LST_Currencies.SelectedIndex
        C.CUR.DES = CStr(LST_Currencies.Items.Item(i))
        C.CUR.CONV = CDbl(TXT_CurF.Text)
    End Sub

    ''' <summary>
    ''' If neither radio button of a pair is checked, the type code keeps its earlier value. Index 0
    ''' and 1 of SP_INST and SHP_INST match the type codes set by the radio buttons just before
    ''' them.
    ''' </summary>
    Private Sub Get_Wall_COST_Data(ByRef C As COST)

        If RB_DrivePiles.Checked Then C.C_WALL.SP_Type = 0
        If RB_DrillPiles.Checked Then C.C_WALL.SP_Type = 1

        C.C_WALL.SP_INST(0) = CDbl(TXT_DrivePiles.Text)
        C.C_WALL.SP_INST(1) = CDbl(TXT_DrillPiles.Text)
        C.C_WALL.SP_Lagging_I = CDbl(TXT_Lagging_INST.Text)
        C.C_WALL.SP_Lagging_M = CDbl(TXT_Lagging_MAT.Text)
        C.C_WALL.SP_ST_D = CDbl(TXT_SP_ST_D.Text)

        If RB_SheetDrive.Checked Then C.C_WALL.SHP_Type = 0
        If RB_SheetExtract.Checked Then C.C_WALL.SHP_Type = 1
        C.C_WALL.SHP_INST(0) = CDbl(TXT_Sheet_Drive.Text)
        C.C_WALL.SHP_INST(1) = CDbl(TXT_Sheet_Salvage.Text)
        C.C_WALL.SHP_MAT(0) = CDbl(TXT_SHP_Drive_MAT.Text)
        C.C_WALL.SHP_MAT(1) = CDbl(TXT_SHP_Salvage_MAT.Text)
        C.C_WALL.SHP_ST_D = CDbl(TXT_Sheet_ST_D.Text)

        C.C_WALL.SCP_INST(0) = CDbl(TXT_Tangent.Text)
        C.C_WALL.SCP_INST(1) = CDbl(TXT_Secant.Text)
        C.C_WALL.SCP_ST_D = CDbl(TXT_Secant_ST_D.Text)

        C.C_WALL.SW_Tremie_INST = CDbl(TXT_Diaphragm_Tremie_I.Text)
        C.C_WALL.SW_Tremie_MAT = CDbl(TXT_Diaphragm_Tremie_M.Text)
        C.C_WALL.SW_Trench_SOIL = CDbl(TXT_DiaphragmInst_Soil.Text)
        C.C_WALL.SW_Trench_ROCK = CDbl(TXT_DiaphragmInst_Rock.Text)
        C.C_WALL.SW_Over = CDbl(TXT_SW_Over.Text)

        C.C_WALL.DoNotAllowLessThan1 = CHK_Wall_Fact_GR1.Checked
        C.C_WALL.Use_SizeFactors = CHK_Use_Wall_sizeFactors.Checked
        C.C_WALL.f = CDbl(TXT_Wall_f.Text)
        C.C_WALL.m = CDbl(TXT_Wall_m.Text)

        C.C_WALL.M_Obstruct = CDbl(TXT_Wall_Mobst.Text)
        C.C_WALL.Use_M_Obstruct = CHK_Use_Wall_Mobst.Checked
    End Sub

    ''' <summary>
    ''' SC and RC are indexed 0 to 2 in the same order as the S_Type and R_Type codes set from the
    ''' radio groups at the end.
    ''' </summary>
    Private Sub Get_TIEBACK_COST_Data(ByRef C As COST)
        C.C_TB.SC(0) = CDbl(TXT_TB_soft.Text)
        C.C_TB.SC(1) = CDbl(TXT_TB_Med.Text)
        C.C_TB.SC(2) = CDbl(TXT_TB_Hard.Text)
        C.C_TB.RC(0) = CDbl(TXT_TB_Rock_Soft.Text)
        C.C_TB.RC(1) = CDbl(TXT_TB_Rock_Med.Text)
        C.C_TB.RC(2) = CDbl(TXT_TB_Rock_Hard.Text)
        C.C_TB.Header = CDbl(TXT_TB_Header.Text)

        C.C_TB.Strand_MAT(0) = CDbl(TXT_TB_STR_0.Text)
        C.C_TB.Strand_MAT(1) = CDbl(TXT_TB_STR_1.Text)
        C.C_TB.Strand_MAT(2) = CDbl(TXT_TB_STR_2.Text)
        C.C_TB.Strand_MAT(3) = CDbl(TXT_TB_STR_3.Text)

        C.C_TB.grout_INST = CDbl(TXT_Grout_INST.Text)
        C.C_TB.grout_MAT = CDbl(TXT_Grout_MAT.Text)

        C.C_TB.Use_Header = CHK_UseHeader.Checked
        C.C_TB.UseSizeFactors = CHK_TB_SizeFactors.Checked
        C.C_TB.f = CDbl(TXT_TB_fOD.Text)
        C.C_TB.m = CDbl(TXT_TB_mOD.Text)
        C.C_TB.Use_M_Obstruct = CHK_M_tb_obstruct.Checked
        C.C_TB.ST_D = CDbl(TXT_TB_ST_D.Text)
        If RB_TB_Soil_Soft.Checked Then C.C_TB.S_Type = 0
        If RB_TB_Soil_Med.Checked Then C.C_TB.S_Type = 1
        If RB_TB_Soil_Hard.Checked Then C.C_TB.S_Type = 2
        If RB_TB_Rock_Soft.Checked Then C.C_TB.R_Type = 0
        If RB_TB_Rock_Med.Checked Then C.C_TB.R_Type = 1
        If RB_TB_Rock_Hard.Checked Then C.C_TB.R_Type = 2
    End Sub
    ''' <summary>
    ''' The wale material costs are copied from the strut steel prices, so wales take their material
    ''' cost from the strut boxes.
    ''' </summary>
    Private Sub Get_STRUT_COST_Data(ByRef C As COST)
        C.C_STR.INST = CDbl(TXT_Strut_Install.Text)
        C.C_STR.Steel_C_36 = CDbl(TXT_Strut_Steel_36.Text)
        C.C_STR.Steel_C_50 = CDbl(TXT_Strut_Steel_50.Text)

        C.C_WALE.Cost_MAT_36 = C.C_STR.Steel_C_36
        C.C_WALE.Cost_MAT_50 = C.C_STR.Steel_C_50

        C.C_WALE.INST = CDbl(TXT_Wale_INST.Text)
        C.C_WALE.Include = CHK_UseWales.Checked
        C.C_WALE.W_User = CDbl(TXT_Wale_W.Text)
    End Sub

    Private Sub Get_Slab_Cost_data(ByRef C As COST)
        C.C_SLB.R_INST = CDbl(TXT_Slab_R_Install.Text)
        C.C_SLB.R_MAT = CDbl(TXT_Slab_R_Mat.Text)
        C.C_SLB.C_MAT = CDbl(TXT_Concrete_MAT.Text)
        C.C_SLB.C_INST = CDbl(TXT_Concrete_INST.Text)
        C.C_SLB.Conventional = RB_Slab_Conventional.Checked
        C.C_SLB.Mties = CDbl(TXT_Slab_R_Mties.Text)
        C.C_SLB.Mtop = CDbl(TXT_TopDownMult.Text)
        ' A wall field is written from the slab section. It is set after Get_Wall_COST_Data has
        ' run, and only if the slab reads before it succeed.
        C.C_WALL.SW_M_R = CDbl(TXT_Diaphragm_R_M.Text)

    End Sub


    Private Sub Get_Excavation_Cost(ByRef C As COST)
        C.C_EXC.S_L = CDbl(TXT_Exc_Soil_Equip.Text)
        C.C_EXC.R_L = CDbl(TXT_Exc_Rock_Equip.Text)
        C.C_EXC.B_L = CDbl(TXT_Back_LAB.Text)
        C.C_EXC.B_M = CDbl(TXT_Back_MAT.Text)
        C.C_EXC.H_E = CDbl(TXT_Haul_Equip.Text)
        C.C_EXC.C_L = CDbl(TXT_Compaction.Text)
        C.C_EXC.ST_D = CDbl(TXT_Exc_ST_D.Text)
        C.C_EXC.Use_Exc_Mult = CHK_UseExcMult.Checked
        C.C_EXC.Exc_Mult = CDbl(TXT_Exc_Mult.Text)
        C.C_EXC.ST_D = CDbl(TXT_Exc_ST_D.Text)

        C.C_EXC.f = CDbl(TXT_Exc_f.Text)
        C.C_EXC.m = CDbl(TXT_Exc_m.Text)
        C.C_EXC.Use_Sizefactors = CHK_Exc_UseCostFactors.Checked

        ' Sets ContaminationType from the first radio group. The second group below overwrites it
        ' whenever one of its buttons is checked.
        If RB_Cont_0.Checked Then C.C_EXC.ContaminationType = 0
        If RB_Cont_1.Checked Then C.C_EXC.ContaminationType = 1
        If RB_Cont_2.Checked Then C.C_EXC.ContaminationType = 2

        C.C_EXC.D1 = CDbl(TXT_Contaminate_D1.Text)
        C.C_EXC.D2 = CDbl(TXT_Contaminate_D2.Text)
        C.C_EXC.CP = CDbl(TXT_Contaminate_PerCent.Text)

        C.C_EXC.MC(0) = CDbl(TXT_ContaminateLow.Text)
        C.C_EXC.MC(1) = CDbl(TXT_ContaminateMed.Text)
        C.C_EXC.MC(2) = CDbl(TXT_ContaminateHigh.Text)
        If RB_Cont_0.Checked Then C.C_EXC.ContaminationM = 0
        If RB_Cont_1.Checked Then C.C_EXC.ContaminationM = 1
        If RB_Cont_2.Checked Then C.C_EXC.ContaminationM = 2

        ' These codes override the earlier ones. For example, RB_Cont_2 with
        ' RB_Contaminate_PerCent checked gives ContaminationType 3 and ContaminationM 2.
        If RB_Contaminate_No.Checked Then C.C_EXC.ContaminationType = 0
        If RB_ContaminateALL.Checked Then C.C_EXC.ContaminationType = 1
        If RB_Contaminate_FromTo.Checked Then C.C_EXC.ContaminationType = 2
        If RB_Contaminate_PerCent.Checked Then C.C_EXC.ContaminationType = 3

        C.C_EXC.ST_D = CDbl(TXT_Exc_ST_D.Text)

        C.C_EXC.VOL_EXP = CDbl(TXT_EXC_Expand.Text)
        ' The excavation length values are stored on C itself, not on C_EXC.
        C.Exc_L = CDbl(TXT_Exc_Length.Text)
        C.Exc_Lsup = CDbl(TXT_EXC_SupL.Text)
        C.C_EXC.Use_Mcompact = CHK_UseCompaction.Checked

    End Sub


    ''' <summary>
    ''' The Yes and No buttons set Include. If neither is checked, Include keeps its earlier value.
    ''' </summary>
    Private Sub Get_Dewatering_Cost(ByRef C As COST)
        C.C_WTR.Wells_INST = CDbl(TXT_Well_INST.Text)
        C.C_WTR.Wells_MAT = CDbl(TXT_Well_MAT.Text)
        C.C_WTR.Pumps_INST = CDbl(TXT_Pump_INST.Text)
        C.C_WTR.Wells_ST_D = CDbl(TXT_Wells_ST_D.Text)
        C.C_WTR.Include_Pumps = CHK_Include_Pumps.Checked
        C.C_WTR.Include_wells = CHK_Dewater_Wells.Checked

        If RB_Dewatering_Yes.Checked Then C.C_WTR.Include = True
        If RB_Dewatering_No.Checked Then C.C_WTR.Include = False

        If RB_Pump_N_User.Checked Then C.C_WTR.Pumps_User = True
        If RB_Pump_Nauto.Checked Then C.C_WTR.Pumps_User = False
        ' CInt rounds halves to the nearest even number, so "2.5" becomes 2 and "3.5" becomes 4.
        C.C_WTR.Pumps_Nuser = CInt(TXT_Pumps_N.Text)
        C.C_WTR.Pumps_Nwell = CInt(TXT_Pumps_Nwell.Text)

        If RB_Wells_User.Checked Then C.C_WTR.Wells_User = True
        If RB_Wells_Auto.Checked Then C.C_WTR.Wells_User = False
        C.C_WTR.Wells_SP = CDbl(TXT_Well_SP.Text)
        C.C_WTR.Wells_Nuser = CInt(TXT_Well_N.Text)

    End Sub
    ''' <summary>
    ''' The TimeType code stays unchanged if no time radio button is checked.
    ''' </summary>
    Private Sub Get_Cost_Options(ByRef C As COST)

        C.Include_MOB = CHK_Mobilization.Checked
        C.Include_Over = CHK_Overhead.Checked
        C.Include_MGlobal = CHK_GlobalCostMult.Checked
        C.Include_Cont = CHK_Contigency.Checked
        C.Use_Length = CHK_ReportForLength.Checked

        C.Exc_PER = CDbl(TXT_Exc_PER.Text)

        If RB_Time_0.Checked Then C.TimeType = 0
        If RB_Time_1.Checked Then C.TimeType = 1
        If RB_Time_2.Checked Then C.TimeType = 2

        C.P_MOB = CDbl(TXT_Mob.Text)
        C.P_Over = CDbl(TXT_Overhead.Text)
        C.P_Cont = CDbl(TXT_Contigency.Text)
        C.M_Global = CDbl(TXT_GlobalCostMult.Text)

    End Sub

    ''' <summary>
    ''' Empty text throws. "0" is accepted. Any value below zero, such as "-0.4", is rejected.
    ''' </summary>
    Private Sub ValidatePositiveNumber(ByVal sender As Object)
        Dim S As String
        ' sender is late-bound, so any control that has a Text property works here.
        If sender.Text.Length = 0 Then ' empty
            Throw New Exception("This is a required field")
        End If
        S = sender.Text
        ' IsNumeric accepts text that CDbl can convert, so the CDbl below does not throw on it.
        Dim ok As Boolean = IsNumeric(S)
        If Not ok Then
            Throw New Exception("Enter a numeric value")
        Else
            Dim tot As Double = CDbl(sender.Text)
            If tot < 0 Then Throw New Exception("Enter a positive value")
        End If
    End Sub
    ''' <summary>
    ''' An empty box is rewritten as "0", so blanks count as zero. Unlike ValidatePositiveNumber,
    ''' negative values pass.
    ''' </summary>
    Private Sub ValidateNumber(ByVal sender As Object)
        Dim S As String
        If sender.Text.Length = 0 Then ' empty
            sender.Text = "0"
        Else
            S = sender.Text
            Dim ok As Boolean = IsNumeric(S)
            If Not ok Then
                Throw New Exception("Enter a numeric value")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Validated fires only after Validating was not cancelled, so any error icon left from an
    ''' earlier failed attempt is cleared here.
    ''' </summary>
    Private Sub TXT_CityFactors_Validated(sender As Object, e As EventArgs) Handles TXT_M_Inst.Validated, TXT_M_mat.Validated, TXT_M_tot.Validated
        ErrorProvider1.SetError(sender, "")
        Dim S As String = sender.text

        Try
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Cancelling keeps focus in the box until the value passes, and the exception message appears
    ''' beside it through ErrorProvider1.
    ''' </summary>
    Private Sub TXT_CityFactors_Validating(sender As Object, e As CancelEventArgs) Handles TXT_M_tot.Validating, TXT_M_Inst.Validating, TXT_M_mat.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the error icon on a wall cost box once it has passed validation.
    ''' </summary>
    Private Sub TXT_COSTS_Wall_Validated(sender As Object, e As EventArgs) Handles TXT_SW_Over.Validated,
                                                                TXT_Diaphragm_Tremie_M.Validated, TXT_Diaphragm_Tremie_I.Validated,
                                                                TXT_Sheet_Salvage.Validated, TXT_Sheet_Drive.Validated,
                                                                TXT_SHP_Salvage_MAT.Validated, TXT_SHP_Drive_MAT.Validated,
                                                                TXT_Tangent.Validated, TXT_Secant.Validated,
                                                                TXT_DrivePiles.Validated, TXT_DrillPiles.Validated,
                                                                TXT_Lagging_MAT.Validated, TXT_Lagging_INST.Validated,
                                                                TXT_DiaphragmInst_Soil.Validated, TXT_DiaphragmInst_Rock.Validated

        ErrorProvider1.SetError(sender, "")
        Dim S As String = sender.text

        Try
        Catch ex As Exception
        End Try

    End Sub
End Class
