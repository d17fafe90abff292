''' <summary>
''' Editor of one wale beam of a design section: name, wale section, position, angle, unbraced
''' length, axial load, end condition, loading and the stages in which it is active. The dialog runs
''' inside the constructor; WaleBeam is a class, so OK writes straight into the beam the caller
''' passed, and getvals tells the caller whether it did.
''' </summary>
Public Class frm_Walebeam
    ''' <summary>
    ''' Set True only by OK, after the boxes have been validated.
    ''' </summary>
    Public getvals As Boolean = False
    Dim MyWB As MOD_WaleBeams.WaleBeam
    Dim MyWBindex As Integer

    ''' <summary>
    ''' Builds the controls and adds them to the localization XML without showing the dialog.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        InitializeComponent()
        InitFormLocale()
        MOD_Localization.AddControlFormToXml(Me, xDoc, node)
    End Sub

    ''' <summary>
    ''' WB is the beam to edit and iWB its index in the design section's WaleBeams (shown in the
    ''' title).
    ''' </summary>
    Friend Sub New(ByRef WB As MOD_WaleBeams.WaleBeam, ByRef iWB As Integer)
        getvals = False
        InitializeComponent()
        InitFormLocale()
        MyWB = WB
        MyWBindex = iWB
        Me.Text = Me.Text & ": " & CStr(iWB)

        LAB_U_X.Text = GeneralInfo.UnitL
        LAB_U_Z.Text = GeneralInfo.UnitL
        LAB_U_LuserY.Text = GeneralInfo.UnitL
        LAB_U_Nuser.Text = GeneralInfo.UnitF

        ' The option lists follow the codes the beam stores (see SetMyUnbracedLy, SetAxialLoad and
        ' SolvePointLoads / SolveUniformLoads).
        CBX_TypeUnbracedY.Items.Add("Support spacing")
        CBX_TypeUnbracedY.Items.Add("Wall spacing")
        CBX_TypeUnbracedY.Items.Add("User defined")
        CBX_Ntype.Items.Add("No axial load")
        CBX_Ntype.Items.Add("Percent of support force")
        CBX_Ntype.Items.Add("User defined")
        CBX_BaseType.Items.Add("Simple span")
        CBX_BaseType.Items.Add("Cantilevered end")
        CBX_BaseType.Items.Add("Both ends fixed")
        Dim i As Integer
        Try
            For i = 0 To WaleSections.GetUpperBound(0)
                CBX_Section.Items.Add(i & ": " & WaleSections(i).Name)
            Next
        Catch ex As Exception
        End Try

        UpdateWaleBeamForm(MyWB)
        Me.ShowDialog()
        If getvals Then
            GetWaleBeam(MyWB)
            Try
                MOD_DesignSections.UpdateBitmapsNow(DesignSections, False, nDesignSection)
                MOD_DesignSections.ExamineAllLinks(nDesignSection, DesignSections)
            Catch ex As Exception
            End Try
        End If
        MyBase.Dispose()
    End Sub

    Private Sub UpdateWaleBeamForm(ByRef W As MOD_WaleBeams.WaleBeam)
        Dim i As Integer
        TXT_Name.Text = W.Name
        Try : CBX_Section.SelectedIndex = W.Index : Catch ex As Exception : CBX_Section.SelectedIndex = -1 : End Try
        TXT_X.Text = W.x
        TXT_Z.Text = W.z
        TXT_Angle.Text = W.Angle
        Try : CBX_TypeUnbracedY.SelectedIndex = W.TypeUnbracedY : Catch ex As Exception : CBX_TypeUnbracedY.SelectedIndex = 0 : End Try
        TXT_LuserY.Text = W.LuserY
        Try : CBX_Ntype.SelectedIndex = CInt(W.Ntype) : Catch ex As Exception : CBX_Ntype.SelectedIndex = 0 : End Try
        TXT_Npercent.Text = W.Npercent
        TXT_Nuser.Text = W.Nuser
        Try : CBX_BaseType.SelectedIndex = W.BaseType : Catch ex As Exception : CBX_BaseType.SelectedIndex = 0 : End Try
        CHK_IsPointLoad.Checked = W.IsPointLoad
        DGR_Stages.Rows.Clear()
        Try
            For i = 0 To W.IsActive.GetUpperBound(0)
                DGR_Stages.Rows.Add(i, W.IsActive(i))
            Next
        Catch ex As Exception
        End Try
        EnableBoxes()
    End Sub

    ''' <summary>
    ''' The user length is typed only for a user-defined Ly, the percentage only for a percentage
    ''' axial load and the axial force only for a user axial load.
    ''' </summary>
    Private Sub EnableBoxes()
        TXT_LuserY.Enabled = (CBX_TypeUnbracedY.SelectedIndex = 2)
        TXT_Npercent.Enabled = (CBX_Ntype.SelectedIndex = 1)
        TXT_Nuser.Enabled = (CBX_Ntype.SelectedIndex = 2)
    End Sub

    Private Sub CBX_Options_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBX_TypeUnbracedY.SelectedIndexChanged, CBX_Ntype.SelectedIndexChanged
        EnableBoxes()
    End Sub

    Private Sub GetWaleBeam(ByRef W As MOD_WaleBeams.WaleBeam)
        Dim i As Integer
        W.Name = TXT_Name.Text
        If CBX_Section.SelectedIndex >= 0 Then W.Index = CBX_Section.SelectedIndex
        W.x = CDbl(TXT_X.Text)
        W.z = CDbl(TXT_Z.Text)
        W.Angle = CDbl(TXT_Angle.Text)
        W.TypeUnbracedY = Math.Max(CBX_TypeUnbracedY.SelectedIndex, 0)
        W.LuserY = CDbl(TXT_LuserY.Text)
        W.Ntype = Math.Max(CBX_Ntype.SelectedIndex, 0)
        W.Npercent = CDbl(TXT_Npercent.Text)
        W.Nuser = CDbl(TXT_Nuser.Text)
        W.BaseType = Math.Max(CBX_BaseType.SelectedIndex, 0)
        W.IsPointLoad = CHK_IsPointLoad.Checked
        Try
            For i = 0 To Math.Min(W.IsActive.GetUpperBound(0), DGR_Stages.Rows.Count - 1)
                W.IsActive(i) = CBool(DGR_Stages.Item(1, i).Value)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Handling this event stops the grid from showing its default error dialog.
    ''' </summary>
    Private Sub DGR_Stages_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DGR_Stages.DataError
    End Sub

    Private Sub ValidateNumber(ByVal sender As Object)
        If sender.Text.Length = 0 Then Throw New Exception("This is a required field")
        Dim s As String = sender.Text
        If Not IsNumeric(s) Then Throw New Exception("Enter a numeric value")
    End Sub

    Private Sub ValidatePositiveNumber(ByVal sender As Object)
        ValidateNumber(sender)
        If CDbl(sender.Text) < 0 Then Throw New Exception("Enter a positive value")
    End Sub

    ''' <summary>
    ''' The percentage of the support force lies between 0 and 100.
    ''' </summary>
    Private Sub ValidatePercent(ByVal sender As Object)
        ValidatePositiveNumber(sender)
        If CDbl(sender.Text) > 100 Then Throw New Exception("Enter a value between 0 and 100")
    End Sub

    Private Sub CheckBox(ByVal sender As Object)
        If sender Is TXT_Npercent Then
            ValidatePercent(sender)
        ElseIf sender Is TXT_LuserY Then
            ValidatePositiveNumber(sender)
        Else
            ValidateNumber(sender)
        End If
    End Sub

    Private Sub TXT_Number_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_X.Validating, TXT_Z.Validating, TXT_Angle.Validating, TXT_LuserY.Validating, TXT_Npercent.Validating, TXT_Nuser.Validating
        Try
            CheckBox(sender)
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Number_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_X.Validated, TXT_Z.Validated, TXT_Angle.Validated, TXT_LuserY.Validated, TXT_Npercent.Validated, TXT_Nuser.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub

    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        Dim B As Object
        For Each B In New Object() {TXT_X, TXT_Z, TXT_Angle, TXT_LuserY, TXT_Npercent, TXT_Nuser}
            Try
                CheckBox(B)
            Catch ex As Exception
                ErrorProvider1.SetError(B, ex.Message)
                Exit Sub
            End Try
        Next
        ' Ends the edit of a ticked stage cell so its value is in the grid.
        DGR_Stages.EndEdit()
        getvals = True
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub BTNCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        getvals = False
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub
End Class
