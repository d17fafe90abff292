''' <summary>
''' Edits one strip surcharge of a design section: name, where it acts (on a wall, at the ground
''' surface or free), its two end points X1 and X2, and for the stage given the activation, the end
''' elevations Z1, Z2 and the end pressures qX, qZ. The dialog runs inside the constructor; the
''' caller reads GetValues afterwards (True only after OK). The surcharge is read from and written
''' back to DesignSections(parent).Surcharges(n).
''' </summary>
Public Class FRM_EditSurfaceLoad
    ''' <summary>
    ''' Set True only by OK, after all boxes validated.
    ''' </summary>
    Public GetValues As Boolean = False
    Dim nSectionCur As Integer
    Dim StageCur As Integer
    Dim MySindex As Integer
    Dim WasOnWall As Boolean
    Dim Loading As Boolean

    ''' <summary>
    ''' Builds the controls and adds them to the localization XML without showing the dialog.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        InitializeComponent()
        InitFormLocale()
        MOD_Localization.AddControlFormToXml(Me, xDoc, node)
    End Sub

    ''' <summary>
    ''' n is the surcharge, MyStage the stage whose values are shown and nSection the design section
    ''' (a linked section edits the surcharges of its parent).
    ''' </summary>
    Public Sub New(ByRef n As Integer, ByRef MyStage As Integer, ByRef nSection As Integer)
        InitializeComponent()
        InitFormLocale()
        nSectionCur = MOD_DesignSections.GetMyDSparent(DesignSections, nSection)
        StageCur = MyStage
        MySindex = n

        For Each L As System.Windows.Forms.Label In New System.Windows.Forms.Label() {LAB_UL1, LAB_UL2, LAB_UL3, LAB_UL4}
            L.Text = GeneralInfo.UnitL
        Next
        For Each L As System.Windows.Forms.Label In New System.Windows.Forms.Label() {LAB_US1, LAB_US2, LAB_US3, LAB_US4}
            L.Text = GeneralInfo.UnitS
        Next
        Me.Text = Me.Text & ": " & CStr(MySindex) & ", Stage: " & CStr(StageCur)
        GRB_Stage.Text = GRB_Stage.Text & " " & CStr(StageCur)

        UpdateSurchargeForm(DesignSections(nSectionCur).Surcharges(MySindex))

        ' Blocks until OK or Cancel hides the form. The surcharge is written back only after OK.
        Me.ShowDialog()
        If GetValues Then
            GetSurcharge(DesignSections(nSectionCur).Surcharges(MySindex))
            Call UpdateBitmapsNow(DesignSections, False, nSectionCur)
            Call ExamineAllLinks(nSectionCur, DesignSections)
        End If
        MyBase.Dispose()
    End Sub

    Private Sub UpdateSurchargeForm(ByRef S As Surcharge)
        Loading = True
        TXT_Name.Text = S.Name
        WasOnWall = S.IsOnWall
        If S.IsOnWall Then
            RB_OnWall.Checked = True
        ElseIf S.IsSurface Then
            RB_Surface.Checked = True
        Else
            RB_Free.Checked = True
        End If
        CHK_Elastic.Checked = S.IsElastic
        CHK_Perm.Checked = S.IsPerm
        CHK_Field.Checked = S.IsFieldSurcharge
        CHK_CutOff.Checked = S.CutOffAboveElevation
        TXT_X1.Text = CStr(S.X(0))
        TXT_X2.Text = CStr(S.X(1))
        Try
            CHK_Active.Checked = S.IsActive(StageCur)
            TXT_Z1.Text = CStr(S.Z(0, StageCur))
            TXT_Z2.Text = CStr(S.Z(1, StageCur))
            TXT_qX1.Text = CStr(S.qX(0, StageCur))
            TXT_qZ1.Text = CStr(S.qZ(0, StageCur))
            TXT_qX2.Text = CStr(S.qX(1, StageCur))
            TXT_qZ2.Text = CStr(S.qZ(1, StageCur))
        Catch ex As Exception
        End Try
        EnableBoxes()
        Loading = False
    End Sub

    ''' <summary>
    ''' A wall surcharge has both ends at the wall face, and a surface surcharge takes its
    ''' elevations from the ground, so those boxes are not typed.
    ''' </summary>
    Private Sub EnableBoxes()
        TXT_X1.Enabled = Not RB_OnWall.Checked
        TXT_X2.Enabled = Not RB_OnWall.Checked
        TXT_Z1.Enabled = Not RB_Surface.Checked
        TXT_Z2.Enabled = Not RB_Surface.Checked
    End Sub

    ''' <summary>
    ''' Writes the boxes back. Magnitudes go to this stage, or to every stage with CHK_AllStages.
    ''' A surcharge moved onto the wall takes the typed elevations in every stage; a surface
    ''' surcharge follows the ground of each stage. The ends are kept in ascending X.
    ''' </summary>
    Private Sub GetSurcharge(ByRef S As Surcharge)
        Dim i, nSt As Integer
        Dim DS As MOD_DesignSections.DesignSection = DesignSections(nSectionCur)
        nSt = S.Z.GetUpperBound(1)
        S.Name = TXT_Name.Text
        S.IsOnWall = RB_OnWall.Checked
        S.IsSurface = RB_Surface.Checked
        S.IsElastic = CHK_Elastic.Checked
        S.IsPerm = CHK_Perm.Checked
        S.IsFieldSurcharge = CHK_Field.Checked
        S.CutOffAboveElevation = CHK_CutOff.Checked
        S.X(0) = CDbl(TXT_X1.Text)
        S.X(1) = CDbl(TXT_X2.Text)
        S.IsActive(StageCur) = CHK_Active.Checked
        If S.IsOnWall And Not WasOnWall Then
            For i = 0 To nSt
                S.Z(0, i) = CDbl(TXT_Z1.Text)
                S.Z(1, i) = CDbl(TXT_Z2.Text)
            Next
        Else
            S.Z(0, StageCur) = CDbl(TXT_Z1.Text)
            S.Z(1, StageCur) = CDbl(TXT_Z2.Text)
        End If
        If CHK_AllStages.Checked Then
            For i = 0 To nSt
                S.qX(0, i) = CDbl(TXT_qX1.Text)
                S.qZ(0, i) = CDbl(TXT_qZ1.Text)
                S.qX(1, i) = CDbl(TXT_qX2.Text)
                S.qZ(1, i) = CDbl(TXT_qZ2.Text)
            Next
        Else
            S.qX(0, StageCur) = CDbl(TXT_qX1.Text)
            S.qZ(0, StageCur) = CDbl(TXT_qZ1.Text)
            S.qX(1, StageCur) = CDbl(TXT_qX2.Text)
            S.qZ(1, StageCur) = CDbl(TXT_qZ2.Text)
        End If
        If Not S.IsOnWall And S.X(0) > S.X(1) Then Swap_Surcharge_Points(S)
        If Not S.IsOnWall Then S.IsAtLeft = (S.X(1) <= DS.MyWall(0).X)
        If S.IsSurface Then
            Call AdjustSurfaceSurcharge(S, DS.Stages, DS.StagesR, DS.MyWall, DS)
        End If
        ' Wall indexes of the section's surcharges are worked out again as the surcharge table does
        ' on OK.
        Try : Surcharge_WallIndexes(DesignSections(nSectionCur).Surcharges, DS.MyWall, DS.UseRightWall) : Catch ex As Exception : End Try
        If DS.UseRightWall And Not S.IsOnWall Then
            If S.X(0) >= DS.MyWall(1).X And S.X(1) > DS.MyWall(1).X Then S.WallIndex = 1
        End If
    End Sub

    ''' <summary>
    ''' As in the surcharge table: on the wall the load runs from the wall top down to its toe with
    ''' a unit horizontal pressure; at the surface it runs from the model's left edge to the wall with
    ''' a unit vertical pressure at the ground of this stage.
    ''' </summary>
    Private Sub RB_Type_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_OnWall.CheckedChanged, RB_Surface.CheckedChanged, RB_Free.CheckedChanged
        If Not sender.Checked Then Exit Sub
        EnableBoxes()
        If Loading Then Exit Sub
        Dim DS As MOD_DesignSections.DesignSection = DesignSections(nSectionCur)
        Try
            If sender Is RB_OnWall Then
                TXT_X1.Text = CStr(DS.MyWall(0).X)
                TXT_X2.Text = CStr(DS.MyWall(0).X)
                TXT_Z1.Text = CStr(DS.MyWall(0).Top)
                TXT_Z2.Text = CStr(DS.MyWall(0).Top - DS.MyWall(0).L)
                TXT_qX1.Text = "1" : TXT_qX2.Text = "1"
                TXT_qZ1.Text = "0" : TXT_qZ2.Text = "0"
            ElseIf sender Is RB_Surface Then
                TXT_X1.Text = CStr(DS.MyInfo.Left)
                TXT_X2.Text = CStr(DS.MyWall(0).X)
                TXT_Z1.Text = CStr(Y_Surface(StageCur, DS.MyInfo.Left, DS.Stages(StageCur), DS.MyWall(0)))
                TXT_Z2.Text = CStr(Y_Surface(StageCur, DS.MyWall(0).X, DS.Stages(StageCur), DS.MyWall(0)))
                TXT_qX1.Text = "0" : TXT_qX2.Text = "0"
                TXT_qZ1.Text = "1" : TXT_qZ2.Text = "1"
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ValidateNumber(ByVal sender As Object)
        If sender.Text.Length = 0 Then Throw New Exception("This is a required field")
        Dim s As String = sender.Text
        Dim IsNum As Boolean = IsNumeric(s)
        If Not IsNum Then Throw New Exception("Enter a numeric value")
    End Sub

    ''' <summary>
    ''' An end off the wall may not fall strictly inside the wall thickness.
    ''' </summary>
    Private Sub ValidateX(ByVal sender As Object)
        ValidateNumber(sender)
        If RB_OnWall.Checked Then Exit Sub
        Dim W As ModMain.Wall = DesignSections(nSectionCur).MyWall(0)
        Dim x As Double = CDbl(sender.Text)
        If x > W.X And x < W.X + W.W Then Throw New Exception("X may not lie inside the wall (" & Math.Round(W.X, 2) & " to " & Math.Round(W.X + W.W, 2) & ")")
    End Sub

    ''' <summary>
    ''' On the wall both elevations lie between the toe (Top - L) and the top.
    ''' </summary>
    Private Sub ValidateZ(ByVal sender As Object)
        ValidateNumber(sender)
        If Not RB_OnWall.Checked Then Exit Sub
        Dim W As ModMain.Wall = DesignSections(nSectionCur).MyWall(0)
        Dim z As Double = CDbl(sender.Text)
        If z > W.Top Or z < W.Top - W.L Then Throw New Exception("Z must be between " & Math.Round(W.Top - W.L, 2) & " & " & Math.Round(W.Top, 2))
    End Sub

    Private Sub TXT_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_X1.Validated, TXT_X2.Validated, TXT_Z1.Validated, TXT_Z2.Validated, TXT_qX1.Validated, TXT_qZ1.Validated, TXT_qX2.Validated, TXT_qZ2.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub

    Private Sub TXT_Q_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_qX1.Validating, TXT_qZ1.Validating, TXT_qX2.Validating, TXT_qZ2.Validating
        Try
            ValidateNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_X_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_X1.Validating, TXT_X2.Validating
        Try
            ValidateX(sender)
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Z_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Z1.Validating, TXT_Z2.Validating
        Try
            ValidateZ(sender)
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        Dim B As Object = Nothing
        Try
            For Each B In New Object() {TXT_qX1, TXT_qZ1, TXT_qX2, TXT_qZ2}
                ValidateNumber(B)
            Next
            For Each B In New Object() {TXT_X1, TXT_X2}
                ValidateX(B)
            Next
            For Each B In New Object() {TXT_Z1, TXT_Z2}
                ValidateZ(B)
            Next
            ' A surface strip needs two different ends; a wall strip two different elevations.
            If RB_Surface.Checked And CDbl(TXT_X1.Text) = CDbl(TXT_X2.Text) Then
                B = TXT_X2
                Throw New Exception("X coordinates must be different")
            End If
            If RB_OnWall.Checked And CDbl(TXT_Z1.Text) = CDbl(TXT_Z2.Text) Then
                B = TXT_Z2
                Throw New Exception("Z coordinates must be different")
            End If
        Catch ex As Exception
            ErrorProvider1.SetError(B, ex.Message)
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
