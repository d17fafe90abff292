' Event handlers on the wall form react when the user picks a sheet pile, a soldier pile, steel
' beam or pipe section, or a diaphragm rebar. Each one writes the chosen data into the current
' wall record MyW1(nLST) and refreshes the matching text boxes. Sheet piles go through
' SectionGetSheet, and soldier piles and pipes through ScanAndUpdateSoldierPileDesignation. Both
' paths load the section, run GetWall, optionally auto-dimension the wall and then call
' UpdateMyWallForm. The shared InitVals flag makes the selection handlers skip work while combos
' are being filled by code. RB_SoldierPile_Click switches the wall to type 0 and sets up controls
' and default spacings for the active unit system.
Imports CBIOS4NET
Imports DeepExCloud
Imports ZedGraph
Imports DevExpress.XtraPrinting
Imports correlationControl

Partial Public Class FRM_Wall
    Inherits System.Windows.Forms.Form
#Region "Processing Calculation Methods"


    ''' <summary>
    ''' Both sheet pile combos share this handler. It does nothing while InitVals is set or when no
    ''' item is selected, which is index -1.
    ''' </summary>
    Private Sub CBX_SheetPile1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBX_SheetPile1.SelectedIndexChanged, CBX_SheetPile.SelectedIndexChanged
        Dim i, SelInd As Integer
        Dim MyDES As String = " "
        SelInd = 0
        SelInd = sender.SelectedIndex
        If SelInd >= 0 And Not InitVals Then
            MyDES = sender.Text
            SectionGetSheet(MyDES, sender)
        End If
        Dim Wtest As Double

    End Sub

    Private Sub _SheetPile1_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles CBX_SheetPile1.KeyDown, CBX_SheetPile.KeyDown
        ' A KeyValue of 13 is the Enter key, so a typed designation is applied only when Enter is
        ' pressed; any exception is ignored.
        If e.KeyValue.ToString = "13" Then
            Try
                Dim MyDES As String = sender.text
                SectionGetSheet(MyDES, sender)
            Catch EX As Exception

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Values reach the text boxes through implicit conversion to string.
    ''' </summary>
    Private Sub UpdateSheetPileForm(ByVal MyST As SheetPile)
        TXT_Asheet.Text = MyST.A
        TXT_bSheet.Text = MyST.b
        TXT_TfSheet.Text = MyST.Tf
        TXT_TwSheet.Text = MyST.Tw
        TXT_hSheet.Text = MyST.h
        TXT_IxxSheet.Text = MyST.Ixx
        TXT_SxxSheet.Text = MyST.Sxx
        TXT_AlphaSheet.Text = MyST.Alpha
        ' vbCrLf splits the info box into two lines: manufacturer, country and shape first, then
        ' rolling type and interlock.
        Dim ss As String = "MANUFACTURER: " + MyST.Manufacturer + ", " & MyST.Country + ", SHAPE: " + MyST.Shape + vbCrLf
        ss = ss & "HOT/COLD ROLLED: " + MyST.HotRolled + ", INTERLOCK: " + MyST.Interlock
        TXT_SheetInfo.Text = ss
    End Sub

    ''' <summary>
    ''' Any exception ends the remaining steps silently, so a failed lookup can leave the wall and
    ''' form partly updated.
    ''' </summary>
    Private Sub SectionGetSheet(ByRef MyDES As String, ByRef sender As Object)
        Dim MySheet As SheetPile
        Try

            ' nLST is read again from the list, so the section is stored on the wall currently
            ' selected there.
            nLST = LST.SelectedIndex
            GetSheetPileFromDatabase(MyDES, MySheet)
            ' Unit system 1 uses database values as they are. Higher systems convert from
            ' UnitConvert(0) to UnitConvert(UnitSystem - 1); for example, system 2 uses
            ' UnitConvert(1).
            If DesignSections(nSectionCur).MyInfo.UnitSystem >= 2 Then

                Dim TempUnit As UnitConversion
                TempUnit = DetermineUnitConvertor(UnitConvert(0), UnitConvert(DesignSections(nSectionCur).MyInfo.UnitSystem - 1))
                ModifyUnits_SheetPile(MySheet, TempUnit, True)

            End If
            MyW1(nLST).Sheet = MySheet
            If DesignSections(nSectionCur).MyInfo.UnitSystem >= 2 Then
                ' The wall width W comes from the section height. In converted systems it is h /
                ' ConvLD; for example, h = 400 with ConvLD = 1000 gives W = 0.4.
                MyW1(nLST).W = MySheet.h / DesignSections(nSectionCur).MyInfo.ConvLD
            Else
                MyW1(nLST).W = MySheet.h
            End If
            Dim wtb As Double = MyW1(nLST).Sheet.Tw
            wtb = MySheet.Tw
            UpdateSheetPileForm(MySheet)
            ' Both sheet pile combos are given the sender's text so they show the same
            ' designation.
            CBX_SheetPile1.Text = sender.Text
            CBX_SheetPile.Text = sender.text
            GetWall(MyW1(nLST), -1)
            ' Auto-dimensioning runs only when the box is checked and the form is not
            ' initializing.
            If CHK_AutoDimension.Checked And Not InitVals Then
                AutoDimensionWall(MyW1(nLST).WallType, MyW1(nLST), AskAutoDimensionSpacingB)

            End If
            UpdateMyWallForm(MyW1(nLST))
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The text is upper-cased only for the pipe path. The beam lookup reads Sender.Text in its
    ''' original case. The wall form is refreshed on every Enter, whether or not the lookup
    ''' succeeded.
    ''' </summary>
    Private Sub CBX_SoldierPile_keypressed(ByVal Sender As Object, ByVal e As KeyPressEventArgs) Handles CBX_SteelSection.KeyPress, CBX_SoldierPile1.KeyPress
        Dim MyDES As String = Sender.text
        MyDES = MyDES.ToUpper
        Dim i As Integer
        Dim MyBM As SteelBeam
        If e.KeyChar = Chr(13) Then
            If CHK_IsPipe.Checked Then
                MyW1(nLST).Beam.Section = MyDES
                MyW1(nLST).Beam.DES = MyDES
                PipeSectionEnter(MyDES, CHK_FillConc.Checked)
            ElseIf CHK_IsPipe.Checked = False Then
                Dim MyTmp As String = " "
                MyTmp = Sender.Text
                ' An empty entry is passed to the lookup as a single space.
                If MyTmp = "" Then
                    MyTmp = " "
                End If
                ' The beam is shown and stored only when the lookup returns True; otherwise the
                ' wall keeps its previous beam.
                If GetSteelBeamFromDataBaseNew(MyTmp, MyBM, ReadMetricSteelMemberDatabase, GeneralInfo.UnitSystem, True) Then

                    UpdateSoldierPileForm(MyBM)
                    MyW1(nLST).Beam = MyBM
                End If
            End If
            UpdateMyWallForm(MyW1(nLST))
        End If
    End Sub
    ''' <summary>
    ''' Steel section, soldier pile and pipe combos share this handler. It passes the designation on
    ''' only when an item is selected and InitVals is off.
    ''' </summary>
    Private Sub CBX_SoldierPile1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBX_SteelSection.SelectedIndexChanged, CBX_SoldierPile1.SelectedIndexChanged, CBX_Pipe.SelectedIndexChanged
        Dim SelectedDesignation As String = " "
        Dim i, SelInd As Integer

        SelInd = sender.SelectedIndex
        If SelInd >= 0 Then SelectedDesignation = sender.Text
        Dim MyDES As String = SelectedDesignation
        If SelInd >= 0 And Not InitVals Then ScanAndUpdateSoldierPileDesignation(MyDES, sender)

        Try
            i = LST.SelectedIndex
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' The branch is chosen by the current wall's IsPipe flag, not by which combo raised the event.
    ''' </summary>
    Private Sub ScanAndUpdateSoldierPileDesignation(ByRef MyDES As String, ByVal sender As Object)
        Dim MyBM As SteelBeam
        nLST = LST.SelectedIndex
        Try
            MyBM.IsPipe = MyW1(nLST).Beam.IsPipe

            If MyBM.IsPipe = False Then
                Dim ks As Boolean = GetSteelBeamFromDataBaseNew(MyDES, MyBM, ReadMetricSteelMemberDatabase, GeneralInfo.UnitSystem, True)
                ' When the lookup fails, control jumps to label 33. This skips combo syncing,
                ' GetWall and auto-dimensioning, and only the wall form is refreshed.
                If ks = False Then GoTo 33
                UpdateSoldierPileForm(MyBM)
            ElseIf MyBM.IsPipe Then
                Dim Mytmp As String = MyDES

                Mytmp = MyDES
                PipeSectionEnter(Mytmp, CHK_FillConc.Checked)
                Mytmp = Mytmp
                MyW1(nLST).Beam.DES = MyDES
            End If
            ' InitVals is raised around these assignments so that SelectedIndexChanged handlers
            ' fired by the text changes return early instead of re-entering this method.
            InitVals = True
            CBX_SoldierPile1.Text = MyDES
            CBX_SteelSection.Text = MyDES
            CBX_Pipe.Text = MyDES
            InitVals = False
            GetWall(MyW1(nLST), -1)
            ' InitVals was just reset, so only the checkbox decides whether auto-dimensioning runs
            ' here.
            If CHK_AutoDimension.Checked Then
                AutoDimensionWall(MyW1(nLST).WallType, MyW1(nLST), AskAutoDimensionSpacingB)
            End If
33:         UpdateMyWallForm(MyW1(nLST))
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' One beam record fills both the I-section and the pipe boxes; D goes to both TXT_Dsp and
    ''' TXT_Pipe_OD. The concrete fill check comes from the wall, not the beam.
    ''' </summary>
    Private Sub UpdateSoldierPileForm(ByVal MyBM As SteelBeam)
        Dim i, nbeam As Integer
        Dim ss As String
        ss = " "
        TXT_Asp.Text = MyBM.A
        TXT_Bfsp.Text = MyBM.bf
        TXT_CwSP.Text = MyBM.Cw
        TXT_Dsp.Text = MyBM.D
        TXT_tfSP.Text = MyBM.tf
        TXT_TwSP.Text = MyBM.tw
        TXT_SxxSP.Text = MyBM.Sxx
        TXT_SyySP.Text = MyBM.Syy
        TXT_IxxSP.Text = MyBM.Ixx
        TXT_IyySP.Text = MyBM.Iyy
        TXT_kSP.Text = MyBM.k
        TXT_ZxxSP.Text = MyBM.Zxx
        TXT_ZyySP.Text = MyBM.Zyy
        TXT_JSP.Text = MyBM.J
        TXT_WSP.Text = MyBM.W
        TXT_Pipe_OD.Text = MyBM.D
        TXT_Pipe_Tp.Text = MyBM.tP
        TXT_rXSP.Text = MyBM.rX
        TXT_rYSP.Text = MyBM.rY
        TXT_rTSP.Text = MyBM.rT
        CHK_IsPipe.SuspendLayout()
        CHK_IsPipe.Checked = MyBM.IsPipe
        CHK_IsPipe.ResumeLayout()
        CHK_FillConc.Checked = MyW1(nLST).FillWConcrete
        CHK_IsChannel.Checked = MyBM.IsChannel
    End Sub
    ''' <summary>
    ''' Only top bar 0 of diaphragm 0 is handled. Selecting the bar already stored does nothing.
    ''' Otherwise the area is the bar Ast times the count, rounded to RoundA decimals; for example,
    ''' Ast 0.31 × 4 bars = 1.24.
    ''' </summary>
    Private Sub CBX_Rtop_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBX_Rtop.SelectedIndexChanged
        Dim MyInd As Integer = 0
        Dim SelInd As Integer = CBX_Rtop.SelectedIndex
        Dim kstr As String = CBX_Rtop.SelectedItem

        If SelInd >= 0 And kstr <> MyW1(nLST).Diaphragm(MyInd).RTop(0).Name Then
            MyW1(nLST).Diaphragm(MyInd).RTop(0) = RebarFrom(Rebars, kstr)
            ' The bar count is converted from the text box when it holds a number.
            If IsNumeric(TXT_NRtop.Text) Then MyW1(nLST).Diaphragm(MyInd).NRtop(0) = TXT_NRtop.Text
            MyW1(nLST).Diaphragm(MyInd).AsTop(0) = Math.Round(MyW1(nLST).Diaphragm(MyInd).RTop(0).Ast * MyW1(nLST).Diaphragm(MyInd).NRtop(0), GeneralInfo.RoundA)
            TXT_AsTop.Text = MyW1(nLST).Diaphragm(MyInd).AsTop(0)
        End If
    End Sub

    ''' <summary>
    ''' Bottom bar 0 of diaphragm 0 follows the same rule as the top bar, with the count taken from
    ''' TXT_NRbot.
    ''' </summary>
    Private Sub CBX_Rbot_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBX_Rbot.SelectedIndexChanged
        Dim MyInd As Integer = 0
        Dim SelInd As Integer = CBX_Rbot.SelectedIndex
        Dim kstr As String = CBX_Rbot.SelectedItem

        If SelInd >= 0 And kstr <> MyW1(nLST).Diaphragm(MyInd).RBot(0).Name Then
            MyW1(nLST).Diaphragm(MyInd).RBot(0) = RebarFrom(Rebars, kstr)
            MyW1(nLST).Diaphragm(MyInd).NRbot(0) = TXT_NRbot.Text
            MyW1(nLST).Diaphragm(MyInd).AsBot(0) = Math.Round(MyW1(nLST).Diaphragm(MyInd).RBot(0).Ast * MyW1(nLST).Diaphragm(MyInd).NRbot(0), GeneralInfo.RoundA)
            TXT_AsBot.Text = MyW1(nLST).Diaphragm(MyInd).AsBot(0)
        End If
    End Sub

    ''' <summary>
    ''' Unlike the top and bottom bars, the shear bar is replaced on every selection with no name
    ''' check. Its box shows the area of one bar, with no count applied.
    ''' </summary>
    Private Sub CBX_Rv_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBX_Rv.SelectedIndexChanged
        Dim MyInd As Integer = 0
        Dim SelInd As Integer = CBX_Rv.SelectedIndex
        Dim kstr As String = CBX_Rv.SelectedItem
        If SelInd >= 0 Then
            MyW1(nLST).Diaphragm(MyInd).Rv = RebarFrom(Rebars, kstr)
            TXT_RV_As.Text = MyW1(nLST).Diaphragm(MyInd).Rv.Ast
        End If
    End Sub

    ''' <summary>
    ''' The four shear reinforcement controls are enabled or disabled together.
    ''' </summary>
    Public Sub SHEAR_REINF_ENABLE(ByRef tempB As Boolean)
        CBX_Rv.Enabled = tempB
        TXT_RV_As.Enabled = tempB
        TXT_RV_sV.Enabled = tempB
        CHK_IsSpiral.Enabled = tempB
    End Sub

    ''' <summary>
    ''' Wall type 0 is set, the lag tab is added if missing and the user beam group is hidden. The
    ''' two unit branches differ in defaults: the spacing floor when S is 1, the Sact divisor and
    ''' the Lb minimum. GRB_KeepSame is enabled only in unit system 1.
    ''' </summary>
    Public Sub RB_SoldierPile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_SoldierPile.Click

        Dim MyCurWallType As Integer = MyW1(nLST).WallType
        If sender.Checked = True Then
            MyW1(nLST).WallType = 0
            If Not TabControl2.TabPages.Contains(TabPage_Lag) Then
                TabControl2.TabPages.Add(TabPage_Lag)
            End If
            GRB_UserBeams.Enabled = False
            GRB_UserBeams.Visible = False
            GRB_PileOffset.Enabled = True
        End If

        If DesignSections(nSectionCur).MyInfo.UnitSystem = 1 Then
            If sender.checked = True Then
                CBX_SoldierPile1.Visible = True
                CBX_SheetPile1.Visible = True
                PBX_WallType.Visible = True
                MyW1(nLST).WallType = 0
                PBX_WallType.Show()
                CBX_SoldierPile1.Enabled = True
                GRB_KeepSame.Enabled = True
                CBX_SheetPile1.Enabled = False
                If CHK_UseReinf.Checked = False Then
                    CBX_SoldierPile1.Enabled = True
                End If
                ' Only a spacing of exactly 1 is replaced: S = 1 becomes 6, and S = 8 stays 8.
                If MyW1(nLST).S <> 1 Then
                    TXT_Swall.Text = MyW1(nLST).S
                Else
                    TXT_Swall.Text = Math.Max(MyW1(nLST).S, 6)
                End If
                MyW1(nLST).S = TXT_Swall.Text
                ' The box shows flange width bf divided by 12.
                TXT_Sact.Text = MyW1(nLST).Beam.bf / 12
                ' The value is the smaller of half the spacing and three times the stored Sact
                ' field; for example, S = 6 and Sact = 0.5 give min(3, 1.5) = 1.5.
                TXT_Spas.Text = Math.Min(MyW1(nLST).S / 2.0R, MyW1(nLST).Sact * 3.0R)
                EnableWallTypeParameters(True, False, False, MyW1(nLST).UseMultipleSlabs)
                TXT_Lb.Enabled = True
                TXT_Lb.Text = Math.Max(3, MyW1(nLST).Lb)
                If CHK_AutoDimension.Checked And Not InitVals Then AutoDimensionWall(0, MyW1(nLST), False)
                TXT_Dwall.Text = MyW1(nLST).W
                BTN_Edit_RT_Wall.Enabled = False : BTN_Edit_RT_Wall.Visible = False
                CHK_UseReinf.Enabled = True

            End If
        End If
        If DesignSections(nSectionCur).MyInfo.UnitSystem >= 2 Then

            If sender.checked = True Then
                CBX_SoldierPile1.Visible = True
                CBX_SheetPile1.Visible = True
                PBX_WallType.Visible = True
                MyW1(nLST).WallType = 0
                PBX_WallType.Show()
                CBX_SoldierPile1.Enabled = True
                CBX_SheetPile1.Enabled = False
                If CHK_UseReinf.Checked = False Then
                    CBX_SoldierPile1.Enabled = True
                End If
                If MyW1(nLST).S <> 1 Then
                    TXT_Swall.Text = MyW1(nLST).S
                Else
                    ' Math.Max(1, 1) leaves a spacing of 1 unchanged in converted unit systems.
                    TXT_Swall.Text = Math.Max(MyW1(nLST).S, 1)
                End If
                MyW1(nLST).S = TXT_Swall.Text

                TXT_Sact.Text = MyW1(nLST).Beam.bf / GeneralInfo.ConvLD
                TXT_Spas.Text = Math.Min(MyW1(nLST).S / 2.0R, MyW1(nLST).Sact * 3.0R)
                EnableWallTypeParameters(True, False, False, MyW1(nLST).UseMultipleSlabs)
                TXT_Lb.Enabled = True
                TXT_Lb.Text = Math.Max(0.5, MyW1(nLST).Lb)
                If CHK_AutoDimension.Checked And Not InitVals Then AutoDimensionWall(0, MyW1(nLST), False)
                TXT_Dwall.Text = MyW1(nLST).W
                BTN_Edit_RT_Wall.Enabled = False : BTN_Edit_RT_Wall.Visible = False
                CHK_UseReinf.Enabled = True

            End If
        End If
        ' Image 0 is the unreinforced default. Reinforced walls use 9, or 10 for plain concrete.
        ' Unreinforced pipes use 13, or 14 when concrete-filled.
        If CHK_UseReinf.Checked = False Then PBX_WallType.Image = ImageList1.Images.Item(0)
        If CHK_UseReinf.Checked Then

            If Not MyW1(nLST).UsePlainConcrete Then
                PBX_WallType.Image = ImageList1.Images.Item(9)

            Else
                PBX_WallType.Image = ImageList1.Images.Item(10)
            End If
        Else
            If MyW1(nLST).Beam.IsPipe Then
                If Not MyW1(nLST).FillWConcrete Then
                    PBX_WallType.Image = ImageList1.Images.Item(13)

                Else
                    PBX_WallType.Image = ImageList1.Images.Item(14)
                End If
            End If

        End If
        If RB_SoldierPile.Checked Then

            CHK_UseReinf.Enabled = True
            EnableWallTypeParameters(True, False, False, MyW1(nLST).UseMultipleSlabs)
        Else

        End If
        ' For reinforced walls, this call runs after the one above and enables the third parameter
        ' group instead.
        If MyW1(nLST).UseReinforcement Then EnableWallTypeParameters(False, False, True, MyW1(nLST).UseMultipleSlabs)
        SHEAR_REINF_ENABLE(MyW1(nLST).UseReinforcement)

        ' Rebar inputs are enabled only when reinforcement is checked and plain concrete is not.
        ' TXT_Bf is disabled in both reinforced cases.
        If sender.Checked = True Then
            If CHK_UseReinf.Checked = True Then
                TXT_Bf.Enabled = False
                CHK_Plain.Enabled = True
            Else
                CHK_Plain.Enabled = False
            End If
            If CHK_UseReinf.Checked And CHK_UseReinf.Enabled Then
                CHK_Plain.Enabled = True
                If CHK_Plain.Checked = True Then
                    EnableRebars(False, False)
                    TXT_Bf.Enabled = False
                Else
                    EnableRebars(True, False)
                    TXT_Bf.Enabled = False
                    SHEAR_REINF_ENABLE(MyW1(nLST).UseReinforcement)
                End If

            End If
        End If
        ' The concrete property prompt appears only on a user action with reinforcement on;
        ' GetWall and a repaint follow in every case.
        If CHK_UseReinf.Checked And sender.Checked = True And Not InitVals Then Ask_ForChangeOfReinforcedConcreteProperties()
        GetWall(MyW1(nLST), -1)
        Me.Invalidate()
    End Sub

#End Region
End Class
