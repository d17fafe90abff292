''' <summary>
''' Editor of one soil nail facing of a design section: name, facing section (a slab section), the
''' side of the nail heads the facing lies on, permanence, activation mode and per stage the
''' activation, whether the facing counts in the shear capacity and the custom elevation. The
''' dialog runs inside the constructor; SoilNailFacing is a class, so OK writes straight into
''' DesignSections(parent).SoilNailFacings(n). GetVals tells the caller whether it did.
''' </summary>
Public Class FRM_SoilNailFacing
    ''' <summary>
    ''' Set True only by OK.
    ''' </summary>
    Public GetVals As Boolean = False
    Dim nSectionCur As Integer
    Dim StageCur As Integer
    Dim MyF As MOD_SlopeStabl.SoilNailFacing
    ''' <summary>
    ''' True when the caller opens the dialog for a facing it has just added (shown in the title).
    ''' </summary>
    Dim IsNewFacing As Boolean

    ''' <summary>
    ''' Builds the controls and adds them to the localization XML without showing the dialog.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        InitializeComponent()
        InitFormLocale()
        MOD_Localization.AddControlFormToXml(Me, xDoc, node)
    End Sub

    ''' <summary>
    ''' n is the facing, MyN the stage selected in the stage table and nSection the design section.
    ''' </summary>
    Public Sub New(ByRef n As Integer, ByRef MyN As Integer, ByRef nSection As Integer, ByVal NewFacing As Boolean)
        GetVals = False
        InitializeComponent()
        InitFormLocale()
        nSectionCur = MOD_DesignSections.GetMyDSparent(DesignSections, nSection)
        StageCur = MyN
        IsNewFacing = NewFacing
        MyF = DesignSections(nSectionCur).SoilNailFacings(n)
        If IsNewFacing Then
            Me.Text = "New " & Me.Text & ": " & CStr(n)
        Else
            Me.Text = Me.Text & ": " & CStr(n)
        End If
        Col_EL.HeaderText = Col_EL.HeaderText & " (" & GeneralInfo.UnitL & ")"
        ' 0: the facing is built with the stages in which it is active; 1: it is built down to the
        ' custom elevation of each stage.
        CBX_ActivationType.Items.Add("By stage")
        CBX_ActivationType.Items.Add("By custom elevation")
        Dim i As Integer
        ' The facing section is one of the slab sections.
        Try
            For i = 0 To Slabs.GetUpperBound(0)
                CBX_Slab.Items.Add(i & ": " & Slabs(i).Name)
            Next
        Catch ex As Exception
        End Try

        UpdateFacingForm(MyF)
        Me.ShowDialog()
        If GetVals Then
            GetFacing(MyF)
            Try
                MOD_DesignSections.UpdateBitmapsNow(DesignSections, False, nSectionCur)
                MOD_DesignSections.ExamineAllLinks(nSectionCur, DesignSections)
            Catch ex As Exception
            End Try
        End If
        MyBase.Dispose()
    End Sub

    Private Sub UpdateFacingForm(ByRef F As MOD_SlopeStabl.SoilNailFacing)
        Dim i As Integer
        TXT_Name.Text = F.Name
        Try : CBX_Slab.SelectedIndex = F.SlabIndex : Catch ex As Exception : CBX_Slab.SelectedIndex = -1 : End Try
        CHK_ReferenceRight.Checked = F.ReferenceRight
        CHK_IsPermanent.Checked = F.IsPermanent
        Try : CBX_ActivationType.SelectedIndex = F.ActivationType : Catch ex As Exception : CBX_ActivationType.SelectedIndex = 0 : End Try
        DGR_Stages.Rows.Clear()
        Try
            For i = 0 To F.IsActive.GetUpperBound(0)
                DGR_Stages.Rows.Add(i, F.IsActive(i), F.IncludeInShearCap(i), F.CustomEL(i))
            Next
            If StageCur >= 0 And StageCur < DGR_Stages.Rows.Count Then
                DGR_Stages.CurrentCell = DGR_Stages.Item(1, StageCur)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A new facing section or side moves the drawn face of the facing, so its drawing and
    ''' reinforcement lines are rebuilt from the nail line.
    ''' </summary>
    Private Sub GetFacing(ByRef F As MOD_SlopeStabl.SoilNailFacing)
        Dim i As Integer
        Dim OldSlab As Integer = F.SlabIndex
        Dim OldRight As Boolean = F.ReferenceRight
        F.Name = TXT_Name.Text
        If CBX_Slab.SelectedIndex >= 0 Then F.SlabIndex = CBX_Slab.SelectedIndex
        F.ReferenceRight = CHK_ReferenceRight.Checked
        F.IsPermanent = CHK_IsPermanent.Checked
        F.ActivationType = Math.Max(CBX_ActivationType.SelectedIndex, 0)
        Try
            For i = 0 To Math.Min(F.IsActive.GetUpperBound(0), DGR_Stages.Rows.Count - 1)
                F.IsActive(i) = CBool(DGR_Stages.Item(1, i).Value)
                F.IncludeInShearCap(i) = CBool(DGR_Stages.Item(2, i).Value)
                F.CustomEL(i) = CDbl(DGR_Stages.Item(3, i).Value)
            Next
        Catch ex As Exception
        End Try
        If F.SlabIndex <> OldSlab Or F.ReferenceRight <> OldRight Then
            Try
                F.GenerateDrawingLine()
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub DGR_Stages_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DGR_Stages.DataError
    End Sub

    ''' <summary>
    ''' The custom elevation must be a number.
    ''' </summary>
    Private Sub DGR_Stages_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles DGR_Stages.CellValidating
        If e.ColumnIndex <> 3 Then Exit Sub
        Dim s As String = CStr(e.FormattedValue)
        Dim msg As String = ""
        If s.Length = 0 Or Not IsNumeric(s) Then msg = "Enter a numeric value"
        DGR_Stages.Rows(e.RowIndex).ErrorText = msg
        If msg <> "" Then e.Cancel = True
    End Sub

    Private Sub TXT_Name_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Name.Validating
        If TXT_Name.Text.Trim.Length = 0 Then
            e.Cancel = True
            ErrorProvider1.SetError(TXT_Name, "This is a required field")
        End If
    End Sub

    Private Sub TXT_Name_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Name.Validated
        ErrorProvider1.SetError(TXT_Name, "")
    End Sub

    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        If TXT_Name.Text.Trim.Length = 0 Then
            ErrorProvider1.SetError(TXT_Name, "This is a required field")
            Exit Sub
        End If
        If Not DGR_Stages.EndEdit() Then Exit Sub
        GetVals = True
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub BTNCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        GetVals = False
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub
End Class
