''' <summary>
''' Edits one moment load applied on a wall: name, wall, elevation, permanence, and for the stage
''' given the activation, the moment and whether it is favorable. The dialog runs inside the
''' constructor; the caller reads GetValues afterwards (True only after OK). The load is
''' DesignSections(parent).MomentLoads(n).
''' </summary>
Public Class FRM_MomentLoad
    ''' <summary>
    ''' Set True only by OK, after all boxes validated.
    ''' </summary>
    Public GetValues As Boolean = False
    Dim nSectionCur As Integer
    Dim StageCur As Integer
    Dim MyMindex As Integer

    ''' <summary>
    ''' Builds the controls and adds them to the localization XML without showing the dialog.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        InitializeComponent()
        InitFormLocale()
        MOD_Localization.AddControlFormToXml(Me, xDoc, node)
    End Sub

    ''' <summary>
    ''' n is the moment load, MyStage the stage whose values are shown and nSection the design
    ''' section (a linked section edits the loads of its parent).
    ''' </summary>
    Public Sub New(ByRef n As Integer, ByRef MyStage As Integer, ByRef nSection As Integer)
        InitializeComponent()
        InitFormLocale()
        nSectionCur = MOD_DesignSections.GetMyDSparent(DesignSections, nSection)
        StageCur = MyStage
        MyMindex = n

        LAB_UL1.Text = GeneralInfo.UnitL
        ' The moment is per unit length of wall, as it is drawn.
        LAB_UM1.Text = GeneralInfo.UnitM & "/" & GeneralInfo.UnitL
        Me.Text = Me.Text & ": " & CStr(MyMindex) & ", Stage: " & CStr(StageCur)
        GRB_Stage.Text = GRB_Stage.Text & " " & CStr(StageCur)
        For i As Integer = 0 To DesignSections(nSectionCur).MyWall.GetUpperBound(0)
            CBX_Wall.Items.Add(i & ": " & DesignSections(nSectionCur).MyWall(i).Name)
        Next

        UpdateMomentForm(DesignSections(nSectionCur).MomentLoads(MyMindex))

        ' Blocks until OK or Cancel hides the form. The load is written back only after OK.
        Me.ShowDialog()
        If GetValues Then
            GetMomentLoad(DesignSections(nSectionCur).MomentLoads(MyMindex))
            Call UpdateBitmapsNow(DesignSections, False, nSectionCur)
            Call ExamineAllLinks(nSectionCur, DesignSections)
        End If
        MyBase.Dispose()
    End Sub

    Private Sub UpdateMomentForm(ByVal P As MOD_PARATIE.MomentLoad)
        TXT_Name.Text = P.name
        Try
            CBX_Wall.SelectedIndex = Math.Max(P.WallIndex, 0)
        Catch ex As Exception
            CBX_Wall.SelectedIndex = 0
        End Try
        TXT_Z.Text = CStr(P.Z)
        CHK_Perm.Checked = P.IsPerm
        Try
            CHK_Active.Checked = P.IsActive(StageCur)
            TXT_M.Text = CStr(P.M(StageCur))
            CHK_Favorable.Checked = P.IsFavorable(StageCur)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The load sits on the centre line of its wall. The moment and the favorable flag go to this
    ''' stage, or to every stage with CHK_AllStages.
    ''' </summary>
    Private Sub GetMomentLoad(ByVal P As MOD_PARATIE.MomentLoad)
        Dim W As ModMain.Wall
        P.name = TXT_Name.Text
        P.WallIndex = CBX_Wall.SelectedIndex
        W = DesignSections(nSectionCur).MyWall(P.WallIndex)
        P.X = W.X + W.W / 2
        P.Z = CDbl(TXT_Z.Text)
        P.IsPerm = CHK_Perm.Checked
        P.IsActive(StageCur) = CHK_Active.Checked
        If CHK_AllStages.Checked Then
            For i As Integer = 0 To P.M.GetUpperBound(0)
                P.M(i) = CDbl(TXT_M.Text)
                P.IsFavorable(i) = CHK_Favorable.Checked
            Next
        Else
            P.M(StageCur) = CDbl(TXT_M.Text)
            P.IsFavorable(StageCur) = CHK_Favorable.Checked
        End If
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

    Private Sub TXT_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Z.Validated, TXT_M.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub

    Private Sub TXT_M_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_M.Validating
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
            ValidateNumber(TXT_M)
        Catch ex As Exception
            ErrorProvider1.SetError(TXT_M, ex.Message)
            Exit Sub
        End Try
        Try
            ValidateZ(TXT_Z)
        Catch ex As Exception
            ErrorProvider1.SetError(TXT_Z, ex.Message)
            Exit Sub
        End Try
        GetValues = True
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
