''' <summary>
''' Edits the slope stability search settings (SlopeSearch) of a design section: iterations and
''' slices, the grid of circle centers, the radius limits, and the wedges or block. The work is
''' done inside the constructor: after OK the settings the caller passed are changed and
''' getmyvals is True; the form is then disposed.
''' </summary>
Public Class FRM_SlopeOptions
    ''' <summary>
    ''' True once OK was pressed and the settings were written back.
    ''' </summary>
    Public getmyvals As Boolean = False
    ''' <summary>
    ''' Index into DesignSections, set by the editing constructor; it supplies the units for the
    ''' labels and names the section whose slope results are reset after OK.
    ''' </summary>
    Dim nSectionCur As Integer

    ''' <summary>
    ''' Builds the controls and adds them to the localization XML without showing the dialog.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        InitializeComponent()
        InitFormLocale()
        MOD_Localization.AddControlFormToXml(Me, xDoc, node)
    End Sub

    ''' <summary>
    ''' S is the search of section nDS; PageIndex the page shown first (0 general, 1 center grid,
    ''' 2 radius, 3 wedges and block).
    ''' </summary>
    Friend Sub New(ByRef S As MOD_SlopeStabl.SlopeSearch, ByRef nDS As Integer, Optional ByVal PageIndex As Integer = 0)
        InitializeComponent()
        InitFormLocale()
        nSectionCur = nDS
        UpdateMyUnits(DesignSections(nSectionCur).MyInfo)
        ' UpdateSlopeForm ends with EnableControls, so the enabled state of each box already
        ' matches the loaded flags when the dialog opens.
        UpdateSlopeForm(S)
        ' A PageIndex outside 0 to TabPages.Count - 1 is ignored and the first tab stays selected,
        ' e.g. 4 with four pages.
        If PageIndex >= 0 And PageIndex < TAB_Options.TabPages.Count Then TAB_Options.SelectedIndex = PageIndex
        ' Blocks until OK or Cancel hides the form. Values are written back only after OK.
        Me.ShowDialog()
        ' getmyvals is set only by BTNok_Click, after every enabled box and the grid limits
        ' passed, so GetSlopeSearch receives numeric text in those boxes.
        If getmyvals Then
            GetSlopeSearch(S)
            ' Once the search settings are changed, the section's calculated slope state is reset
            ' through ResetCalculatedDesignSectionSlope.
            ResetCalculatedDesignSectionSlope(DesignSections(nSectionCur))
        End If
        ' The form is disposed before the constructor returns; the caller can still read
        ' getmyvals.
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' Only length labels are listed; each gets the project's UnitL.
    ''' </summary>
    Private Sub UpdateMyUnits(ByVal MyI As MODprojectInfo.ProjectInformation)
        Dim L As System.Windows.Forms.Label
        For Each L In New System.Windows.Forms.Label() {LAB_U_Crack, LAB_U_xL, LAB_U_xR, LAB_U_yB, LAB_U_yT, LAB_U_Xc, LAB_U_Yc, LAB_U_RsFromBot, LAB_U_RsFromSub, LAB_U_RfStrP, LAB_U_RfEL, LAB_U_rSingle}
            L.Text = MyI.UnitL
        Next
    End Sub

    ''' <summary>
    ''' Loads S into the controls. R_StartType 1 picks RB_RsFromSub and any other value
    ''' RB_RsFromBot; R_FinType 1 picks RB_RfStrP, 2 RB_RfEL, anything else RB_RfBottom, so a stored
    ''' value such as 5 shows as bottom and is written back as 0 after OK.
    ''' </summary>
    Private Sub UpdateSlopeForm(ByRef S As MOD_SlopeStabl.SlopeSearch)
        TXT_nIter.Text = CStr(S.nIter)
        TXT_TOL.Text = CStr(S.TOL)
        TXT_nMIN.Text = CStr(S.nMIN)
        CHK_UseUserSurface.Checked = S.UseUserSurface
        CHK_UseWallShear.Checked = S.UseWallShear
        CHK_UseWallVult.Checked = S.UseWallVult
        CHK_UseTensionCrack.Checked = S.UseTensionCrack
        CHK_CrackAuto.Checked = S.Crack_Auto
        TXT_CrackDepth.Text = CStr(S.Crack_Depth)
        CHK_CrackWater.Checked = S.Crack_FillWithWater
        TXT_xL.Text = CStr(S.xL)
        TXT_xR.Text = CStr(S.xR)
        TXT_nX.Text = CStr(S.nX)
        TXT_yB.Text = CStr(S.yB)
        TXT_yT.Text = CStr(S.yT)
        TXT_nY.Text = CStr(S.nY)
        CHK_UseSingleCenter.Checked = S.UseSingleCenter
        TXT_Xc.Text = CStr(S.Xc)
        TXT_Yc.Text = CStr(S.Yc)
        If S.R_StartType = 1 Then RB_RsFromSub.Checked = True Else RB_RsFromBot.Checked = True
        TXT_RsFromBot.Text = CStr(S.Rs_FromBot)
        TXT_RsFromSub.Text = CStr(S.Rs_FromSub)
        Select Case S.R_FinType
            Case 1
                RB_RfStrP.Checked = True
            Case 2
                RB_RfEL.Checked = True
            Case Else
                RB_RfBottom.Checked = True
        End Select
        TXT_RfStrP.Text = CStr(S.Rf_StrP)
        TXT_RfEL.Text = CStr(S.Rf_EL)
        TXT_nR.Text = CStr(S.nR)
        CHK_UseSingleRadius.Checked = S.UseSingleRadius
        TXT_rSingle.Text = CStr(S.rSingle)
        CHK_IncludeAct.Checked = S.IncludeAct
        TXT_A_act.Text = CStr(S.A_act)
        CHK_IncludePas.Checked = S.IncludePas
        TXT_A_pas.Text = CStr(S.A_pas)
        CHK_UseBlockAnalysis.Checked = S.UseBlockAnalysis
        TXT_BL_Ndiv.Text = CStr(S.BL_Ndiv)
        EnableControls()
    End Sub

    ''' <summary>
    ''' Counterpart of UpdateSlopeForm. Every box is read, enabled or not, so values of options that
    ''' are switched off are still stored in S.
    ''' </summary>
    Private Sub GetSlopeSearch(ByRef S As MOD_SlopeStabl.SlopeSearch)
        S.nIter = CInt(TXT_nIter.Text)
        S.TOL = CDbl(TXT_TOL.Text)
        S.nMIN = CDbl(TXT_nMIN.Text)
        S.UseUserSurface = CHK_UseUserSurface.Checked
        S.UseWallShear = CHK_UseWallShear.Checked
        S.UseWallVult = CHK_UseWallVult.Checked
        S.UseTensionCrack = CHK_UseTensionCrack.Checked
        S.Crack_Auto = CHK_CrackAuto.Checked
        S.Crack_Depth = CDbl(TXT_CrackDepth.Text)
        S.Crack_FillWithWater = CHK_CrackWater.Checked
        S.xL = CDbl(TXT_xL.Text)
        S.xR = CDbl(TXT_xR.Text)
        S.nX = CInt(TXT_nX.Text)
        S.yB = CDbl(TXT_yB.Text)
        S.yT = CDbl(TXT_yT.Text)
        S.nY = CInt(TXT_nY.Text)
        S.UseSingleCenter = CHK_UseSingleCenter.Checked
        S.Xc = CDbl(TXT_Xc.Text)
        S.Yc = CDbl(TXT_Yc.Text)
        If RB_RsFromSub.Checked Then S.R_StartType = 1 Else S.R_StartType = 0
        S.Rs_FromBot = CDbl(TXT_RsFromBot.Text)
        S.Rs_FromSub = CDbl(TXT_RsFromSub.Text)
        ' With RB_RfBottom checked neither If fires and 0 remains; if both other buttons were
        ' checked, 2 would win because it is tested last.
        S.R_FinType = 0
        If RB_RfStrP.Checked Then S.R_FinType = 1
        If RB_RfEL.Checked Then S.R_FinType = 2
        S.Rf_StrP = CDbl(TXT_RfStrP.Text)
        S.Rf_EL = CDbl(TXT_RfEL.Text)
        S.nR = CInt(TXT_nR.Text)
        S.UseSingleRadius = CHK_UseSingleRadius.Checked
        S.rSingle = CDbl(TXT_rSingle.Text)
        S.IncludeAct = CHK_IncludeAct.Checked
        S.A_act = CDbl(TXT_A_act.Text)
        S.IncludePas = CHK_IncludePas.Checked
        S.A_pas = CDbl(TXT_A_pas.Text)
        S.UseBlockAnalysis = CHK_UseBlockAnalysis.Checked
        S.BL_Ndiv = CInt(TXT_BL_Ndiv.Text)
    End Sub

    ''' <summary>
    ''' Each dependent box follows its switch, e.g. UseTensionCrack on and CrackAuto on leave
    ''' CrackAuto and CrackWater enabled but TXT_CrackDepth disabled, because the depth is then
    ''' found automatically.
    ''' </summary>
    Private Sub EnableControls()
        TXT_CrackDepth.Enabled = CHK_UseTensionCrack.Checked And Not CHK_CrackAuto.Checked
        CHK_CrackAuto.Enabled = CHK_UseTensionCrack.Checked
        CHK_CrackWater.Enabled = CHK_UseTensionCrack.Checked
        TXT_Xc.Enabled = CHK_UseSingleCenter.Checked
        TXT_Yc.Enabled = CHK_UseSingleCenter.Checked
        TXT_RsFromBot.Enabled = RB_RsFromBot.Checked
        TXT_RsFromSub.Enabled = RB_RsFromSub.Checked
        TXT_RfStrP.Enabled = RB_RfStrP.Checked
        TXT_RfEL.Enabled = RB_RfEL.Checked
        TXT_rSingle.Enabled = CHK_UseSingleRadius.Checked
        TXT_A_act.Enabled = CHK_IncludeAct.Checked
        TXT_A_pas.Enabled = CHK_IncludePas.Checked
        TXT_BL_Ndiv.Enabled = CHK_UseBlockAnalysis.Checked
    End Sub

    ''' <summary>
    ''' One handler for all option switches; it recomputes every enabled state rather than only the
    ''' one that changed.
    ''' </summary>
    Private Sub Options_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_UseTensionCrack.CheckedChanged, CHK_CrackAuto.CheckedChanged, CHK_UseSingleCenter.CheckedChanged, RB_RsFromBot.CheckedChanged, RB_RsFromSub.CheckedChanged, RB_RfBottom.CheckedChanged, RB_RfStrP.CheckedChanged, RB_RfEL.CheckedChanged, CHK_UseSingleRadius.CheckedChanged, CHK_IncludeAct.CheckedChanged, CHK_IncludePas.CheckedChanged, CHK_UseBlockAnalysis.CheckedChanged
        EnableControls()
    End Sub

    ''' <summary>
    ''' sender is late-bound, so any control with a Text property works. Failures are thrown as
    ''' exceptions whose message CheckBox1 shows; empty text fails before IsNumeric is tried.
    ''' </summary>
    Private Sub ValidateNumber(ByVal sender As Object)
        If sender.Text.Length = 0 Then Throw New Exception("This is a required field")
        Dim s As String = sender.Text
        Dim IsNum As Boolean = IsNumeric(s)
        If Not IsNum Then Throw New Exception("Enter a numeric value")
    End Sub

    ''' <summary>
    ''' Zero passes; only values below zero fail.
    ''' </summary>
    Private Sub ValidatePositiveNumber(ByVal sender As Object)
        ValidateNumber(sender)
        If CDbl(sender.Text) < 0 Then Throw New Exception("Enter a positive value")
    End Sub

    ''' <summary>Counts (iterations, divisions, slices) must be whole numbers of 1 or more.</summary>
    Private Sub ValidateCount(ByVal sender As Object)
        ValidateNumber(sender)
        ' Examples: 3 passes, 0 fails the lower limit and 2.5 fails the Floor test.
        Dim V As Double = CDbl(sender.Text)
        If V < 1 Or V <> Math.Floor(V) Then Throw New Exception("Enter a whole number of 1 or more")
    End Sub

    Private Sub ValidateAngle(ByVal sender As Object)
        ValidateNumber(sender)
        Dim A As Double = CDbl(sender.Text)
        ' Both ends are excluded: 0 and 90 fail, 45 passes.
        If A <= 0 Or A >= 90 Then Throw New Exception("Enter an angle between 0 and 90 degrees")
    End Sub

    ''' <summary>Runs the check of one box; on failure marks it and returns False.</summary>
    Private Function CheckBox1(ByVal T As System.Windows.Forms.TextBox) As Boolean
        ' The rule is chosen by the identity of the box. The grid coordinates, the single center
        ' and TXT_RfEL fall through to ValidateNumber, so they may be negative.
        Try
            If T Is TXT_nIter Or T Is TXT_nMIN Or T Is TXT_nX Or T Is TXT_nY Or T Is TXT_nR Or T Is TXT_BL_Ndiv Then
                ValidateCount(T)
            ElseIf T Is TXT_A_act Or T Is TXT_A_pas Then
                ValidateAngle(T)
            ElseIf T Is TXT_TOL Or T Is TXT_CrackDepth Or T Is TXT_RsFromBot Or T Is TXT_RsFromSub Or T Is TXT_RfStrP Or T Is TXT_rSingle Then
                ValidatePositiveNumber(T)
            Else
                ValidateNumber(T)
            End If
        Catch ex As Exception
            ErrorProvider1.SetError(T, ex.Message)
            Return False
        End Try
        ' A passing box has any earlier error mark cleared.
        ErrorProvider1.SetError(T, "")
        Return True
    End Function

    ''' <summary>
    ''' The order matters: BTNok_Click stops at the first failing box in this order.
    ''' </summary>
    Private Function AllBoxes() As System.Windows.Forms.TextBox()
        Return New System.Windows.Forms.TextBox() {TXT_nIter, TXT_TOL, TXT_nMIN, TXT_CrackDepth, TXT_xL, TXT_xR, TXT_nX, TXT_yB, TXT_yT, TXT_nY, TXT_Xc, TXT_Yc, TXT_RsFromBot, TXT_RsFromSub, TXT_RfStrP, TXT_RfEL, TXT_nR, TXT_rSingle, TXT_A_act, TXT_A_pas, TXT_BL_Ndiv}
    End Function

    Private Sub TXT_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_nIter.Validating, TXT_TOL.Validating, TXT_nMIN.Validating, TXT_CrackDepth.Validating, TXT_xL.Validating, TXT_xR.Validating, TXT_nX.Validating, TXT_yB.Validating, TXT_yT.Validating, TXT_nY.Validating, TXT_Xc.Validating, TXT_Yc.Validating, TXT_RsFromBot.Validating, TXT_RsFromSub.Validating, TXT_RfStrP.Validating, TXT_RfEL.Validating, TXT_nR.Validating, TXT_rSingle.Validating, TXT_A_act.Validating, TXT_A_pas.Validating, TXT_BL_Ndiv.Validating
        ' Cancelling Validating keeps the focus in the box until its text passes.
        If Not CheckBox1(sender) Then e.Cancel = True
    End Sub

    Private Sub BTNok_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        Dim T As System.Windows.Forms.TextBox
        For Each T In AllBoxes()
            ' AndAlso skips disabled boxes entirely, so a switched-off option may hold any text
            ' and its error mark is neither set nor cleared.
            If T.Enabled AndAlso Not CheckBox1(T) Then
                ' The page holding the faulty box is brought to the front.
                Dim P As System.Windows.Forms.Control = T.Parent
                ' The box may sit in nested containers, so the parents are walked up to the
                ' nearest TabPage.
                While P IsNot Nothing AndAlso Not TypeOf P Is System.Windows.Forms.TabPage
                    P = P.Parent
                End While
                If P IsNot Nothing Then TAB_Options.SelectedTab = CType(P, System.Windows.Forms.TabPage)
                Exit Sub
            End If
        Next
        ' The grid needs its left edge left of its right edge and its bottom below its top.
        If CDbl(TXT_xL.Text) >= CDbl(TXT_xR.Text) Then
            ErrorProvider1.SetError(TXT_xR, "The right X must be greater than the left X")
            TAB_Options.SelectedTab = TP_Center
            Exit Sub
        End If
        If CDbl(TXT_yB.Text) >= CDbl(TXT_yT.Text) Then
            ErrorProvider1.SetError(TXT_yT, "The top Z must be greater than the bottom Z")
            TAB_Options.SelectedTab = TP_Center
            Exit Sub
        End If
        getmyvals = True
        ' DialogResult ends ShowDialog and enables the owner again; control returns to the constructor.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub BTNcancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        ' getmyvals stays False, so the constructor writes nothing back to S.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub
End Class
