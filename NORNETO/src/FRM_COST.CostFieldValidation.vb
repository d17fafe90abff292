' Checks the cost form's numeric text boxes as the user leaves them, and handles the buttons that
' reload, save and refresh cost and currency data, plus the radio buttons that choose how time is
' entered. Each group of boxes has a Validating handler that calls ValidateNumber or
' ValidatePositiveNumber, converts the text with CDbl and, on any exception, cancels the focus
' change and shows the exception's message through ErrorProvider1. The paired Validated handler
' clears that message once the box is accepted. The buttons move cost data between the shared
' Ctemp object, the files in the TXTdata folder under ModMain.ParentDirectory and the form, while
' the currency button rebuilds LST_Currencies from the CuRRs array.
Partial Public Class FRM_COST
    Inherits System.Windows.Forms.Form

#Region "WINDOW CONTROLS"
    ''' <summary>
    ''' Handles the wall cost boxes. ValidateNumber, CDbl and the sign test all report failure by
    ''' throwing into the same Catch, so the user sees the failing step's own message. Example: text
    ''' "-2" converts to -2, the test throws, the box keeps focus and the message appears beside it,
    ''' while "0" passes.
    ''' </summary>
    Private Sub TXT_COSTS_Wall_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Sheet_Drive.Validating, TXT_DrivePiles.Validating, TXT_DrillPiles.Validating, TXT_Tangent.Validating, TXT_Secant.Validating, TXT_DiaphragmInst_Soil.Validating, TXT_DiaphragmInst_Rock.Validating, TXT_Sheet_Salvage.Validating, TXT_Lagging_INST.Validating, TXT_Lagging_MAT.Validating, TXT_SHP_Salvage_MAT.Validating, TXT_SHP_Drive_MAT.Validating, TXT_Diaphragm_Tremie_I.Validating, TXT_Diaphragm_Tremie_M.Validating, TXT_SW_Over.Validating
        Dim D As Double
        Try
            ValidateNumber(sender)
            D = CDbl(sender.text)
            If D < 0 Then Throw New System.Exception("Value must be greater or equal to zero")
        Catch ex As Exception
            ' Cancelling keeps focus in the control and stops WinForms from raising Validated, so
            ' the error text set here stays until a later value passes.
            e.Cancel = True
            Me.ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Runs only after the matching Validating handler has let the box go, so clearing the
    ''' ErrorProvider text here removes any message left by an earlier rejected value.
    ''' </summary>
    Private Sub TXT_COSTS_Wall2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Sheet_ST_D.Validated, TXT_SP_ST_D.Validated, TXT_Secant_ST_D.Validated, TXT_Diaphragm_ST_D.Validated, TXT_Wall_m.Validated, TXT_Wall_f.Validated
        Me.ErrorProvider1.SetError(sender, "")
        Dim value As String = sender.text
        Dim i As Integer
        Try
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' These boxes call ValidatePositiveNumber and add no sign test of their own, so the allowed
    ''' range is whatever that routine enforces. CDbl still throws, and so cancels, on text it
    ''' cannot convert, such as an empty box.
    ''' </summary>
    Private Sub TXT_COSTS_Wall2_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Sheet_ST_D.Validating, TXT_SP_ST_D.Validating, TXT_Secant_ST_D.Validating, TXT_Diaphragm_ST_D.Validating, TXT_Wall_m.Validating, TXT_Wall_f.Validating
        Dim D As Double
        Try
            ValidatePositiveNumber(sender)
            D = CDbl(sender.text)
        Catch ex As Exception
            e.Cancel = True
            Me.ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_COSTS_Strut_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Strut_Steel_36.Validated, TXT_Strut_Steel_50.Validated, TXT_Wale_INST.Validated, TXT_Wale_W.Validated, TXT_Strut_Install.Validated
        Me.ErrorProvider1.SetError(sender, "")
        Dim value As String = sender.text
        Dim i As Integer
        Try
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Uses the same rule as the wall boxes: the text must pass ValidateNumber, and then any value
    ''' of zero or more is accepted.
    ''' </summary>
    Private Sub TXT_COSTS_Strut_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Strut_Steel_36.Validating, TXT_Strut_Steel_50.Validating, TXT_Wale_INST.Validating, TXT_Wale_W.Validating, TXT_Strut_Install.Validating
        Dim D As Double
        Try
            ValidateNumber(sender)
            D = CDbl(sender.text)
            If D < 0 Then Throw New System.Exception("Value must be greater or equal to zero")

        Catch ex As Exception
            e.Cancel = True
            Me.ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' TXT_Grout_Over has its Validating event in the handler below and its Validated event in
    ''' TXT_COSTS_Tiebacks2_Validated, so the two halves for that box are in different groups.
    ''' </summary>
    Private Sub TXT_COSTS_Tiebacks_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_TB_STR_0.Validated, TXT_TB_STR_1.Validated, TXT_TB_STR_2.Validated, TXT_TB_STR_3.Validated, TXT_TB_Rock_Soft.Validated, TXT_TB_Rock_Med.Validated, TXT_TB_Rock_Hard.Validated, TXT_TB_Header.Validated, TXT_TB_Hard.Validated, TXT_TB_Med.Validated, TXT_TB_soft.Validated
        Me.ErrorProvider1.SetError(sender, "")
        Dim value As String = sender.text
        Dim i As Integer
        Try
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' For the tieback and grout overage boxes, ValidateNumber runs first and any value below zero
    ''' is then refused. For example, "0" and "12.5" pass and "-0.1" is rejected.
    ''' </summary>
    Private Sub TXT_COSTS_Tiebacks_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_TB_STR_0.Validating, TXT_TB_STR_1.Validating, TXT_TB_STR_2.Validating, TXT_TB_STR_3.Validating, TXT_TB_Rock_Soft.Validating, TXT_TB_Rock_Med.Validating, TXT_TB_Rock_Hard.Validating, TXT_TB_Header.Validating, TXT_TB_Hard.Validating, TXT_TB_Med.Validating, TXT_TB_soft.Validating, TXT_Grout_Over.Validating
        Dim D As Double
        Try
            ValidateNumber(sender)
            D = CDbl(sender.text)
            If D < 0 Then Throw New System.Exception("Value must be greater or equal to zero")
        Catch ex As Exception
            e.Cancel = True
            Me.ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_COSTS_Tiebacks2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_TB_ST_D.Validated, TXT_Grout_MAT.Validated, TXT_Grout_INST.Validated, TXT_TB_mOD.Validated, TXT_TB_fOD.Validated, TXT_TB_M_Obstruct.Validated, TXT_Grout_Over.Validated
        Me.ErrorProvider1.SetError(sender, "")
        Dim value As String = sender.text
        Dim i As Integer
        Try
        Catch ex As Exception
        End Try


    End Sub
    ''' <summary>
    ''' Like the wall group, this group relies on ValidatePositiveNumber for the range. CDbl still
    ''' rejects text it cannot convert.
    ''' </summary>
    Private Sub TXT_COSTS_Tiebacks2_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_TB_ST_D.Validating, TXT_Grout_MAT.Validating, TXT_Grout_INST.Validating, TXT_TB_mOD.Validating, TXT_TB_fOD.Validating, TXT_TB_M_Obstruct.Validating
        Dim D As Double
        Try
            ValidatePositiveNumber(sender)
            D = CDbl(sender.text)
        Catch ex As Exception
            e.Cancel = True
            Me.ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_COSTS_Slabs_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_TopDownMult.Validated, TXT_Slab_R_Mat.Validated, TXT_Slab_R_Mties.Validated, TXT_Concrete_MAT.Validated, TXT_Concrete_INST.Validated, TXT_Slab_R_Install.Validated
        Me.ErrorProvider1.SetError(sender, "")
        Dim value As String = sender.text
        Dim i As Integer
        Try
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The slab boxes follow the same pattern: ValidatePositiveNumber decides the range, and the
    ''' CDbl conversion rejects text it cannot read as a number.
    ''' </summary>
    Private Sub TXT_COSTS_Slabs_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_TopDownMult.Validating, TXT_Slab_R_Mat.Validating, TXT_Slab_R_Mties.Validating, TXT_Concrete_MAT.Validating, TXT_Concrete_INST.Validating, TXT_Slab_R_Install.Validating
        Dim D As Double
        Try
            ValidatePositiveNumber(sender)
            D = CDbl(sender.text)
        Catch ex As Exception
            e.Cancel = True
            Me.ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_COSTS_Exc_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_EXC_Expand.Validated, TXT_Compaction.Validated, TXT_Back_MAT.Validated, TXT_Back_LAB.Validated, TXT_Haul_Equip.Validated, TXT_Exc_Rock_Equip.Validated, TXT_Exc_Soil_Equip.Validated, TXT_Exc_Mult.Validated
        Me.ErrorProvider1.SetError(sender, "")
        Dim value As String = sender.text
        Dim i As Integer
        Try
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The excavation cost and multiplier boxes accept zero or more after ValidateNumber.
    ''' </summary>
    Private Sub TXT_COSTS_Exc_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_EXC_Expand.Validating, TXT_Compaction.Validating, TXT_Back_MAT.Validating, TXT_Back_LAB.Validating, TXT_Exc_Mult.Validating, TXT_Exc_Soil_Equip.Validating, TXT_Exc_Rock_Equip.Validating
        Dim D As Double
        Try
            ValidateNumber(sender)
            D = CDbl(sender.text)
            If D < 0 Then Throw New System.Exception("Value must be greater or equal to zero")
        Catch ex As Exception
            e.Cancel = True
            Me.ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_COSTS_Exc2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Exc_ST_D.Validated, TXT_Exc_f.Validated, TXT_Exc_m.Validated
        Me.ErrorProvider1.SetError(sender, "")
        Dim value As String = sender.text
        Dim i As Integer
        Try
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Only ValidatePositiveNumber decides here. The text is never converted, so whatever that
    ''' routine accepts is kept exactly as typed.
    ''' </summary>
    Private Sub TXT_COSTS_Exc2_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Exc_ST_D.Validating, TXT_Exc_f.Validating, TXT_Exc_m.Validating
        Dim D As Double
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            Me.ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_COSTS_WTR_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Well_MAT.Validated, TXT_Well_INST.Validated, TXT_Pump_INST.Validated
        Me.ErrorProvider1.SetError(sender, "")
        Dim value As String = sender.text
        Dim i As Integer
        Try
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' ValidatePositiveNumber runs before the sign test, so a value must clear both checks.
    ''' Whichever check throws first supplies the message shown.
    ''' </summary>
    Private Sub TXT_COSTS_WTR_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Well_MAT.Validating, TXT_Well_INST.Validating, TXT_Pump_INST.Validating
        Dim D As Double
        Try
            ValidatePositiveNumber(sender)
            D = CDbl(sender.text)
            If D < 0 Then Throw New System.Exception("Value must be greater or equal to zero")

        Catch ex As Exception
            e.Cancel = True
            Me.ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Handles the pump count box. It runs only after TXT_COSTS_WTR2_Validating accepted the text,
    ''' so the text is a number of zero or more at this point.
    ''' </summary>
    Private Sub TXT_COSTS_WTR2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Pumps_N.Validated
        Me.ErrorProvider1.SetError(sender, "")
        Dim value As String = sender.text
        Dim i As Integer
        Try
            ' CInt rounds to the nearest whole number, with halves going to the even one: "2.6"
            ' becomes 3, "2.5" becomes 2 and "3.5" becomes 4. The rounded value is written back,
            ' so the box shows the count that is actually kept. If the text is too large for an
            ' Integer, the exception is swallowed and the text stays as typed.
            i = CInt(sender.text)
            sender.text = i
        Catch ex As Exception
        End Try
    End Sub
    Private Sub TXT_COSTS_WTR2_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Pumps_N.Validating
        Dim D As Double
        Try
            ValidateNumber(sender)
            D = CDbl(sender.text)
            If D < 0 Then Throw New System.Exception("Value must be greater or equal to zero")
        Catch ex As Exception
            e.Cancel = True
            Me.ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_COSTS_WTR3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Pumps_Nwell.Validated
        Me.ErrorProvider1.SetError(sender, "")
        Dim value As String = sender.text
        Dim i As Integer
        Try
            ' Rounds the accepted value to a whole number and writes it back. For example, "1.4"
            ' becomes 1 and "1.6" becomes 2, so the minimum of one checked in Validating still
            ' holds after rounding.
            i = CInt(sender.text)
            sender.text = i
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Requires at least one. For example, "0.5" converts to 0.5, fails the test and shows "Minimum
    ''' value is one", while "1" passes.
    ''' </summary>
    Private Sub TXT_COSTS_WTR3_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Pumps_Nwell.Validating
        Dim D As Double
        Try
            ValidatePositiveNumber(sender)
            D = CDbl(sender.text)
            If D < 1 Then Throw New System.Exception("Minimum value is one")
        Catch ex As Exception
            e.Cancel = True
            Me.ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_COSTS_WTR4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Well_SP.Validated, TXT_Wells_ST_D.Validated
        Me.ErrorProvider1.SetError(sender, "")
        Dim value As String = sender.text
        Dim i As Integer
        Try
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The well spacing boxes accept zero or more after ValidateNumber.
    ''' </summary>
    Private Sub TXT_COSTS_WTR4_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Well_SP.Validating, TXT_Wells_ST_D.Validating
        Dim D As Double
        Try
            ValidateNumber(sender)
            D = CDbl(sender.text)
            If D < 0 Then Throw New System.Exception("Value must be greater or equal to zero")

        Catch ex As Exception
            e.Cancel = True
            Me.ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_COSTS_GEN_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_GlobalCostMult.Validated, TXT_Overhead.Validated, TXT_Mob.Validated, TXT_Contigency.Validated, TXT_TotalDays.Validated, TXT_Days_PerStage.Validated
        Me.ErrorProvider1.SetError(sender, "")
        Dim value As String = sender.text
        Dim i As Integer
        Try
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' TXT_CurF is checked here with the general boxes, but its Validated event goes to
    ''' TXT_CUR_GEN_Validated, which also stores the value.
    ''' </summary>
    Private Sub TXT_COSTS_GEN_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_CurF.Validating, TXT_TotalDays.Validating, TXT_Days_PerStage.Validating, TXT_Mob.Validating, TXT_Overhead.Validating, TXT_Contigency.Validating, TXT_GlobalCostMult.Validating
        Dim D As Double
        Try
            ValidateNumber(sender)
            D = CDbl(sender.text)
            If D < 0 Then Throw New System.Exception("Value must be greater or equal to zero")
        Catch ex As Exception
            e.Cancel = True
            Me.ErrorProvider1.SetError(sender, ex.Message)
        End Try

    End Sub
    Private Sub TXT_COSTS_GEN2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_EXC_SupL.Validated, TXT_Exc_PER.Validated, TXT_Exc_Length.Validated
        Me.ErrorProvider1.SetError(sender, "")
        Dim value As String = sender.text
        Dim i As Integer
        Try
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' A value must pass ValidatePositiveNumber and then the zero-or-more test.
    ''' </summary>
    Private Sub TXT_COSTS_GEN2_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_EXC_SupL.Validating, TXT_Exc_PER.Validating, TXT_Exc_Length.Validating
        Dim D As Double
        Try
            ValidatePositiveNumber(sender)
            D = CDbl(sender.text)
            If D < 0 Then Throw New System.Exception("Value must be greater or equal to zero")

        Catch ex As Exception
            e.Cancel = True
            Me.ErrorProvider1.SetError(sender, ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Stores the accepted factor in the CuRRs entry whose index matches the current selection in
    ''' LST_Currencies.
    ''' </summary>
    Private Sub TXT_CUR_GEN_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_CurF.Validated
        Me.ErrorProvider1.SetError(sender, "")
        Dim value As String = sender.text
        Dim i As Integer
        ' SelectedIndex is -1 when nothing is selected. CuRRs(-1) then throws, and the Catch skips
        ' the store without telling the user.
        i = Me.LST_Currencies.SelectedIndex
        Try
            ' The text is assigned to CONV without an explicit conversion. The Validating handler
            ' has already required text that CDbl accepts.
            CuRRs(i).CONV = TXT_CurF.Text
        Catch ex As Exception
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Replaces the values on the form with those read from the default files, converted to the
    ''' project's unit system.
    ''' </summary>
    Private Sub BTN_Reload_Default_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_Reload_Default.Click
        Dim strMsg As String, response As Integer
        Dim ukey As Integer

        strMsg = "Existing data will be replaced with" + ControlChars.NewLine
        strMsg = strMsg + "information from the permanent database." + ControlChars.NewLine
        strMsg = strMsg + "Do you want to use the database cost items?"
        ' Every answer except Yes exits before any file is read, so Ctemp and the form stay as
        ' they were.
        response = MsgBox(strMsg, MsgBoxStyle.YesNo, "DEEP: WARNING")
        If response = MsgBoxResult.Yes Then
        Else
            Exit Sub
        End If


        Dim DefaultFileName As String

        Dim tempOW As MOD_COST.Currency

        ' Options are read first into the same Ctemp that the cost table is loaded into next. A
        ' failure is reported, but it does not stop the following steps.
        Try
            DefaultFileName = ModMain.ParentDirectory + "TXTdata\DEFAULT_COST_OPTIONS.txt"
            MOD_COST.Open_Default_GeneralOPTIONS(Ctemp, DefaultFileName, DIVchar)
        Catch ex As Exception
            MsgBox(ex.ToString(), , "DEEP ERROR: COULD NOT OPEN DEFAULT COST OPTIONS DATABASE")

        End Try
        ' ukey goes in as 1. The unit comparison below uses whatever value ukey holds after the
        ' call, so the table is treated as unit system 1 unless the call changes it.
        ukey = 1
        Try
            DefaultFileName = ModMain.ParentDirectory + "TXTdata\GEN_COST_TABLE_SHORT.csv"
            MOD_COST.Open_Default_GeneralCost(Ctemp, DefaultFileName, tempOW, ukey)

        Catch ex As Exception
            MsgBox(ex.ToString(), , "DEEP ERROR: COULD NOT OPEN DEFAULT COST DATABASE")

        End Try
        ' When the loaded unit system differs from the project's, Ctemp is converted in place.
        ' Going from 1 to 2 uses UnitConvert(1) with target 2, and going from 2 to 1 uses
        ' UnitConvert(0) with target 1. Any other pair of values is left unconverted.
        If ukey <> MODprojectInfo.GeneralInfo.UnitSystem Then
            If ukey = 1 And MODprojectInfo.GeneralInfo.UnitSystem = 2 Then MOD_COST.ModifyUnits_Cost_Data(Ctemp, True, ModMain.UnitConvert(1), 2)
            If ukey = 2 And MODprojectInfo.GeneralInfo.UnitSystem = 1 Then MOD_COST.ModifyUnits_Cost_Data(Ctemp, True, ModMain.UnitConvert(0), 1)
        End If


        ' The unit labels are updated before Ctemp is shown, so the values and their labels use
        ' the same system.
        Call Update_UnitLabels(MODprojectInfo.GeneralInfo.UnitSystem)
        Call UpdateCostForm_2(Ctemp)

    End Sub
    ''' <summary>
    ''' Overwrites both default files with the current cost data, after the user confirms.
    ''' </summary>
    Private Sub BTN_SetDefault_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_SetDefault.Click
        Dim strMsg As String, response As Integer
        Dim ukey As Integer

        strMsg = "THIS ACTION WILL CHANGE THE PERMANENT DATABASE COSTS." + ControlChars.NewLine
        strMsg = strMsg + "CURRENT DATABASE COSTS WILL BE PERMANENTLY CHANGED." + ControlChars.NewLine
        strMsg = strMsg + "DO YOU WANT TO PROCEED?"
        response = MsgBox(strMsg, MsgBoxStyle.YesNo, "DEEP: WARNING COST DATABASE WILL BE MODIFIED")
        If response = MsgBoxResult.Yes Then
        Else
            Exit Sub
        End If
        ' Ctemp is passed to Get_Cost_Data before either save, so both files are written from the
        ' Ctemp that call leaves behind.
        Call Get_Cost_Data(Ctemp)

        Dim DefaultFileName As String
        Dim optionsDiv As String = DIVchar

        Try
            DefaultFileName = ModMain.ParentDirectory + "TXTdata\DEFAULT_COST_OPTIONS.txt"

            ' The separator for the options file depends on ModMain.MyInputVersion: 5.14 or lower
            ' gets a comma, and anything higher gets a tilde. The cost table below always uses
            ' DIVchar. The DIVchar value that optionsDiv starts with is always replaced here.
            If ModMain.MyInputVersion <= 5.14 Then
                optionsDiv = ","
            Else
                optionsDiv = "~"
            End If
            MOD_COST.Save_Default_GeneralOptions(Ctemp, DefaultFileName, optionsDiv)

        Catch ex As Exception
            MsgBox(ex.ToString(), , "DEEP ERROR: COULD NOT SAVE DEFAULT COST OPTIONS DATABASE")
        End Try

        ' The cost table is saved with a fixed unit key of 1 and with the currency held in
        ' Ctemp.CUR.
        ukey = 1
        Try
            DefaultFileName = ModMain.ParentDirectory + "TXTdata\GEN_COST_TABLE_SHORT.csv"
            MOD_COST.Save_Default_GeneralCost(Ctemp, DefaultFileName, Ctemp.CUR, ukey, DIVchar)
        Catch ex As Exception
            MsgBox(ex.ToString(), , "DEEP ERROR: COULD NOT SAVE DEFAULT COST DATABASE")
        End Try
    End Sub
    Private Sub BTN_Cur_Refresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_Cur_Refresh.Click
        Dim ii As Integer, hh As Integer, rrr As Integer, response As Integer

        Dim unitkey As Integer, CityCostsFileName As String, CurrencyFileName As String
        Dim strMsg As String


        ' The selection is captured before Items.Clear, which resets it, so that it can be
        ' restored once the list is rebuilt.
        Dim CName As Integer = Me.LST_Currencies.SelectedIndex


        strMsg = "This action will refresh all currency data" + ControlChars.NewLine
        strMsg = strMsg + "from the currency database." + ControlChars.NewLine
        strMsg = strMsg + "Do you want to proceed?"
        ' The dialog offers Cancel, but No and Cancel both end the handler without changes.
        response = MsgBox(strMsg, MsgBoxStyle.YesNoCancel, "DEEP: WARNING")
        If response = MsgBoxResult.Yes Then
        Else
            Exit Sub
        End If

        CityCostsFileName = ModMain.ParentDirectory
        CityCostsFileName = CityCostsFileName + "TXTdata\DEEP_CityCosts.txt"
        CurrencyFileName = ModMain.ParentDirectory + "TXTdata\Currencies.txt"
        Me.LST_Currencies.Items.Clear()

        ' The list is refilled from CuRRs after it is reloaded from the currency file, so each
        ' list position matches the CuRRs index that TXT_CUR_GEN_Validated writes to.
        MOD_COST.UpdateCurrencyListFromDB(CuRRs, CurrencyFileName)
        ' GetUpperBound(0) returns the last index, so the loop adds every entry. For example, five
        ' currencies give indices 0 to 4.
        rrr = CuRRs.GetUpperBound(0)
        For hh = 0 To rrr
            Me.LST_Currencies.Items.Add(CuRRs(hh).DES)
        Next


        ' CName is -1 if nothing was selected, or past the end if the reloaded list is shorter. In
        ' that case the exception is swallowed and the label keeps its previous text.
        Try
            Me.LAB_CUR.Text = CuRRs(CName).DES
        Catch ex As Exception

        End Try

        Try
            ' Setting SelectedIndex outside the list's range throws ArgumentOutOfRangeException.
            ' The Catch leaves the list with no selection instead.
            Me.LST_Currencies.SelectedIndex = CName
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' When RB_Time_2 is checked, both day boxes are disabled. When it is unchecked, both are
    ''' enabled again, and the RB_Time_0 and RB_Time_1 handlers each disable one box when their
    ''' button is checked.
    ''' </summary>
    Private Sub RB_Time_2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_Time_2.CheckedChanged
        If Me.RB_Time_2.Checked Then
            Me.TXT_Days_PerStage.Enabled = False
            Me.TXT_TotalDays.Enabled = False

        Else
            Me.TXT_Days_PerStage.Enabled = True
            Me.TXT_TotalDays.Enabled = True

        End If
    End Sub
    ''' <summary>
    ''' Only the per-stage days box is enabled. Nothing happens when this button is unchecked, so
    ''' the newly checked button's handler sets the boxes.
    ''' </summary>
    Private Sub RB_Time_0_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_Time_0.CheckedChanged
        If Me.RB_Time_0.Checked Then
            Me.TXT_Days_PerStage.Enabled = True
            Me.TXT_TotalDays.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Only the total days box is enabled. As with RB_Time_0, the unchecked case is left to the
    ''' other buttons' handlers.
    ''' </summary>
    Private Sub RB_Time_1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_Time_1.CheckedChanged
        If Me.RB_Time_1.Checked Then
            Me.TXT_Days_PerStage.Enabled = False
            Me.TXT_TotalDays.Enabled = True

        End If
    End Sub


End Class
