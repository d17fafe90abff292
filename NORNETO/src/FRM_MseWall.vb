''' <summary>
''' Editor of one MSE wall of the current design section: name, wall type and the stages in which
''' the wall is active (the blocks themselves come from the points the user clicked). The dialog runs
''' inside the constructor. MSEwall is a class, so OK writes straight into the wall; GetValues tells
''' the caller whether it did.
''' </summary>
Public Class FRM_MseWall
    ''' <summary>
    ''' Set True only by OK.
    ''' </summary>
    Public GetValues As Boolean = False
    Dim MyMSE As MOD_MSE.MSEwall

    ''' <summary>
    ''' Builds the controls and adds them to the localization XML without showing the dialog.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        InitializeComponent()
        InitFormLocale()
        MOD_Localization.AddControlFormToXml(Me, xDoc, node)
    End Sub

    ''' <summary>
    ''' Edits MSE wall n of the current design section (or of the section it takes its data from).
    ''' </summary>
    Public Sub New(ByRef n As Integer)
        Me.New(DesignSections(MOD_DesignSections.GetMyDSparent(DesignSections, nDesignSection)).MSEwalls(n))
    End Sub

    ''' <summary>
    ''' Edits the wall given, e.g. one just generated from the user's points.
    ''' </summary>
    Friend Sub New(ByRef W As MOD_MSE.MSEwall)
        GetValues = False
        InitializeComponent()
        InitFormLocale()
        MyMSE = W
        LAB_U_Height.Text = GeneralInfo.UnitL
        ' WallType 0 is a contiguous wall, 1 and 2 are block walls.
        CBX_WallType.Items.Add("Contiguous wall")
        CBX_WallType.Items.Add("Block wall")
        CBX_WallType.Items.Add("Block wall (type 2)")
        UpdateMseForm(MyMSE)
        Me.ShowDialog()
        If GetValues Then
            GetMse(MyMSE)
            Try
                MOD_DesignSections.UpdateBitmapsNow(DesignSections, False, nDesignSection)
                MOD_DesignSections.ExamineAllLinks(nDesignSection, DesignSections)
            Catch ex As Exception
            End Try
        End If
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' The number of block rows and the height (from the lowest to the highest block corner) are
    ''' shown for information.
    ''' </summary>
    Private Sub UpdateMseForm(ByRef W As MOD_MSE.MSEwall)
        Dim i, j, k As Integer
        Dim zMin As Double = Double.MaxValue, zMax As Double = Double.MinValue
        TXT_Name.Text = W.Name
        Try : CBX_WallType.SelectedIndex = W.WallType : Catch ex As Exception : CBX_WallType.SelectedIndex = 0 : End Try
        Try
            TXT_Rows.Text = W.MyBlockRows.GetUpperBound(0) + 1
            For i = 0 To W.MyBlockRows.GetUpperBound(0)
                For j = 0 To W.MyBlockRows(i).Blocks.GetUpperBound(0)
                    For k = 0 To 3
                        zMin = Math.Min(zMin, W.MyBlockRows(i).Blocks(j).Z(k))
                        zMax = Math.Max(zMax, W.MyBlockRows(i).Blocks(j).Z(k))
                    Next
                Next
            Next
            TXT_Height.Text = Math.Round(zMax - zMin, GeneralInfo.RoundDX + 2)
        Catch ex As Exception
            TXT_Rows.Text = "0"
            TXT_Height.Text = "0"
        End Try
        DGR_Stages.Rows.Clear()
        Try
            For i = 0 To W.IsActive.GetUpperBound(0)
                DGR_Stages.Rows.Add(i, W.IsActive(i))
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub GetMse(ByRef W As MOD_MSE.MSEwall)
        Dim i As Integer
        W.Name = TXT_Name.Text
        W.WallType = Math.Max(CBX_WallType.SelectedIndex, 0)
        Try
            For i = 0 To Math.Min(W.IsActive.GetUpperBound(0), DGR_Stages.Rows.Count - 1)
                W.IsActive(i) = CBool(DGR_Stages.Item(1, i).Value)
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub DGR_Stages_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DGR_Stages.DataError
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
        DGR_Stages.EndEdit()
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
