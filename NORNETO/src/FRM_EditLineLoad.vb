''' <summary>
''' Edits one line load of a design section: name, where it acts (on a wall, at the ground surface
''' or free), the wall it belongs to, X, and for the stage given the activation, Z, Px and Pz. The
''' dialog runs inside the constructor; the caller reads GetValues afterwards (True only after OK).
''' The load is taken from and written back to DesignSections(parent).LineLoads(n), where parent is
''' the section that owns the data of the section passed.
''' </summary>
Public Class FRM_EditLineLoad
    ''' <summary>
    ''' Set True only by OK, after all boxes validated.
    ''' </summary>
    Public GetValues As Boolean = False
    Dim nSectionCur As Integer
    Dim StageCur As Integer
    Dim MyLindex As Integer
    ''' <summary>
    ''' Flags of the load when the form opened, to know whether OK changes its type.
    ''' </summary>
    Dim WasOnWall As Boolean
    Dim WasSurface As Boolean
    ''' <summary>
    ''' Set while the boxes are filled from the load, so the type buttons do not move X and Z.
    ''' </summary>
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
    ''' n is the line load, MyStage the stage whose values are shown and nSection the design section
    ''' (a linked section edits the loads of its parent).
    ''' </summary>
    Public Sub New(ByRef n As Integer, ByRef MyStage As Integer, ByRef nSection As Integer)
        InitializeComponent()
        InitFormLocale()
        nSectionCur = MOD_DesignSections.GetMyDSparent(DesignSections, nSection)
        StageCur = MyStage
        MyLindex = n

        LAB_UL1.Text = GeneralInfo.UnitL
        LAB_UL2.Text = GeneralInfo.UnitL
        LAB_UF1.Text = GeneralInfo.UnitWL
        LAB_UF2.Text = GeneralInfo.UnitWL
        Me.Text = Me.Text & ": " & CStr(MyLindex) & ", Stage: " & CStr(StageCur)
        GRB_Stage.Text = GRB_Stage.Text & " " & CStr(StageCur)

        ' Item 0 is "-1: All walls" and wall i is item i + 1, as in the line load table.
        CBX_Wall.Items.Add("-1: " & "All walls")
        For i As Integer = 0 To DesignSections(nSectionCur).MyWall.GetUpperBound(0)
            CBX_Wall.Items.Add(i & ": " & DesignSections(nSectionCur).MyWall(i).Name)
        Next

        UpdateLineLoadForm(DesignSections(nSectionCur).LineLoads(MyLindex))

        ' Blocks until OK or Cancel hides the form. The load is written back only after OK.
        Me.ShowDialog()
        If GetValues Then
            GetLineLoad(DesignSections(nSectionCur).LineLoads(MyLindex))
            Call UpdateBitmapsNow(DesignSections, False, nSectionCur)
            ' Results of the section, and the copies in its linked sections, are reset.
            Call ExamineAllLinks(nSectionCur, DesignSections)
        End If
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' Fills the boxes from the load; the per-stage values are those of StageCur.
    ''' </summary>
    Private Sub UpdateLineLoadForm(ByRef L As LineLoad)
        Loading = True
        TXT_Name.Text = L.name
        WasOnWall = L.IsOnWall
        WasSurface = L.IsSurface
        If L.IsOnWall Then
            RB_OnWall.Checked = True
        ElseIf L.IsSurface Then
            RB_Surface.Checked = True
        Else
            RB_Free.Checked = True
        End If
        Try
            ' A wall index past the list shows "All walls".
            If L.WallIndex >= 0 And L.WallIndex + 1 < CBX_Wall.Items.Count Then
                CBX_Wall.SelectedIndex = L.WallIndex + 1
            Else
                CBX_Wall.SelectedIndex = 0
            End If
        Catch ex As Exception
        End Try
        CHK_Elastic.Checked = L.IsElastic
        CHK_Perm.Checked = L.IsPerm
        CHK_CutOff.Checked = L.CutOffAboveElevation
        TXT_X.Text = CStr(L.X)
        Try
            CHK_Active.Checked = L.IsActive(StageCur)
            TXT_Z.Text = CStr(L.Z(StageCur))
            TXT_Px.Text = CStr(L.Px(StageCur))
            TXT_Pz.Text = CStr(L.Pz(StageCur))
        Catch ex As Exception
        End Try
        ' The Z of a surface load follows the ground surface, so it is not typed.
        TXT_Z.Enabled = Not L.IsSurface
        Loading = False
    End Sub

    ''' <summary>
    ''' Writes the boxes back into the load. Px and Pz go to this stage, or to every stage when
    ''' CHK_AllStages is checked. When the load is moved onto a wall, the typed Z is used in every
    ''' stage; a surface load takes its Z from the ground surface of each stage.
    ''' </summary>
    Private Sub GetLineLoad(ByRef L As LineLoad)
        Dim i, nSt As Integer
        Dim DS As MOD_DesignSections.DesignSection = DesignSections(nSectionCur)
        nSt = L.Z.GetUpperBound(0)
        L.name = TXT_Name.Text
        L.IsOnWall = RB_OnWall.Checked
        L.IsSurface = RB_Surface.Checked
        L.IsElastic = CHK_Elastic.Checked
        L.IsPerm = CHK_Perm.Checked
        L.CutOffAboveElevation = CHK_CutOff.Checked
        ' Choosing "All walls" keeps the previous index.
        If CBX_Wall.SelectedIndex > 0 Then L.WallIndex = CBX_Wall.SelectedIndex - 1
        L.X = CDbl(TXT_X.Text)
        L.IsActive(StageCur) = CHK_Active.Checked
        If L.IsOnWall And Not WasOnWall Then
            For i = 0 To nSt
                L.Z(i) = CDbl(TXT_Z.Text)
            Next
        Else
            L.Z(StageCur) = CDbl(TXT_Z.Text)
        End If
        If CHK_AllStages.Checked Then
            For i = 0 To nSt
                L.Px(i) = CDbl(TXT_Px.Text)
                L.Pz(i) = CDbl(TXT_Pz.Text)
            Next
        Else
            L.Px(StageCur) = CDbl(TXT_Px.Text)
            L.Pz(StageCur) = CDbl(TXT_Pz.Text)
        End If
        If L.IsSurface Then
            Call AdjustSurfaceLineLoad(L, DS.Stages, DS.StagesR, DS.MyWall, DS)
        End If
        ' A load that is not on a wall gets its wall from its X, as the line load table does on OK.
        If Not L.IsOnWall Then
            If DS.MyWall.GetUpperBound(0) = 0 Then
                L.WallIndex = 0
            ElseIf DS.UseRightWall Then
                If L.X <= DS.MyWall(0).X Then
                    L.WallIndex = 0
                ElseIf L.X > DS.MyWall(1).X Then
                    L.WallIndex = 1
                Else
                    L.WallIndex = -1
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The wall the load is tied to: the chosen one, or wall 0 for "All walls".
    ''' </summary>
    Private Function MyWallIndex() As Integer
        MyWallIndex = Math.Max(CBX_Wall.SelectedIndex - 1, 0)
        If MyWallIndex > DesignSections(nSectionCur).MyWall.GetUpperBound(0) Then MyWallIndex = 0
    End Function

    ''' <summary>
    ''' Moving the load onto a wall puts it at the wall's X and mid-height with a unit horizontal
    ''' load; moving it to the surface puts it midway between the model's left edge and wall 0 at the
    ''' surface elevation of this stage with a unit vertical load (as in the line load table).
    ''' </summary>
    Private Sub RB_Type_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_OnWall.CheckedChanged, RB_Surface.CheckedChanged, RB_Free.CheckedChanged
        If Not sender.Checked Then Exit Sub
        TXT_Z.Enabled = Not RB_Surface.Checked
        If Loading Then Exit Sub
        Dim DS As MOD_DesignSections.DesignSection = DesignSections(nSectionCur)
        Dim nW As Integer = MyWallIndex()
        Try
            If sender Is RB_OnWall Then
                TXT_X.Text = CStr(DS.MyWall(nW).X)
                TXT_Z.Text = CStr(DS.MyWall(nW).Top - (DS.MyWall(nW).L / 2))
                TXT_Px.Text = "1"
                TXT_Pz.Text = "0"
            ElseIf sender Is RB_Surface Then
                Dim x As Double = 0.5 * (DS.MyInfo.Left + DS.MyWall(0).X)
                TXT_X.Text = CStr(x)
                TXT_Z.Text = CStr(Y_Surface(StageCur, x, DS.Stages(StageCur), DS.MyWall(0)))
                TXT_Px.Text = "0"
                TXT_Pz.Text = "1"
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A wall load moves to the X of the newly chosen wall.
    ''' </summary>
    Private Sub CBX_Wall_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBX_Wall.SelectedIndexChanged
        If Loading Then Exit Sub
        If RB_OnWall.Checked And CBX_Wall.SelectedIndex > 0 Then
            Try
                TXT_X.Text = CStr(DesignSections(nSectionCur).MyWall(MyWallIndex).X)
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub ValidateNumber(ByVal sender As Object)
        If sender.Text.Length = 0 Then Throw New Exception("This is a required field")
        Dim s As String = sender.Text
        Dim IsNum As Boolean = IsNumeric(s)
        If Not IsNum Then Throw New Exception("Enter a numeric value")
    End Sub

    ''' <summary>
    ''' A wall load must lie between the toe (Top - L) and the top of its wall.
    ''' </summary>
    Private Sub ValidateZ(ByVal sender As Object)
        ValidateNumber(sender)
        If RB_OnWall.Checked Then
            Dim nW As Integer = MyWallIndex()
            Dim z As Double = CDbl(sender.Text)
            Dim zTop As Double = DesignSections(nSectionCur).MyWall(nW).Top
            Dim zBot As Double = zTop - DesignSections(nSectionCur).MyWall(nW).L
            If z > zTop Or z < zBot Then
                Throw New Exception("Z must be between " & Math.Round(zBot, 2) & " & " & Math.Round(zTop, 2))
            End If
        End If
    End Sub

    Private Sub TXT_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_X.Validated, TXT_Z.Validated, TXT_Px.Validated, TXT_Pz.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub

    Private Sub TXT_Number_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_X.Validating, TXT_Px.Validating, TXT_Pz.Validating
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
        ' Every box is checked again, since a box never focused raises no Validating.
        Dim B As Object
        For Each B In New Object() {TXT_X, TXT_Px, TXT_Pz}
            Try
                ValidateNumber(B)
            Catch ex As Exception
                ErrorProvider1.SetError(B, ex.Message)
                Exit Sub
            End Try
        Next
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
        Me.Hide()
    End Sub

    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub
End Class
