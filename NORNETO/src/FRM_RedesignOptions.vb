''' <summary>
''' Limits of the automatic redesign of a design section (DesignSections(n).DEEP_RED(0), read by the
''' support, slab, tieback, wall and toe redesign solvers). Section sizes, thicknesses, spacings and
''' steps are in the project's small length unit (UnitD), tieback lengths and the toe step in the
''' length unit (UnitL), as Reset_RedesignParameters sets them.
''' </summary>
Public Class FRM_RedesignOptions

    ''' <summary>
    ''' Index of the design section being edited. Only the second constructor sets it; it is used
    ''' again when the limits are written back after the dialog closes.
    ''' </summary>
    Private nDES As Integer
    ''' <summary>
    ''' Working copy; DEEP_RED(0) is replaced by it only on OK.
    ''' </summary>
    Private RED As MOD_Redesign.DEEP_Redesign
    ''' <summary>
    ''' Set to True only by OK, and only after GetValues succeeds. The constructor reads it once
    ''' ShowDialog returns, so Cancel or closing the window leaves it False and DEEP_RED(0) is not
    ''' touched.
    ''' </summary>
    Private GetValsB As Boolean = False

    ''' <summary>
    ''' This constructor builds and localizes the controls and hands the form to AddControlFormToXml
    ''' with the given document and node. It sets no section index, loads no limits and never calls
    ''' ShowDialog.
    ''' </summary>
    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()
        AddControlFormToXml(Me, xDoc, node)

    End Sub

    ''' <summary>
    ''' Shows the redesign limits of design section nDS modally. On OK they are written to
    ''' DesignSections(nDS).DEEP_RED(0); Cancel leaves them as they were.
    ''' </summary>
    Public Sub New(ByRef nDS As Integer)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()

        nDES = nDS
        RED = DesignSections(nDES).DEEP_RED(0)
        ' Unit suffixes are added once per form instance. Calling SetUnitLabels again on the same
        ' form would append a second suffix.
        SetUnitLabels(DesignSections(nDES).ProjectInfo)
        ' The bar lists must be filled before Update_RedesignItems, because SelectBar can only
        ' find a stored bar name among items that already exist.
        FillRebarLists()
        Update_RedesignItems(RED)

        ' The constructor blocks here until OK or Cancel hides the modal form, then continues with
        ' the write-back check.
        ShowDialog()

        If GetValsB Then
            DesignSections(nDES).DEEP_RED(0) = RED
        End If
    End Sub

    ''' <summary>
    ''' Appends the unit in brackets to each label, so a label Dmax becomes "Dmax (" &amp; UnitD
    ''' &amp; ")".
    ''' </summary>
    Private Sub SetUnitLabels(ByRef MyI As ProjectInformation)
        ' These 18 boxes take the small length unit. TXT_Toe_FS is in neither array, so the factor
        ' of safety gets no unit.
        Dim TXT_D() As Elegant.Ui.TextBox = {TXT_STR_Dminus, TXT_STR_Dplus, TXT_STR_DPmin, TXT_STR_DPmax, TXT_STR_DPs, TXT_STR_Tpmin, TXT_STR_Tpmax, TXT_STR_TP_DT,
                                             TXT_TB_DX, TXT_SLB_Dmax, TXT_SLB_DSslab, TXT_SLB_Smin, TXT_SLB_Smax, TXT_SLB_DS,
                                             TXT_WL_SLW_Dmax, TXT_WL_SLW_DT, TXT_WL_SP_Dminus, TXT_WL_SP_Dplus}
        ' These four boxes, the tieback lengths and steps and the toe step, take the length unit.
        Dim TXT_L() As Elegant.Ui.TextBox = {TXT_TB_Lmin, TXT_TB_Lmax, TXT_TB_DL, TXT_Toe_DL}
        For Each T As Elegant.Ui.TextBox In TXT_D
            T.LabelText = T.LabelText & " (" & MyI.UnitD & ")"
        Next
        For Each T As Elegant.Ui.TextBox In TXT_L
            T.LabelText = T.LabelText & " (" & MyI.UnitL & ")"
        Next
    End Sub

    ''' <summary>
    ''' The bar lists hold the rebar database names (MOD_Concrete.Rebars).
    ''' </summary>
    Private Sub FillRebarLists()
        ' Each item position in these lists equals its index in MOD_Concrete.Rebars. GetValues
        ' relies on this when it maps SelectedIndex back to a bar.
        Dim CB() As Elegant.Ui.ComboBox = {CBX_SLB_MinBar, CBX_SLB_MaxBar, CBX_WL_MinBar, CBX_WL_MaxBar}
        For Each C As Elegant.Ui.ComboBox In CB
            C.Items.Clear()
            ' If Rebars is Nothing, GetUpperBound throws and this box stays empty. The loop then
            ' goes on to the next combo box.
            Try
                For i As Integer = 0 To MOD_Concrete.Rebars.GetUpperBound(0)
                    C.Items.Add(MOD_Concrete.Rebars(i).Name)
                Next
            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Selection is cleared first, so a bar with no name, or with a name not in the list, leaves
    ''' the box unselected. The match ignores case, and the first matching item wins.
    ''' </summary>
    Private Sub SelectBar(ByRef C As Elegant.Ui.ComboBox, ByRef B As MOD_Concrete.Rebar)
        Dim i As Integer
        C.SelectedIndex = -1
        If B.Name Is Nothing Then Exit Sub
        For i = 0 To C.Items.Count - 1
            If StrComp(C.Items(i).ToString, B.Name, CompareMethod.Text) = 0 Then
                C.SelectedIndex = i
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Copies every stored limit into its control, with numbers shown through implicit conversion
    ''' to text.
    ''' </summary>
    Private Sub Update_RedesignItems(ByRef R As MOD_Redesign.DEEP_Redesign)
        CHK_STR_KeepSame.Checked = R.STR_KeepSame
        TXT_STR_Dminus.Text = R.STR_Dminus
        TXT_STR_Dplus.Text = R.STR_Dplus
        TXT_STR_DPmin.Text = R.STR_DPmin
        TXT_STR_DPmax.Text = R.STR_DPmax
        TXT_STR_DPs.Text = R.STR_DPs
        TXT_STR_Tpmin.Text = R.STR_Tpmin
        TXT_STR_Tpmax.Text = R.STR_Tpmax
        TXT_STR_TP_DT.Text = R.STR_TP_DT

        TXT_TB_Lmin.Text = R.TB_Lmin
        TXT_TB_Lmax.Text = R.TB_Lmax
        TXT_TB_DL.Text = R.TB_DL
        TXT_TB_DX.Text = R.TB_DX

        CHK_Use_Toe_FS.Checked = R.Use_Toe_FS
        TXT_Toe_FS.Text = R.Toe_FS
        TXT_Toe_DL.Text = R.Toe_DL

        CHK_SLB_Increase.Checked = R.SLB_Increase
        TXT_SLB_Dmax.Text = R.SLB_Dmax
        TXT_SLB_DSslab.Text = R.SLB_DSslab
        TXT_SLB_Smin.Text = R.SLB_Smin
        TXT_SLB_Smax.Text = R.SLB_Smax
        TXT_SLB_DS.Text = R.SLB_DS
        SelectBar(CBX_SLB_MinBar, R.SLB_MinBar)
        SelectBar(CBX_SLB_MaxBar, R.SLB_MaxBar)

        CHK_WL_SLW_Increase.Checked = R.WL_SLW_Increase
        TXT_WL_SLW_Dmax.Text = R.WL_SLW_Dmax
        TXT_WL_SLW_DT.Text = R.WL_SLW_DT
        SelectBar(CBX_WL_MinBar, R.WL_MinBar)
        SelectBar(CBX_WL_MaxBar, R.WL_MaxBar)

        CHK_WL_SP_KeepWithinLimits.Checked = R.WL_SP_KeepWithinLimits
        TXT_WL_SP_Dminus.Text = R.WL_SP_Dminus
        TXT_WL_SP_Dplus.Text = R.WL_SP_Dplus
        CHK_WL_SH_KeepSameMan.Checked = R.WL_SH_KeepSameMan

        ' Setting Checked raises CheckedChanged only when the value actually changes. This final
        ' call makes the enabled states match the flags in every case.
        EnableItems()
    End Sub

    ''' <summary>
    ''' Limits that a flag switches off are greyed out while the flag is clear.
    ''' </summary>
    Private Sub EnableItems()
        ' The structural size limits can only be edited while KeepSame is checked.
        TXT_STR_Dminus.Enabled = CHK_STR_KeepSame.Checked
        TXT_STR_Dplus.Enabled = CHK_STR_KeepSame.Checked
        TXT_Toe_FS.Enabled = CHK_Use_Toe_FS.Checked
        TXT_Toe_DL.Enabled = CHK_Use_Toe_FS.Checked
        TXT_SLB_Dmax.Enabled = CHK_SLB_Increase.Checked
        TXT_SLB_DSslab.Enabled = CHK_SLB_Increase.Checked
        TXT_WL_SLW_Dmax.Enabled = CHK_WL_SLW_Increase.Checked
        TXT_WL_SLW_DT.Enabled = CHK_WL_SLW_Increase.Checked
        TXT_WL_SP_Dminus.Enabled = CHK_WL_SP_KeepWithinLimits.Checked
        TXT_WL_SP_Dplus.Enabled = CHK_WL_SP_KeepWithinLimits.Checked
    End Sub

    ''' <summary>
    ''' A single handler covers all five flags, because EnableItems recomputes every dependent box
    ''' at once.
    ''' </summary>
    Private Sub CHK_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_STR_KeepSame.CheckedChanged, CHK_Use_Toe_FS.CheckedChanged,
                                                                CHK_SLB_Increase.CheckedChanged, CHK_WL_SLW_Increase.CheckedChanged, CHK_WL_SP_KeepWithinLimits.CheckedChanged
        EnableItems()
    End Sub

#Region "Validation"
    ''' <summary>
    ''' Throws with a message that the caller shows through ErrorProvider1.
    ''' </summary>
    Private Sub ValidatePositiveNumber(ByVal sender As Object)
        ' The sender is used late-bound, so any control with a Text property works. Empty text is
        ' reported before the numeric test.
        If sender.Text.Length = 0 Then
            Throw New Exception("This is a required field")
        End If
        Dim tmp_string As String = sender.Text
        If IsNumeric(tmp_string) = False Then
            Throw New Exception("Enter a numeric value")
        End If
        ' Zero is accepted and only negative values fail, so "0" passes and "-1" throws.
        If CDbl(tmp_string) < 0 Then
            Throw New Exception("Enter a positive value")
        End If
    End Sub

    ''' <summary>
    ''' All 23 limit boxes share this check, including TXT_Toe_FS, even though it carries no unit.
    ''' </summary>
    Private Sub TXT_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_STR_Dminus.Validating, TXT_STR_Dplus.Validating, TXT_STR_DPmin.Validating, TXT_STR_DPmax.Validating,
                                                                TXT_STR_DPs.Validating, TXT_STR_Tpmin.Validating, TXT_STR_Tpmax.Validating, TXT_STR_TP_DT.Validating,
                                                                TXT_TB_Lmin.Validating, TXT_TB_Lmax.Validating, TXT_TB_DL.Validating, TXT_TB_DX.Validating,
                                                                TXT_Toe_FS.Validating, TXT_Toe_DL.Validating,
                                                                TXT_SLB_Dmax.Validating, TXT_SLB_DSslab.Validating, TXT_SLB_Smin.Validating, TXT_SLB_Smax.Validating, TXT_SLB_DS.Validating,
                                                                TXT_WL_SLW_Dmax.Validating, TXT_WL_SLW_DT.Validating, TXT_WL_SP_Dminus.Validating, TXT_WL_SP_Dplus.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            ' Cancelling keeps focus in the box until a valid value is entered.
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_STR_Dminus.Validated, TXT_STR_Dplus.Validated, TXT_STR_DPmin.Validated, TXT_STR_DPmax.Validated,
                                                                TXT_STR_DPs.Validated, TXT_STR_Tpmin.Validated, TXT_STR_Tpmax.Validated, TXT_STR_TP_DT.Validated,
                                                                TXT_TB_Lmin.Validated, TXT_TB_Lmax.Validated, TXT_TB_DL.Validated, TXT_TB_DX.Validated,
                                                                TXT_Toe_FS.Validated, TXT_Toe_DL.Validated,
                                                                TXT_SLB_Dmax.Validated, TXT_SLB_DSslab.Validated, TXT_SLB_Smin.Validated, TXT_SLB_Smax.Validated, TXT_SLB_DS.Validated,
                                                                TXT_WL_SLW_Dmax.Validated, TXT_WL_SLW_DT.Validated, TXT_WL_SP_Dminus.Validated, TXT_WL_SP_Dplus.Validated
        ' Clears the message that a failed Validating put on the same box.
        ErrorProvider1.SetError(sender, "")
    End Sub
#End Region

    ''' <summary>
    ''' Reads every box into the working copy. A value that does not parse stops OK with its message.
    ''' </summary>
    Private Function GetValues() As Boolean
        ' Holds the box currently being checked, so that the Catch can attach the error and the
        ' label to the field that failed.
        Dim Failed As Object = Nothing
        Try
            ' Boxes greyed out by a cleared flag are still checked and stored, so they too must
            ' hold a non-negative number before OK is accepted. Fields assigned before a failure
            ' stay changed in RED, but a later successful OK reassigns all of them.
            Failed = TXT_STR_Dminus : ValidatePositiveNumber(Failed) : RED.STR_Dminus = CDbl(TXT_STR_Dminus.Text)
            Failed = TXT_STR_Dplus : ValidatePositiveNumber(Failed) : RED.STR_Dplus = CDbl(TXT_STR_Dplus.Text)
            Failed = TXT_STR_DPmin : ValidatePositiveNumber(Failed) : RED.STR_DPmin = CDbl(TXT_STR_DPmin.Text)
            Failed = TXT_STR_DPmax : ValidatePositiveNumber(Failed) : RED.STR_DPmax = CDbl(TXT_STR_DPmax.Text)
            Failed = TXT_STR_DPs : ValidatePositiveNumber(Failed) : RED.STR_DPs = CDbl(TXT_STR_DPs.Text)
            Failed = TXT_STR_Tpmin : ValidatePositiveNumber(Failed) : RED.STR_Tpmin = CDbl(TXT_STR_Tpmin.Text)
            Failed = TXT_STR_Tpmax : ValidatePositiveNumber(Failed) : RED.STR_Tpmax = CDbl(TXT_STR_Tpmax.Text)
            Failed = TXT_STR_TP_DT : ValidatePositiveNumber(Failed) : RED.STR_TP_DT = CDbl(TXT_STR_TP_DT.Text)
            RED.STR_KeepSame = CHK_STR_KeepSame.Checked

            Failed = TXT_TB_Lmin : ValidatePositiveNumber(Failed) : RED.TB_Lmin = CDbl(TXT_TB_Lmin.Text)
            Failed = TXT_TB_Lmax : ValidatePositiveNumber(Failed) : RED.TB_Lmax = CDbl(TXT_TB_Lmax.Text)
            Failed = TXT_TB_DL : ValidatePositiveNumber(Failed) : RED.TB_DL = CDbl(TXT_TB_DL.Text)
            Failed = TXT_TB_DX : ValidatePositiveNumber(Failed) : RED.TB_DX = CDbl(TXT_TB_DX.Text)

            Failed = TXT_Toe_FS : ValidatePositiveNumber(Failed) : RED.Toe_FS = CDbl(TXT_Toe_FS.Text)
            Failed = TXT_Toe_DL : ValidatePositiveNumber(Failed) : RED.Toe_DL = CDbl(TXT_Toe_DL.Text)
            RED.Use_Toe_FS = CHK_Use_Toe_FS.Checked

            Failed = TXT_SLB_Dmax : ValidatePositiveNumber(Failed) : RED.SLB_Dmax = CDbl(TXT_SLB_Dmax.Text)
            Failed = TXT_SLB_DSslab : ValidatePositiveNumber(Failed) : RED.SLB_DSslab = CDbl(TXT_SLB_DSslab.Text)
            Failed = TXT_SLB_Smin : ValidatePositiveNumber(Failed) : RED.SLB_Smin = CDbl(TXT_SLB_Smin.Text)
            Failed = TXT_SLB_Smax : ValidatePositiveNumber(Failed) : RED.SLB_Smax = CDbl(TXT_SLB_Smax.Text)
            Failed = TXT_SLB_DS : ValidatePositiveNumber(Failed) : RED.SLB_DS = CDbl(TXT_SLB_DS.Text)
            RED.SLB_Increase = CHK_SLB_Increase.Checked
            ' A bar is replaced only when one is selected. With no selection, RED keeps its
            ' earlier bar.
            If CBX_SLB_MinBar.SelectedIndex >= 0 Then RED.SLB_MinBar = MOD_Concrete.Rebars(CBX_SLB_MinBar.SelectedIndex)
            If CBX_SLB_MaxBar.SelectedIndex >= 0 Then RED.SLB_MaxBar = MOD_Concrete.Rebars(CBX_SLB_MaxBar.SelectedIndex)

            Failed = TXT_WL_SLW_Dmax : ValidatePositiveNumber(Failed) : RED.WL_SLW_Dmax = CDbl(TXT_WL_SLW_Dmax.Text)
            Failed = TXT_WL_SLW_DT : ValidatePositiveNumber(Failed) : RED.WL_SLW_DT = CDbl(TXT_WL_SLW_DT.Text)
            RED.WL_SLW_Increase = CHK_WL_SLW_Increase.Checked
            If CBX_WL_MinBar.SelectedIndex >= 0 Then RED.WL_MinBar = MOD_Concrete.Rebars(CBX_WL_MinBar.SelectedIndex)
            If CBX_WL_MaxBar.SelectedIndex >= 0 Then RED.WL_MaxBar = MOD_Concrete.Rebars(CBX_WL_MaxBar.SelectedIndex)

            Failed = TXT_WL_SP_Dminus : ValidatePositiveNumber(Failed) : RED.WL_SP_Dminus = CDbl(TXT_WL_SP_Dminus.Text)
            Failed = TXT_WL_SP_Dplus : ValidatePositiveNumber(Failed) : RED.WL_SP_Dplus = CDbl(TXT_WL_SP_Dplus.Text)
            RED.WL_SP_KeepWithinLimits = CHK_WL_SP_KeepWithinLimits.Checked
            RED.WL_SH_KeepSameMan = CHK_WL_SH_KeepSameMan.Checked
        Catch ex As Exception
            ' Failed is the text box whose check or CDbl threw. LabelText is read late-bound, so
            ' the message names that field, for example "Dmax (in): Enter a positive value".
            ErrorProvider1.SetError(Failed, ex.Message)
            MsgBox(Failed.LabelText & ": " & ex.Message, MsgBoxStyle.OkOnly, "DEEP: Redesign options")
            Return False
        End Try
        Return True
    End Function

    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        ' On failure the dialog stays open, so the user can correct the field named in the
        ' message.
        If GetValues() = False Then Exit Sub
        GetValsB = True
        ' Setting DialogResult on a modal form ends ShowDialog, which returns control to the
        ' constructor.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub BTNCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        ' Reset explicitly so that a Cancel after an earlier OK attempt does not trigger a
        ' write-back.
        GetValsB = False
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub InitFormLocale()
        ' Delegates to the shared localization routine for this form.
        MOD_Localization.InitFormLocale(Me)
    End Sub

End Class
