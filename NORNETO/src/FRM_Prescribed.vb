''' <summary>
''' Edits one prescribed condition of a wall: the wall, the elevation, its kind (iDIR 1 a horizontal
''' displacement, 2 a rotation in degrees, 3 a moment), whether the value is relative (Type 0) or
''' absolute (Type 1), the value and the stages in which it acts. The dialog runs inside the
''' constructor; the caller reads getValues afterwards (True only after OK). The condition is
''' DesignSections(parent).PrescribedLoads(n); after OK its wall and elevation are also returned in
''' Windex and Z.
''' </summary>
Public Class FRM_Prescribed
    ''' <summary>
    ''' Set True only by OK, after all boxes validated.
    ''' </summary>
    Public getValues As Boolean = False
    Dim nSectionCur As Integer
    Dim StageCur As Integer
    Dim MyPindex As Integer

    ''' <summary>
    ''' Builds the controls and adds them to the localization XML without showing the dialog.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        InitializeComponent()
        InitFormLocale()
        MOD_Localization.AddControlFormToXml(Me, xDoc, node)
    End Sub

    ''' <summary>
    ''' n is the prescribed condition, MyStage the current stage, Windex and Z its wall and
    ''' elevation (returned changed after OK) and nSection the design section.
    ''' </summary>
    Public Sub New(ByRef n As Integer, ByRef MyStage As Integer, ByRef Windex As Integer, ByRef Z As Double, ByRef nSection As Integer)
        InitializeComponent()
        InitFormLocale()
        nSectionCur = MOD_DesignSections.GetMyDSparent(DesignSections, nSection)
        StageCur = MyStage
        MyPindex = n

        LAB_UL1.Text = GeneralInfo.UnitL
        Me.Text = Me.Text & ": " & CStr(MyPindex) & ", Stage: " & CStr(StageCur)
        For i As Integer = 0 To DesignSections(nSectionCur).MyWall.GetUpperBound(0)
            CBX_Wall.Items.Add(i & ": " & DesignSections(nSectionCur).MyWall(i).Name)
        Next

        UpdatePrescribedForm(DesignSections(nSectionCur).PrescribedLoads(MyPindex))

        ' Blocks until OK or Cancel hides the form. The condition is written back only after OK.
        Me.ShowDialog()
        If getValues Then
            GetPrescribed(DesignSections(nSectionCur).PrescribedLoads(MyPindex))
            Windex = DesignSections(nSectionCur).PrescribedLoads(MyPindex).WallIndex
            Z = DesignSections(nSectionCur).PrescribedLoads(MyPindex).Z
            Call UpdateBitmapsNow(DesignSections, False, nSectionCur)
            Call ExamineAllLinks(nSectionCur, DesignSections)
        End If
        MyBase.Dispose()
    End Sub

    Private Sub UpdatePrescribedForm(ByRef P As MOD_PrescribedConditions.PrescribedLoad)
        Dim i, nSt As Integer
        Try
            CBX_Wall.SelectedIndex = Math.Max(P.WallIndex, 0)
        Catch ex As Exception
            CBX_Wall.SelectedIndex = 0
        End Try
        TXT_Z.Text = CStr(P.Z)
        Select Case P.iDIR
            Case 2
                RB_Rot.Checked = True
            Case 3
                RB_Load.Checked = True
            Case Else
                RB_Disp.Checked = True
        End Select
        If P.Type = 1 Then RB_Abs.Checked = True Else RB_Rel.Checked = True
        TXT_VAL.Text = CStr(P.VAL)
        ' Row i of the grid is stage i.
        nSt = DesignSections(nSectionCur).Stages.GetUpperBound(0)
        DGR_ACT.Rows.Clear()
        DGR_ACT.Rows.Add(nSt + 1)
        For i = 0 To nSt
            DGR_ACT.Rows(i).HeaderCell.Value = CStr(i)
            Try
                If P.IsActive(i) Then DGR_ACT(0, i).Value = "1" Else DGR_ACT(0, i).Value = "0"
            Catch ex As Exception
                DGR_ACT(0, i).Value = "0"
            End Try
        Next
        UpdateValueUnit()
    End Sub

    Private Sub GetPrescribed(ByRef P As MOD_PrescribedConditions.PrescribedLoad)
        Dim i, nSt As Integer
        Dim W As ModMain.Wall
        P.WallIndex = CBX_Wall.SelectedIndex
        W = DesignSections(nSectionCur).MyWall(P.WallIndex)
        ' The condition acts at the wall centre line, as when it is added.
        P.X = W.X + W.W / 2
        P.Z = CDbl(TXT_Z.Text)
        If RB_Rot.Checked Then
            P.iDIR = 2
        ElseIf RB_Load.Checked Then
            P.iDIR = 3
        Else
            P.iDIR = 1
        End If
        If RB_Abs.Checked Then P.Type = 1 Else P.Type = 0
        P.VAL = CDbl(TXT_VAL.Text)
        nSt = DesignSections(nSectionCur).Stages.GetUpperBound(0)
        ReDim Preserve P.IsActive(nSt)
        DGR_ACT.EndEdit()
        For i = 0 To nSt
            P.IsActive(i) = (CInt(DGR_ACT(0, i).Value) = 1)
        Next
    End Sub

    ''' <summary>
    ''' A displacement is in UnitD, a rotation in degrees and a moment per unit length of wall.
    ''' </summary>
    Private Sub UpdateValueUnit()
        If RB_Rot.Checked Then
            LAB_UVAL.Text = "deg."
        ElseIf RB_Load.Checked Then
            LAB_UVAL.Text = GeneralInfo.UnitM & "/" & GeneralInfo.UnitL
        Else
            LAB_UVAL.Text = GeneralInfo.UnitD
        End If
    End Sub

    Private Sub RB_Dir_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_Disp.CheckedChanged, RB_Rot.CheckedChanged, RB_Load.CheckedChanged
        If sender.Checked Then UpdateValueUnit()
    End Sub

    ''' <summary>
    ''' Handling DataError, even with an empty body, suppresses the grid's default error dialog.
    ''' </summary>
    Private Sub DGR_ACT_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DGR_ACT.DataError
    End Sub

    Private Sub ValidateNumber(ByVal sender As Object)
        If sender.Text.Length = 0 Then Throw New Exception("This is a required field")
        Dim s As String = sender.Text
        Dim IsNum As Boolean = IsNumeric(s)
        If Not IsNum Then Throw New Exception("Enter a numeric value")
    End Sub

    ''' <summary>
    ''' The elevation must lie on the wall, between its toe (Top - L) and its top.
    ''' </summary>
    Private Sub ValidateZ(ByVal sender As Object)
        ValidateNumber(sender)
        Dim W As ModMain.Wall = DesignSections(nSectionCur).MyWall(Math.Max(CBX_Wall.SelectedIndex, 0))
        Dim z As Double = CDbl(sender.Text)
        If z > W.Top Or z < W.Top - W.L Then Throw New Exception("Z must be between " & Math.Round(W.Top - W.L, 2) & " & " & Math.Round(W.Top, 2))
    End Sub

    Private Sub TXT_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Z.Validated, TXT_VAL.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub

    Private Sub TXT_VAL_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_VAL.Validating
        Try
            ValidateNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Z_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Z.Validating
        Try
            ValidateZ(sender)
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        Try
            ValidateNumber(TXT_VAL)
        Catch ex As Exception
            ErrorProvider1.SetError(TXT_VAL, ex.Message)
            Exit Sub
        End Try
        Try
            ValidateZ(TXT_Z)
        Catch ex As Exception
            ErrorProvider1.SetError(TXT_Z, ex.Message)
            Exit Sub
        End Try
        getValues = True
        ' Setting DialogResult and hiding end ShowDialog, and control returns to the constructor.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub BTNCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub
End Class
