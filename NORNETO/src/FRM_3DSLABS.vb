' Lets the user edit a working copy of the global Slabs3D array in a modal dialog. The second
' constructor fills the pick lists from the global Slabs, Perimeters3D, Surfaces3D and
' DesignSections arrays, copies every Slabs3D entry into S3D with Copy_Slab3D, selects entry nS
' and blocks in ShowDialog. Selecting an item in LST loads that record into the controls through
' UpdateSLB, and each control handler writes its value back into S3D at LST.SelectedIndex, so S3D
' indices must stay aligned with LST items. OK copies S3D back over Slabs3D, or sets Slabs3D to
' Nothing when S3D is empty, while Cancel leaves the globals unchanged.
Option Explicit On
Imports System.Xml
Imports System.Windows.Forms

Public Class FRM_3Dslabs
    ''' <summary>
    ''' Highest stage index; new entries get IsActive sized 0..NstagesMax. Only the second
    ''' constructor sets it, so it stays 0 otherwise.
    ''' </summary>
    Dim NstagesMax As Integer = 0
    ''' <summary>
    ''' Working copy edited by the dialog, with element N matching LST item N; it reaches Slabs3D
    ''' only through BTNOk_Click.
    ''' </summary>
    Dim S3D() As MOD_Draw2DPlan.Slab3D

    ''' <summary>
    ''' Builds and localizes the form, then passes its controls to AddControlFormToXml with the
    ''' given document and node; it loads no slab data and does not show the form.
    ''' </summary>
    Public Sub New(ByRef xDoc As XmlDocument,
    ByRef node As XmlElement)

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
        ' Aggiunge le eventuali ulteriori istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        InitFormLocale()
        AddControlFormToXml(Me, xDoc, node)
    End Sub
    ''' <summary>
    ''' nS is the entry selected on opening and nMaxS the highest stage index; the constructor
    ''' returns only after the dialog closes.
    ''' </summary>
    Public Sub New(nS As Integer, nMaxS As Integer)

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
        ' Aggiunge le eventuali ulteriori istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        InitFormLocale()
        NstagesMax = nMaxS
        Dim N As Integer
        Dim NLast As Integer
        Dim V As String

        ' Each global array is read in its own Try, so an unset (Nothing) array throws on
        ' GetUpperBound and only leaves its own list empty.
        Try
            NLast = Slabs.GetUpperBound(0)
            For N = 0 To NLast
                CBX_Index.Items.Add(Slabs(N).Name)
            Next
        Catch ex As Exception

        End Try

        Try
            Update_PERlist(Perimeters3D)
        Catch ex As Exception

        End Try

        Try
            Update_SUR3Dlist(Surfaces3D)
        Catch ex As Exception

        End Try
        Try
            NLast = DesignSections.GetUpperBound(0)
            For N = 0 To NLast
                CBX_DS.Items.Add(DesignSections(N).Name)
            Next
        Catch ex As Exception

        End Try

        'reset support lista
        Try
            ' The support list starts from design section 0; CBX_DS_SelectedIndexChanged later
            ' rebuilds it for the chosen section through UpdateSupList.
            NLast = DesignSections(0).Supports.GetUpperBound(0)
            For N = 0 To NLast
                ' A support at index 2 with Z 3.456 is listed as "2: El= 3.46".
                V = N & ": El= " & Math.Round(DesignSections(0).Supports(N).Z, 2)
                CBX_SUP.Items.Add(V)
            Next
            CBX_SUP.Enabled = True
        Catch ex As Exception
            CBX_SUP.Enabled = False
        End Try
        'reset list Slabs3D
        Dim NS3 As Integer
        ' Copies rather than references each record, so edits do not reach Slabs3D until OK.
        Try
            NS3 = Slabs3D.GetUpperBound(0)


            ReDim S3D(NS3)
            For N = 0 To NS3
                V = Slabs3D(N).Name
                LST.Items.Add(V)
                Copy_Slab3D(Slabs3D(N), S3D(N))
            Next
        Catch ex As Exception
            ' Marks an unset Slabs3D as empty so the edit groups are disabled below.
            NS3 = -1
        End Try
        ' Both combos end up disabled when Perimeters3D is unset (Update_PERlist disables both) or
        ' when no surface is linked to a valid perimeter.
        If Not CBX_PER.Enabled And Not CBX_SUR.Enabled Then
            BTNNew.Enabled = False
        End If
        If NS3 >= 0 Then
            GRB_1.Enabled = True
            GRB_Act.Enabled = True
            ' Setting the index raises LST_SelectedIndexChanged, which loads the record into the
            ' controls.
            LST.SelectedIndex = nS
        Else
            GRB_1.Enabled = False
            GRB_Act.Enabled = False
        End If
        ' Blocks here until BTNOk_Click or BTNCancel_Click hides the form.
        Me.ShowDialog()
    End Sub
    ''' <summary>
    ''' Fills the perimeter combo; an unset array disables the perimeter and surface combos and the
    ''' New button.
    ''' </summary>
    Private Sub Update_PERlist(P() As Perimeter3D)
        Dim N As Integer
        Dim NS As Integer
        Dim NN As Integer
        Dim V As String

        Try    'reset combo perimeter3d
            NS = P.GetUpperBound(0)
            For N = 0 To NS
                V = P(N).Name
                CBX_PER.Items.Add(V)
            Next
        Catch ex As Exception
            CBX_PER.Enabled = False
            CBX_SUR.Enabled = False
            BTNNew.Enabled = False

        End Try

    End Sub
    Private Sub Update_SUR3Dlist(ByRef S() As Surface3D)
        Dim N As Integer
        Dim NS As Integer
        Dim V As String
        Dim isP As Boolean
        Try    'reset combo surface3d
            NS = S.GetUpperBound(0)
            For N = 0 To NS
                V = S(N).Name
                CBX_SUR.Items.Add(V)
            Next
            ' The surface combo stays usable only if at least one surface has UsePerimeter >= 0
            ' and an iPER inside Perimeters3D's bounds; an unset Perimeters3D throws here and also
            ' disables it.
            For N = 0 To NS
                If S(N).UsePerimeter >= 0 And S(N).iPER >= 0 And S(N).iPER <= Perimeters3D.GetUpperBound(0) Then
                    isP = True
                    Exit For
                End If
            Next
            If Not isP Then
                CBX_SUR.Enabled = False
                RB_SUR.Enabled = False
            End If
        Catch ex As Exception
            CBX_SUR.Enabled = False
            RB_SUR.Enabled = False
        End Try
    End Sub
    ''' <summary>
    ''' Pushes one record into the controls. Setting a control raises its change handler, which
    ''' writes the value back into S3D at the current index. CBX_DS is set before CBX_SUP so the
    ''' support list matches the section.
    ''' </summary>
    Private Sub UpdateSLB(ByRef S As Slab3D)
        Dim N As Integer
        Dim K As Integer
        TXT_Name.Text = S.Name
        LST_Allign.SelectedIndex = S.Allign
        CBX_Index.SelectedIndex = S.SL_Index
        CBX_DS.SelectedIndex = S.DS_Index
        Try
            ' A negative SP_Index leaves the support choice as it was; an index past the list's
            ' end is swallowed by the Catch.
            If S.SP_Index >= 0 Then
                CBX_SUP.SelectedIndex = S.SP_Index
            End If
        Catch ex As Exception

        End Try

        CHK_UseDS.Checked = S.RelateToDS
        CHK_UseSurACT.Checked = S.ACT_SUR
        ' Type 0 selects the perimeter radio button and 1 the surface one, each only if its combo
        ' is enabled.
        Select Case S.Type
            Case 0
                If CBX_PER.Enabled Then
                    RB_PER.Checked = True
                End If
            Case 1
                If CBX_SUR.Enabled Then
                    RB_SUR.Checked = True
                End If
        End Select
        If CBX_PER.Enabled Then CBX_PER.SelectedIndex = S.PER_Index
        If CBX_SUR.Enabled Then CBX_SUR.SelectedIndex = S.SUR_Index
        CHK_UseDS.Checked = S.RelateToDS
        CHK_UserZ.Checked = S.UserZ
        CHK_Zds.Checked = S.AutoSupZ
        CHK_userAct.Checked = S.UserActive
        TXT_Z.Text = S.Z
        TXT_Zoff.Text = S.Zoff
        ' Rebuilds the stage grid with one row per IsActive element: 1 for True, 0 for False. Rows
        ' are labelled with their index.
        If DGR_ACT.Enabled Then
            DGR_ACT.Rows.Clear()
            Try
                K = S.IsActive.GetUpperBound(0)
                For N = 0 To K
                    DGR_ACT.Rows.Add()
                    DGR_ACT.Rows(N).HeaderCell.Value = N.ToString
                    If S.IsActive(N) Then
                        DGR_ACT.Item(0, N).Value = 1
                    Else
                        DGR_ACT.Item(0, N).Value = 0
                    End If
                Next
            Catch ex As Exception

            End Try

        End If

    End Sub
    ''' <summary>
    ''' Rebuilds the support combo from the section's supports and disables it when the section has
    ''' none (Nothing).
    ''' </summary>
    Private Sub UpdateSupList(ByRef DS As MOD_DesignSections.DesignSection)
        Dim NS As Integer
        Dim S As String
        Dim N As Integer
        Dim NMax As Integer
        CBX_SUP.Items.Clear()
        Try
            NS = DS.Supports.GetUpperBound(0)
            CBX_SUP.Enabled = True
            NMax = NS
            For N = 0 To NMax
                S = N & ": EL= " & Math.Round(DS.Supports(N).Z, 2)
                CBX_SUP.Items.Add(S)
            Next
        Catch ex As Exception
            CBX_SUP.Enabled = False
        End Try
    End Sub
    ''' <summary>
    ''' Appends names without clearing LST first, and enables GRB_1 only if the array is set.
    ''' </summary>
    Private Sub update_Slablist(ByRef S() As Slab3D)
        Dim N As Integer
        Dim NS As Integer
        Dim V As String

        Try
            NS = S.GetUpperBound(0)
            For N = 0 To NS
                LST.Items.Add(S(N).Name)
            Next

            GRB_1.Enabled = True
        Catch ex As Exception
            GRB_1.Enabled = False
        End Try
    End Sub
    ''' <summary>
    ''' Appends a default record at index LST.Items.Count. With 3 items, nS becomes 3 and the name
    ''' is "3D-Surface 3".
    ''' </summary>
    Private Sub BTNNew_Click(sender As Object, e As EventArgs) Handles BTNNew.Click
        Dim nS As Integer
        Dim N As Integer
        Try
            nS = LST.Items.Count - 1
        Catch ex As Exception

        End Try
        If nS < 0 Then nS = -1
        nS += 1
        ReDim Preserve S3D(nS)

        S3D(nS).Name = "3D-Surface " & nS
        S3D(nS).Type = 0
        S3D(nS).SL_Index = 0
        S3D(nS).PER_Index = 0
        Try
            If Perimeters3D.GetUpperBound(0) >= 0 Then
                RB_PER.Enabled = True
                CBX_PER.Enabled = True
            Else
                RB_PER.Enabled = False
                CBX_PER.Enabled = False
            End If
        Catch ex As Exception

        End Try
        Try
            ' All stages start active. With NstagesMax = 4, IsActive gets elements 0..4, all True.
            ReDim S3D(nS).IsActive(NstagesMax)
            For N = 0 To NstagesMax
                S3D(nS).IsActive(N) = True
            Next
        Catch ex As Exception

        End Try
        If nS >= 0 Then
            LST.Enabled = True
            GRB_1.Enabled = True
            GRB_Act.Enabled = True
            BTNdelete.Enabled = True
        End If
        Try
            LST.Items.Add(S3D(nS).Name)
            ' Selecting the new item loads its defaults into the controls through
            ' LST_SelectedIndexChanged.
            LST.SelectedIndex = nS
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Removes the selected record and keeps S3D aligned with LST. With 4 records and item 1
    ''' selected, records 2 and 3 are copied down to 1 and 2, and S3D shrinks to 0..2.
    ''' </summary>
    Private Sub BTNdelete_Click(sender As Object, e As EventArgs) Handles BTNdelete.Click
        Dim N As Integer
        Dim nS As Integer
        Dim Nclick As Integer
        Try
            nS = LST.Items.Count - 1
        Catch ex As Exception
            nS = -1
        End Try
        If nS >= 0 Then
            Nclick = LST.SelectedIndex
            If Nclick >= 0 Then
                ' Deleting the only record leaves S3D as Nothing, which OK turns into Slabs3D =
                ' Nothing.
                If nS = 0 Then
                    S3D = Nothing
                    LST.Items.Clear()
                    GRB_1.Enabled = False
                    BTNdelete.Enabled = False
                    GRB_Act.Enabled = False
                ElseIf Nclick = nS Then
                    ReDim Preserve S3D(nS - 1)
                    LST.Items.RemoveAt(Nclick)
                Else
                    For N = Nclick To nS - 1
                        Copy_Slab3D(S3D(N + 1), S3D(N))
                    Next
                    ReDim Preserve S3D(nS - 1)
                    LST.Items.RemoveAt(Nclick)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Commits the working copy. An unset S3D throws on GetUpperBound and is treated as empty.
    ''' </summary>
    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles BTNOk.Click
        Dim N As Integer
        Dim NS As Integer
        Try
            NS = S3D.GetUpperBound(0)
        Catch ex As Exception
            NS = -1
        End Try
        If NS >= 0 Then
            Try
                ' ReDim without Preserve discards the previous Slabs3D contents before copying.
                ReDim Slabs3D(NS)
                For N = 0 To NS
                    Copy_Slab3D(S3D(N), Slabs3D(N))
                Next
            Catch ex As Exception

            End Try
        Else
            Try
                Slabs3D = Nothing
            Catch ex As Exception

            End Try
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Copies field by field into S2, which is passed ByRef so array elements are updated in place.
    ''' IsActive is rebuilt in a new array, so the two records do not share it.
    ''' </summary>
    Private Sub Copy_Slab3D(ByRef S1 As Slab3D, ByRef S2 As Slab3D)
        Dim N As Integer
        Dim N1 As Integer
        S2.ACT_SUR = S1.ACT_SUR
        S2.Allign = S1.Allign
        S2.AutoSupZ = S1.AutoSupZ

        S2.DS_Index = S1.DS_Index
        S2.Name = S1.Name
        S2.PER_Index = S1.PER_Index
        S2.RelateToDS = S1.RelateToDS
        S2.SL_Index = S1.SL_Index
        S2.SP_Index = S1.SP_Index

        S2.UserActive = S1.UserActive

        S2.SUR_Index = S1.SUR_Index
        S2.Type = S1.Type
        S2.UserZ = S1.UserZ
        S2.Z = S1.Z
        S2.Zoff = S1.Zoff
        Try
            N1 = S1.IsActive.GetUpperBound(0)
        Catch ex As Exception
            N1 = -1
        End Try
        ' A missing IsActive in the source becomes a single False element in the copy.
        If N1 >= 0 Then
            ReDim S2.IsActive(N1)
            For N = 0 To N1
                S2.IsActive(N) = S1.IsActive(N)
            Next
        Else
            ReDim S2.IsActive(0)
            S2.IsActive(0) = False
        End If

    End Sub
    ''' <summary>
    ''' Stores the chosen design section and rebuilds the support list so SP_Index stays within that
    ''' section's supports.
    ''' </summary>
    Private Sub CBX_DS_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CBX_DS.SelectedIndexChanged
        Dim N As Integer
        Dim N1 As Integer
        Dim NS As Integer
        Dim nS3 As Integer
        nS3 = LST.SelectedIndex
        If nS3 >= 0 Then
            Try
                NS = CBX_DS.SelectedIndex
                ' With no section chosen (-1), section 0 is used.
                NS = Math.Max(0, NS)

                If NS >= 0 Then
                    If nS3 >= 0 Then S3D(nS3).DS_Index = NS
                    UpdateSupList(DesignSections(NS))
                    Try
                        N = DesignSections(NS).Supports.GetUpperBound(0)
                        ' Resets a support index that does not exist in the new section. SP_Index
                        ' 5 with 3 supports (bound 2) becomes 0.
                        If S3D(nS3).SP_Index > N Then
                            S3D(nS3).SP_Index = 0
                            CBX_SUP.SelectedIndex = 0
                        Else
                            CBX_SUP.SelectedIndex = S3D(nS3).SP_Index
                        End If
                        CBX_SUP.Enabled = True
                    Catch ex As Exception
                        ' A section without supports clears and disables the support combo.
                        CBX_SUP.Items.Clear()
                        CBX_SUP.Enabled = False
                    End Try
                Else

                End If
            Catch ex As Exception

            End Try

        End If
    End Sub
    ''' <summary>
    ''' Stores the surface index, or -1 when the surface combo is disabled.
    ''' </summary>
    Private Sub CBX_SUR_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CBX_SUR.SelectedIndexChanged
        Dim N As Integer
        Dim N1 As Integer
        Try
            N = LST.SelectedIndex
            If N >= 0 Then
                N1 = CBX_SUR.SelectedIndex
                If CBX_SUR.Enabled Then S3D(N).SUR_Index = N1 Else S3D(N).SUR_Index = -1
            End If
            CBX_SUP.Enabled = True
        Catch ex As Exception
            CBX_SUP.Enabled = False
            CHK_UseDS.Checked = False
        End Try
    End Sub
    ''' <summary>
    ''' Hides without copying, so the edits in S3D are dropped.
    ''' </summary>
    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles BTNCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    ''' <summary>
    ''' An empty name is stored as a single space, and the list text is refreshed to match.
    ''' </summary>
    Private Sub TXT_NameVAL(sender As Object, e As EventArgs) Handles TXT_Name.Validated
        Dim NS As String
        Dim N As Integer
        Dim S As String
        Dim SB As String
        ErrorProvider1.SetError(sender, "")

        Try
            N = LST.SelectedIndex
            If TXT_Name.Text <> "" Then
                S = TXT_Name.Text
                S3D(N).Name = S
            Else
                S3D(N).Name = " "
            End If
            LST.Items.Item(N) = S3D(N).Name
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Rebuilds IsActive from the grid, leaving out the last row (Rows.Count - 2). With 6 rows,
    ''' elements 0..4 are read. ReDim resets every element to False, so a cell that is neither 0 nor
    ''' 1 leaves its stage inactive.
    ''' </summary>
    Private Sub DGR_ACT_Validated(sender As Object, e As EventArgs) Handles DGR_ACT.Validated
        Dim nMax As Integer

        Dim N As Integer
        Dim NX As Integer
        Dim SB As String
        Dim NS3 As Integer
        Dim V As Integer

        If Not DGR_ACT.Enabled Then Exit Sub
        Try
            NS3 = LST.SelectedIndex

            nMax = DGR_ACT.Rows.Count - 2
            If nMax >= 0 Then
                ReDim S3D(NS3).IsActive(nMax)
                For N = 0 To nMax
                    ' A cell that cannot convert to Integer throws, and the Catch leaves the
                    ' remaining stages False.
                    V = DGR_ACT.Item(0, N).Value
                    DGR_ACT.Rows(N).HeaderCell.Value = N.ToString
                    If V = 0 Then
                        S3D(NS3).IsActive(N) = False
                    ElseIf V = 1 Then
                        S3D(NS3).IsActive(N) = True
                    End If
                Next
            Else
                ReDim S3D(NS3).IsActive(0)
            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' TXT_Zvalidating has already rejected non-numeric text, so the conversion into Z succeeds.
    ''' </summary>
    Private Sub TXT_Z_Validated(sender As Object, e As EventArgs) Handles TXT_Z.Validated

        Dim N As Integer
        Try
            N = LST.SelectedIndex
            If N >= 0 Then
                S3D(N).Z = TXT_Z.Text
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Stored only after TXT_Zvalidating has accepted the text.
    ''' </summary>
    Private Sub TXT_Zoff_Validated(sender As Object, e As EventArgs) Handles TXT_Zoff.Validated

        Dim N As Integer
        Try
            N = LST.SelectedIndex
            If N >= 0 Then
                S3D(N).Zoff = TXT_Zoff.Text
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Shared by TXT_Z and TXT_Zoff. Converting the text to Double throws on non-numeric input;
    ''' that sets the error icon and cancels validation, so focus stays and the Validated handler
    ''' that stores the value does not run.
    ''' </summary>
    Private Sub TXT_Zvalidating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles TXT_Z.Validating, TXT_Zoff.Validating

        Dim V As String
        Dim VAL As Double
        Dim MSG As String = "Enter numeric value"
        Try
            V = sender.text
            VAL = V
            e.Cancel = False
            ErrorProvider1.SetError(sender, "")
        Catch ex As Exception
            ErrorProvider1.SetError(sender, MSG)
            e.Cancel = True
        End Try
    End Sub

    Private Sub CHK_UserAct_Validated(sender As Object, e As EventArgs) Handles CHK_userAct.Validated
        Dim NS3 As Integer
        Try
            NS3 = LST.SelectedIndex
            If NS3 >= 0 Then
                S3D(NS3).UserActive = CHK_userAct.Checked
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The support choice is stored on validation rather than on each selection change.
    ''' </summary>
    Private Sub CBX_SP_Index_Validated(sender As Object, e As EventArgs) Handles CBX_SUP.Validated
        Dim NS3 As Integer
        Try
            NS3 = LST.SelectedIndex
            If NS3 >= 0 Then
                S3D(NS3).SP_Index = CBX_SUP.SelectedIndex
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Loads the newly selected record; -1 (an empty or cleared list) loads nothing.
    ''' </summary>
    Private Sub LST_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LST.SelectedIndexChanged
        Dim Nc As Integer
        Try
            Nc = LST.SelectedIndex
            If Nc >= 0 Then
                UpdateSLB(S3D(Nc))
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Only the button that becomes checked writes Type, so unchecking the other one does not
    ''' overwrite it.
    ''' </summary>
    Private Sub RB_PER_CheckedChanged(sender As Object, e As EventArgs) Handles RB_PER.CheckedChanged
        Dim Nc As Integer
        Try
            Nc = LST.SelectedIndex
            If Nc >= 0 Then
                If RB_PER.Checked Then S3D(Nc).Type = 0
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sets Type 1 only when this button is the checked one.
    ''' </summary>
    Private Sub RB_SUR_CheckedChanged(sender As Object, e As EventArgs) Handles RB_SUR.CheckedChanged
        Dim Nc As Integer
        Try
            Nc = LST.SelectedIndex
            If Nc >= 0 Then
                If RB_SUR.Checked Then S3D(Nc).Type = 1
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub CHK_UseSurACT_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_UseSurACT.CheckedChanged
        Dim Nc As Integer
        Try
            Nc = LST.SelectedIndex
            If Nc >= 0 Then
                S3D(Nc).ACT_SUR = CHK_UseSurACT.Checked
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Stores the perimeter index as selected, including -1 when nothing is selected.
    ''' </summary>
    Private Sub CBX_PER_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CBX_PER.SelectedIndexChanged
        Dim N As Integer
        Dim Ns As Integer
        Try
            N = LST.SelectedIndex
            If N >= 0 Then
                Ns = CBX_PER.SelectedIndex
                S3D(N).PER_Index = Ns

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Stores the checkbox state in AutoSupZ of the current record.
    ''' </summary>
    Private Sub CHK_Zds_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_Zds.CheckedChanged
        Dim NS3 As Integer
        Dim N As Integer
        Try
            NS3 = LST.SelectedIndex
            If NS3 >= 0 Then
                S3D(NS3).AutoSupZ = CHK_Zds.Checked
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Stores the checkbox state in UserZ of the current record.
    ''' </summary>
    Private Sub CHK_UserZ_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_UserZ.CheckedChanged
        Dim NS3 As Integer
        Dim N As Integer
        Try
            NS3 = LST.SelectedIndex
            If NS3 >= 0 Then
                S3D(NS3).UserZ = CHK_UserZ.Checked
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Stores the alignment choice's index in Allign.
    ''' </summary>
    Private Sub LST_Allign_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LST_Allign.SelectedIndexChanged, LST_Allign.SelectedIndexChanged
        Dim NS3 As Integer
        Dim N As Integer
        Try
            NS3 = LST.SelectedIndex
            If NS3 >= 0 Then
                S3D(NS3).Allign = LST_Allign.SelectedIndex
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Stores the checkbox state in RelateToDS.
    ''' </summary>
    Private Sub CHK_UseDS_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_UseDS.CheckedChanged
        Try
            Dim NS3 As Integer = LST.SelectedIndex
            If NS3 >= 0 Then
                S3D(NS3).RelateToDS = CHK_UseDS.Checked
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Delegates to MOD_Localization.InitFormLocale; both constructors call this right after
    ''' InitializeComponent.
    ''' </summary>
    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub

End Class
