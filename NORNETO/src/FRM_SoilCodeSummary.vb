''' <summary>
''' Shows, stage by stage, which soil code a design section is checked with: classical, one
''' code and case (SoilCode_Use), or several user soil codes (UseMultipleCodes with the ticked
''' Mult_Codes). The multiple-code choice can be changed; OK writes it to the stages (and to the
''' second wall's stages). The work is done inside the constructor, so the caller gets back a
''' form that has already been disposed.
''' </summary>
Public Class FRM_SoilCodeSummary
    ''' <summary>
    ''' Set True only by OK.
    ''' </summary>
    Public GetValues As Boolean = False
    Dim nSectionCur As Integer
    Dim nCodes As Integer

    ' Fixed grid columns; one check column per user soil code follows them.
    Const COL_Stage As Integer = 0
    Const COL_Setting As Integer = 1
    Const COL_Multi As Integer = 2
    Const COL_FirstCode As Integer = 3

    ''' <summary>
    ''' Builds the controls and adds them to the localization XML without showing the dialog.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        InitializeComponent()
        InitFormLocale()
        MOD_Localization.AddControlFormToXml(Me, xDoc, node)
    End Sub

    ''' <summary>
    ''' nDS is the design section; with ReadOnlyB the table is only shown and nothing is changed.
    ''' </summary>
    Public Sub New(ByRef nDS As Integer, ByVal ReadOnlyB As Boolean)
        InitializeComponent()
        InitFormLocale()
        nSectionCur = nDS
        nCodes = -1
        If UserSoilCodes IsNot Nothing Then nCodes = UserSoilCodes.GetUpperBound(0)
        Create_TableCols()
        UpdateSummary(DesignSections(nSectionCur))
        If ReadOnlyB Then
            DGR.ReadOnly = True
            BTNOk.Visible = False
            BTNCancel.Text = "Close"
        End If
        ' Blocks until OK or Cancel hides the form. Values are written back only after OK.
        Me.ShowDialog()
        If GetValues Then
            GetStagesCodes()
            ResetCalculatedDesignSection(DesignSections(nSectionCur), False)
        End If
        MyBase.Dispose()
    End Sub

    Private Sub Create_TableCols()
        Dim i As Integer
        DGR.Columns.Clear()
        DGR.Columns.Add("COL_Stage", "Stage")
        DGR.Columns.Add("COL_Setting", "Current setting")
        DGR.Columns(COL_Stage).ReadOnly = True
        DGR.Columns(COL_Stage).Width = 130
        DGR.Columns(COL_Setting).ReadOnly = True
        DGR.Columns(COL_Setting).Width = 220
        Dim CM As New System.Windows.Forms.DataGridViewCheckBoxColumn
        CM.HeaderText = "Multiple"
        CM.Width = 60
        DGR.Columns.Add(CM)
        For i = 0 To nCodes
            Dim CB As New System.Windows.Forms.DataGridViewCheckBoxColumn
            CB.HeaderText = UserSoilCodes(i).Name
            CB.Width = 80
            DGR.Columns.Add(CB)
        Next
    End Sub

    ''' <summary>Text of a stage's code setting, as the side table of the drawing shows it.</summary>
    Private Function SettingText(ByRef ST As ModMain.Stage) As String
        Dim i As Integer
        Dim T As String = ""
        If ST.UseMultipleCodes Then
            If ST.Mult_Codes IsNot Nothing Then
                For i = 0 To Math.Min(ST.Mult_Codes.GetUpperBound(0), nCodes)
                    If ST.Mult_Codes(i) Then
                        If T <> "" Then T &= ", "
                        T &= UserSoilCodes(i).Name
                    End If
                Next
            End If
            Return "Multiple: " & T
        End If
        If ST.SoilCode_Use Then
            Try
                T = SoilCodes(ST.SoilCode_Index).Name
                T &= " / " & SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).Name
            Catch ex As Exception
                ' A code or case index outside the code list shows the indexes only.
                T = "Code " & ST.SoilCode_Index & ", case " & ST.SoilCode_Case
            End Try
            Return T
        End If
        Return "Classical (no code)"
    End Function

    Private Sub UpdateSummary(ByRef DS As MOD_DesignSections.DesignSection)
        Dim i, j, k As Integer
        DGR.Rows.Clear()
        For i = 0 To DS.Stages.GetUpperBound(0)
            k = DGR.Rows.Add()
            DGR.Rows(k).Cells(COL_Stage).Value = CStr(i) & ": " & DS.Stages(i).Name
            DGR.Rows(k).Cells(COL_Setting).Value = SettingText(DS.Stages(i))
            DGR.Rows(k).Cells(COL_Multi).Value = DS.Stages(i).UseMultipleCodes
            For j = 0 To nCodes
                Dim B As Boolean = False
                If DS.Stages(i).Mult_Codes IsNot Nothing Then
                    If j <= DS.Stages(i).Mult_Codes.GetUpperBound(0) Then B = DS.Stages(i).Mult_Codes(j)
                End If
                DGR.Rows(k).Cells(COL_FirstCode + j).Value = B
            Next
        Next
    End Sub

    ''' <summary>
    ''' Writes the multiple-code choice of every row to its stage, sized to the user codes, and
    ''' the same to the second wall's stages when the section has one.
    ''' </summary>
    Private Sub GetStagesCodes()
        Dim i, j As Integer
        With DesignSections(nSectionCur)
            For i = 0 To DGR.Rows.Count - 1
                .Stages(i).UseMultipleCodes = CBool(DGR.Rows(i).Cells(COL_Multi).Value)
                ReDim Preserve .Stages(i).Mult_Codes(nCodes)
                ReDim Preserve .Stages(i).Mult_CodesIsIncluded(nCodes)
                For j = 0 To nCodes
                    .Stages(i).Mult_Codes(j) = CBool(DGR.Rows(i).Cells(COL_FirstCode + j).Value)
                    .Stages(i).Mult_CodesIsIncluded(j) = .Stages(i).Mult_Codes(j)
                Next
                If .UseRightWall And .StagesR IsNot Nothing Then
                    If i <= .StagesR.GetUpperBound(0) Then
                        .StagesR(i).UseMultipleCodes = .Stages(i).UseMultipleCodes
                        .StagesR(i).Mult_Codes = CType(.Stages(i).Mult_Codes.Clone(), Boolean())
                        .StagesR(i).Mult_CodesIsIncluded = CType(.Stages(i).Mult_CodesIsIncluded.Clone(), Boolean())
                    End If
                End If
            Next
        End With
    End Sub

    ''' <summary>A stage checked with multiple codes needs at least one ticked code.</summary>
    Private Function AllValuesValid() As Boolean
        Dim i, j As Integer
        For i = 0 To DGR.Rows.Count - 1
            If CBool(DGR.Rows(i).Cells(COL_Multi).Value) Then
                Dim AnyCode As Boolean = False
                For j = 0 To nCodes
                    If CBool(DGR.Rows(i).Cells(COL_FirstCode + j).Value) Then AnyCode = True
                Next
                If Not AnyCode Then
                    ErrorProvider1.SetError(DGR, "Stage " & i & ": tick at least one soil code")
                    Return False
                End If
            End If
        Next
        ErrorProvider1.SetError(DGR, "")
        Return True
    End Function

    Private Sub DGR_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGR.CurrentCellDirtyStateChanged
        ' Check boxes are committed at once, so the OK check sees the last click.
        If DGR.IsCurrentCellDirty Then DGR.CommitEdit(System.Windows.Forms.DataGridViewDataErrorContexts.Commit)
    End Sub

    Private Sub BTNok_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        DGR.EndEdit()
        If Not AllValuesValid() Then Exit Sub
        GetValues = True
        ' DialogResult ends ShowDialog and enables the owner again; control returns to the constructor.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub BTNcancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub
End Class
