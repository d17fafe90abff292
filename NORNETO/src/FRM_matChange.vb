''' <summary>
''' Editor of the material changes of one design section that act at one stage: each change gives
''' material MatIndex of a family (0 steel, 1 concrete, 2 rebar, 3 user) a new modulus Enew from
''' that stage on. The session runs inside the constructor on copies of the changes of the stage;
''' after OK they replace the stage's changes in DesignSections(parent).MAT_Changes, and the changes
''' of the other stages are kept as they were.
''' </summary>
Public Class FRM_matChange
    Public GetValues As Boolean = False
    Dim nSectionCur As Integer
    Dim StageCur As Integer
    ''' <summary>
    ''' Working copies of the changes whose ActStage is StageCur, in the order of MAT_Changes.
    ''' </summary>
    Dim MyMC() As MOD_Materials.MaterialChange
    Dim CurM As Integer = -1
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
    ''' nSection is the design section and MyN the stage whose changes are edited.
    ''' </summary>
    Public Sub New(ByRef nSection As Integer, ByRef MyN As Integer)
        GetValues = False
        InitializeComponent()
        InitFormLocale()
        nSectionCur = MOD_DesignSections.GetMyDSparent(DesignSections, nSection)
        StageCur = MyN
        Me.Text = Me.Text & ", Stage: " & CStr(StageCur)
        LAB_U_Eold.Text = GeneralInfo.UnitE
        LAB_U_Enew.Text = GeneralInfo.UnitE
        CBX_MatType.Items.Add("Steel")
        CBX_MatType.Items.Add("Concrete")
        CBX_MatType.Items.Add("Rebar")
        CBX_MatType.Items.Add("User")

        Dim i, n As Integer
        n = -1
        Try
            For i = 0 To DesignSections(nSectionCur).MAT_Changes.GetUpperBound(0)
                If DesignSections(nSectionCur).MAT_Changes(i).ActStage = StageCur Then
                    n += 1
                    ReDim Preserve MyMC(n)
                    MyMC(n) = New MOD_Materials.MaterialChange("", 0, 0, 0, 0)
                    DesignSections(nSectionCur).MAT_Changes(i).CopyTo(MyMC(n))
                    LST_Changes.Items.Add(MyMC(n).ID)
                End If
            Next
        Catch ex As Exception
        End Try
        If n >= 0 Then
            LST_Changes.SelectedIndex = 0
        Else
            EnableBoxes(False)
        End If

        Me.ShowDialog()

        If GetValues Then
            SaveChanges()
            Try
                MOD_DesignSections.UpdateBitmapsNow(DesignSections, False, nSectionCur)
                MOD_DesignSections.ExamineAllLinks(nSectionCur, DesignSections)
            Catch ex As Exception
            End Try
        End If
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' Keeps the changes of the other stages and appends the edited ones; no change left sets
    ''' MAT_Changes to Nothing, as the project reader does for a section without changes.
    ''' </summary>
    Private Sub SaveChanges()
        Dim NewList() As MOD_Materials.MaterialChange
        Dim i, n As Integer
        n = -1
        Try
            For i = 0 To DesignSections(nSectionCur).MAT_Changes.GetUpperBound(0)
                If DesignSections(nSectionCur).MAT_Changes(i).ActStage <> StageCur Then
                    n += 1
                    ReDim Preserve NewList(n)
                    NewList(n) = DesignSections(nSectionCur).MAT_Changes(i)
                End If
            Next
        Catch ex As Exception
        End Try
        If MyMC IsNot Nothing Then
            For i = 0 To MyMC.GetUpperBound(0)
                n += 1
                ReDim Preserve NewList(n)
                NewList(n) = MyMC(i)
            Next
        End If
        If n < 0 Then
            DesignSections(nSectionCur).MAT_Changes = Nothing
        Else
            DesignSections(nSectionCur).MAT_Changes = NewList
        End If
    End Sub

    Private Sub EnableBoxes(ByVal OnB As Boolean)
        TXT_ID.Enabled = OnB
        CBX_MatType.Enabled = OnB
        CBX_Mat.Enabled = OnB
        TXT_Enew.Enabled = OnB
    End Sub

    ''' <summary>
    ''' The list of one family: Steel, Concrete, RebarSteel or UserMat.
    ''' </summary>
    Private Function MaterialsOf(ByVal MatType As Integer) As MOD_Materials.StructuralMaterial()
        Select Case MatType
            Case 0 : Return Steel
            Case 1 : Return Concrete
            Case 2 : Return RebarSteel
            Case 3 : Return UserMat
        End Select
        Return Nothing
    End Function

    Private Sub UpdateChangeForm(ByRef M As MOD_Materials.MaterialChange)
        Loading = True
        TXT_ID.Text = M.ID
        Try : CBX_MatType.SelectedIndex = M.MatType : Catch ex As Exception : CBX_MatType.SelectedIndex = 0 : End Try
        MOD_Materials.UpdateMaterialListFrom4Types(CBX_Mat, CBX_MatType.SelectedIndex, Steel, Concrete, RebarSteel, UserMat)
        If M.MatIndex >= 0 And M.MatIndex < CBX_Mat.Items.Count Then
            CBX_Mat.SelectedIndex = M.MatIndex
        Else
            CBX_Mat.SelectedIndex = -1
        End If
        ShowOldE()
        TXT_Enew.Text = M.Enew
        Loading = False
    End Sub

    ''' <summary>
    ''' Shows the modulus the material has without the change.
    ''' </summary>
    Private Sub ShowOldE()
        Try
            TXT_Eold.Text = MaterialsOf(CBX_MatType.SelectedIndex)(CBX_Mat.SelectedIndex).E
        Catch ex As Exception
            TXT_Eold.Text = ""
        End Try
    End Sub

    Private Sub LST_Changes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LST_Changes.SelectedIndexChanged
        Dim k As Integer = LST_Changes.SelectedIndex
        If k < 0 Then Exit Sub
        CurM = k
        EnableBoxes(True)
        UpdateChangeForm(MyMC(k))
    End Sub

    Private Sub TXT_ID_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_ID.TextChanged
        If Loading Or CurM < 0 Then Exit Sub
        MyMC(CurM).ID = TXT_ID.Text
        LST_Changes.Items(CurM) = TXT_ID.Text
    End Sub

    ''' <summary>
    ''' A new family lists its materials and selects the first one.
    ''' </summary>
    Private Sub CBX_MatType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBX_MatType.SelectedIndexChanged
        If Loading Or CurM < 0 Or CBX_MatType.SelectedIndex < 0 Then Exit Sub
        MyMC(CurM).MatType = CBX_MatType.SelectedIndex
        MOD_Materials.UpdateMaterialListFrom4Types(CBX_Mat, CBX_MatType.SelectedIndex, Steel, Concrete, RebarSteel, UserMat)
        If CBX_Mat.Items.Count > 0 Then CBX_Mat.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' A newly chosen material starts with its own modulus as the new one.
    ''' </summary>
    Private Sub CBX_Mat_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBX_Mat.SelectedIndexChanged
        ShowOldE()
        If Loading Or CurM < 0 Or CBX_Mat.SelectedIndex < 0 Then Exit Sub
        MyMC(CurM).MatIndex = CBX_Mat.SelectedIndex
        If TXT_Eold.Text <> "" Then
            TXT_Enew.Text = TXT_Eold.Text
            MyMC(CurM).Enew = CDbl(TXT_Eold.Text)
        End If
    End Sub

    Private Sub ValidatePositiveNumber(ByVal sender As Object)
        If sender.Text.Length = 0 Then
            Throw New Exception("This is a required field")
        End If
        Dim MyValue As String = sender.Text
        If IsNumeric(MyValue) = False Then
            Throw New Exception("Enter a numeric value")
        End If
        If CDbl(MyValue) < 0 Then
            Throw New Exception("Enter a positive value")
        End If
    End Sub

    Private Sub TXT_Enew_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Enew.Validating
        If CurM < 0 Then Exit Sub
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Enew_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Enew.Validated
        ErrorProvider1.SetError(sender, "")
        If Loading Or CurM < 0 Then Exit Sub
        MyMC(CurM).Enew = CDbl(TXT_Enew.Text)
    End Sub

    ''' <summary>
    ''' Adds a change at this stage for the first steel, with that steel's modulus.
    ''' </summary>
    Private Sub BTN_New_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_New.Click
        Dim n As Integer
        Dim Emat As Double = 0
        Try : Emat = Steel(0).E : Catch ex As Exception : End Try
        If MyMC Is Nothing Then n = 0 Else n = MyMC.GetUpperBound(0) + 1
        ReDim Preserve MyMC(n)
        MyMC(n) = New MOD_Materials.MaterialChange("Change " & CStr(n), StageCur, 0, 0, Emat)
        LST_Changes.Items.Add(MyMC(n).ID)
        LST_Changes.SelectedIndex = n
    End Sub

    Private Sub BTN_Delete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_Delete.Click
        Dim k As Integer = LST_Changes.SelectedIndex
        If k < 0 Or MyMC Is Nothing Then Exit Sub
        If MsgBox("Delete material change " & MyMC(k).ID & "?", MsgBoxStyle.YesNo, "DEEP: Material changes") <> MsgBoxResult.Yes Then Exit Sub
        Dim i, n As Integer
        n = MyMC.GetUpperBound(0)
        For i = k To n - 1
            MyMC(i) = MyMC(i + 1)
        Next
        If n = 0 Then
            MyMC = Nothing
        Else
            ReDim Preserve MyMC(n - 1)
        End If
        CurM = -1
        LST_Changes.Items.RemoveAt(k)
        If LST_Changes.Items.Count > 0 Then
            LST_Changes.SelectedIndex = Math.Min(k, LST_Changes.Items.Count - 1)
        Else
            EnableBoxes(False)
        End If
    End Sub

    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        ' Runs Validating and Validated of every box, so a value typed last is written into the
        ' shown item even when the focus never left its box.
        If Not Me.ValidateChildren() Then Exit Sub
        If CurM >= 0 Then
            Try
                ValidatePositiveNumber(TXT_Enew)
            Catch ex As Exception
                ErrorProvider1.SetError(TXT_Enew, ex.Message)
                Exit Sub
            End Try
        End If
        GetValues = True
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub BTNCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        GetValues = False
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub
End Class
