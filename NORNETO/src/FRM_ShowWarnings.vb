''' <summary>
''' Warnings list of all design sections (MyWarnings of each section, as WarningsToTreeView lays
''' them out). Selecting a warning shows its subject, description, given and recommended value; the
''' Follow button applies the recommendation through Warning.FollowAction and, when the box is
''' checked, opens the data editor the warning points to.
''' </summary>
Public Class FRM_ShowWarnings

    ''' <summary>
    ''' True once any warning was followed, so the caller knows the data changed.
    ''' </summary>
    Private ItemsChangedB As Boolean = False
    ''' <summary>
    ''' True while the tree is being rebuilt, so selection events are ignored.
    ''' </summary>
    Private IsUpdating As Boolean = False

    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()
        AddControlFormToXml(Me, xDoc, node)

    End Sub

    ''' <summary>
    ''' LaunchFormB is the starting state of "open the data editor" for followed warnings. nDS is the
    ''' design section whose warnings are expanded first. The form is shown modally; when New returns,
    ''' ModifiedB is True if any warning was followed (values written into the project data).
    ''' </summary>
    Public Sub New(ByVal LaunchFormB As Boolean, ByRef nDS As Integer, ByRef ModifiedB As Boolean)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()

        CHK_LaunchForm.Checked = LaunchFormB
        BuildImages()
        UpdateTree(nDS, -1)

        ShowDialog()

        If ItemsChangedB Then ModifiedB = True
    End Sub

    ''' <summary>
    ''' The icons WarningsToTreeView sets: 0 section, 1 unresolved vital, 2 resolved, 3 other
    ''' unresolved.
    ''' </summary>
    Private Sub BuildImages()
        Dim Colors() As Color = {Color.FromArgb(21, 66, 139), Color.Red, Color.Green, Color.Orange}
        Dim i As Integer
        IMG_Warnings.Images.Clear()
        For i = 0 To Colors.GetUpperBound(0)
            Dim bm As New Bitmap(16, 16)
            Using g As Graphics = Graphics.FromImage(bm)
                g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
                g.Clear(Color.Transparent)
                If i = 0 Then
                    g.FillRectangle(New SolidBrush(Colors(i)), 2, 3, 12, 10)
                Else
                    g.FillEllipse(New SolidBrush(Colors(i)), 2, 2, 12, 12)
                End If
            End Using
            IMG_Warnings.Images.Add(bm)
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the tree from the sections' warnings, expands section nDS and selects warning nW of it
    ''' (when nW is a valid index).
    ''' </summary>
    Private Sub UpdateTree(ByVal nDS As Integer, ByVal nW As Integer)
        IsUpdating = True
        Try
            TREE_Warnings.BeginUpdate()
            TREE_Warnings.Nodes.Clear()
            WarningsToTreeView(DesignSections, TREE_Warnings)
            If nDS >= 0 And nDS < TREE_Warnings.Nodes.Count Then
                TREE_Warnings.Nodes(nDS).Expand()
                If nW >= 0 And nW < TREE_Warnings.Nodes(nDS).Nodes.Count Then
                    TREE_Warnings.SelectedNode = TREE_Warnings.Nodes(nDS).Nodes(nW)
                Else
                    TREE_Warnings.SelectedNode = TREE_Warnings.Nodes(nDS)
                End If
            End If
        Catch ex As Exception
        Finally
            TREE_Warnings.EndUpdate()
            IsUpdating = False
        End Try
        ShowSelected()
    End Sub

    ''' <summary>
    ''' Section and warning index of the selected node; nW is -1 when a section node (or nothing) is
    ''' selected.
    ''' </summary>
    Private Sub SelectedIndices(ByRef nDS As Integer, ByRef nW As Integer)
        nDS = -1
        nW = -1
        Dim N As TreeNode = TREE_Warnings.SelectedNode
        If N Is Nothing Then Exit Sub
        If N.Parent Is Nothing Then
            nDS = N.Index
        Else
            nDS = N.Parent.Index
            nW = N.Index
        End If
    End Sub

    Private Sub ShowSelected()
        Dim nDS As Integer, nW As Integer
        SelectedIndices(nDS, nW)
        BTN_Follow.Enabled = False
        If nDS < 0 Then
            TXT_Details.Text = ""
            Exit Sub
        End If
        Try
            If nW < 0 Then
                Dim k As Integer
                Try
                    k = DesignSections(nDS).MyWarnings.GetUpperBound(0) + 1
                Catch ex As Exception
                    k = 0
                End Try
                TXT_Details.Text = "Design section: " & DesignSections(nDS).Name & vbCrLf & "Warnings: " & k
                Exit Sub
            End If
            Dim W As MOD_Warnings.Warning = DesignSections(nDS).MyWarnings(nW)
            Dim S As String = ""
            S &= "Subject: " & W.Subject & vbCrLf
            If W.StageNo >= 0 Then S &= "Stage: " & W.StageNo & vbCrLf
            S &= vbCrLf & W.Description & vbCrLf & vbCrLf
            S &= "Given value: " & W.Value & vbCrLf
            S &= "Recommendation: " & W.Recommend & vbCrLf
            S &= "Recommended value: " & W.ValueRec & vbCrLf
            If W.Vital Then S &= vbCrLf & "This warning is important." & vbCrLf
            If W.IsResolved Then S &= vbCrLf & "Resolved." & vbCrLf
            TXT_Details.Text = S
            BTN_Follow.Enabled = Not W.IsResolved
        Catch ex As Exception
            TXT_Details.Text = ""
        End Try
    End Sub

    Private Sub TREE_Warnings_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TREE_Warnings.AfterSelect
        If IsUpdating Then Exit Sub
        ShowSelected()
    End Sub

    ''' <summary>
    ''' Applies the recommended value of the selected warning (FollowAction marks it resolved) and
    ''' opens its editor when the box is checked.
    ''' </summary>
    Private Sub BTN_Follow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_Follow.Click, TREE_Warnings.NodeMouseDoubleClick
        Dim nDS As Integer, nW As Integer
        SelectedIndices(nDS, nW)
        If nDS < 0 Or nW < 0 Then Exit Sub
        Try
            Dim W As MOD_Warnings.Warning = DesignSections(nDS).MyWarnings(nW)
            If W.IsResolved Then Exit Sub
            Dim LaunchFormB As Boolean = CHK_LaunchForm.Checked
            Dim tempBwallEdited As Boolean = False
            W.FollowAction(W, DesignSections, Soils, Struts, Slabs, Tiebacks, LaunchFormB, tempBwallEdited)
            ItemsChangedB = True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "DEEP: Warning not followed")
        End Try
        UpdateTree(nDS, nW)
    End Sub

    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub

End Class
