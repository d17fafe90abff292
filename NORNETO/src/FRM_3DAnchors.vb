''' <summary>
''' Edits a list of 3D anchor records through a modal dialog, working on a private array that the
''' parameterless constructor fills from the global Anchors3D. That constructor also fills the
''' lookup combos from NODES, Tiebacks and WaleSegments, then shows the dialog. Choosing an item in
''' LST_TB loads that record into the controls. Each control's Changed or Validated handler then
''' writes its value back into the record at LST_TB.SelectedIndex, and the Validating handlers
''' reject non-numeric text first. OK copies the working array back to Anchors3D, while Cancel only
''' hides the form. The other constructor only registers the form's controls with an XML document.
''' </summary>
Public Class FRM_3DAnchors

    ''' <summary>
    ''' Working array edited by the form. Every handler indexes it by LST_TB.SelectedIndex, so list
    ''' position and array position must stay aligned.
    ''' </summary>
    Private STR3D() As Anchor3D
    ''' <summary>
    ''' Set while the wale-segment combo handlers choose a wale-node entry in code, so the wale-node
    ''' Validated handlers do not overwrite N1/N2 during that selection.
    ''' </summary>
    Private IsUpdating As Boolean = False
    ''' <summary>
    ''' Loads no anchor data and does not show the dialog; it only passes the localized form to
    ''' AddControlFormToXml.
    ''' </summary>
    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()
        AddControlFormToXml(Me, xDoc, node)

    End Sub
    ''' <summary>
    ''' Editing constructor: builds the working copy, fills the lookup lists, then blocks in
    ''' ShowDialog, so it returns only after OK or Cancel hides the form.
    ''' </summary>
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim S As Integer
        Dim UB As Integer
        InitFormLocale()
        ' GetUpperBound throws when Anchors3D has never been dimensioned. UB = -1 then marks "no
        ' anchors", which selects the disabled state below.
        Try
            UB = Anchors3D.GetUpperBound(0)
        Catch Ex As Exception
            UB = -1
        End Try

        ' Each lookup fill has its own Try, so a missing NODES, Tiebacks or WaleSegments array
        ' does not stop the others from loading.
        Try
            Update_NODES(NODES)
        Catch ex As Exception

        End Try

        Try
            Update_SECLIST(False)
        Catch Ex As Exception

        End Try

        Try
            Update_WaleSegs()
        Catch ex As Exception

        End Try

        ' Example: with three global anchors UB is 2, STR3D gets indices 0..2 and the edit groups
        ' are enabled. With none, they stay disabled until BTNNew adds a record.
        If UB >= 0 Then
            ReDim STR3D(UB)
            For S = 0 To UB
                STR3D(S) = Anchors3D(S)
            Next
            LST_TB.Enabled = True
            GBR_0.Enabled = True
            GRB_1.Enabled = True
            GRB_2.Enabled = True
            BTNdelete.Enabled = True
        Else
            LST_TB.Enabled = False
            GBR_0.Enabled = False
            GRB_1.Enabled = False
            GRB_2.Enabled = False
            BTNdelete.Enabled = False
        End If
        ' Setting SelectedIndex to 0 raises LST_TB_SelectedIndexChanged, which loads record 0 into
        ' the controls. On an empty list the assignment throws and is swallowed.
        Try
            update_TBlist(STR3D)
            LST_TB.SelectedIndex = 0
        Catch ex As Exception

        End Try

        Me.ShowDialog()
    End Sub
#Region "SUBS for GUI"
    ''' <summary>
    ''' Fills CBX_SEC with the Tiebacks names in array order, so a combo index is a Tiebacks index,
    ''' which is what TB_Index stores.
    ''' </summary>
    Private Sub Update_SECLIST(ByVal UseConc As Boolean)
        Dim I As Integer, UB As Integer

        Try
            LST_TB.Items.Clear()

            UB = Tiebacks.GetUpperBound(0)
            For I = 0 To UB
                CBX_SEC.Items.Add(Tiebacks(I).Name)
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Both wale combos list WaleSegments in array order, so WS_Index1/WS_Index2 are direct indices
    ''' into it. If the array is undimensioned, the exception disables the wale options and both
    ''' auto flags.
    ''' </summary>
    Private Sub Update_WaleSegs()
        Dim I As Integer, UB As Integer
        Try
            UB = WaleSegments.GetUpperBound(0)
            For I = 0 To UB
                CBX_WS1.Items.Add(WaleSegments(I).Name)
                CBX_WS2.Items.Add(WaleSegments(I).Name)
            Next
        Catch ex As Exception
            RB_UseWale1.Enabled = False
            RB_UseWale2.Enabled = False
            CHK_AutoGEN.Enabled = False
            CHK_AutoAngle.Enabled = False
        End Try
    End Sub
    ''' <summary>
    ''' Adds names in array order, so list index N maps to S(N). An undimensioned array throws and
    ''' leaves the edit groups disabled.
    ''' </summary>
    Private Sub update_TBlist(ByRef S() As Anchor3D)
        Dim I As Integer
        Dim UB As Integer
        Try
            UB = S.GetUpperBound(0)
            For I = 0 To UB
                LST_TB.Items.Add(S(I).Name)
            Next
            GBR_0.Enabled = True
            GRB_1.Enabled = True
            GRB_2.Enabled = True

        Catch ex As Exception
            GBR_0.Enabled = False
            GRB_1.Enabled = False
            GRB_2.Enabled = False
        End Try

    End Sub
    ''' <summary>
    ''' Both general-node combos list NODES in order, so indices taken from CBX_GNode1/2 are indices
    ''' into NODES.
    ''' </summary>
    Private Sub Update_NODES(ByVal N() As NODE)
        Dim I As Integer
        Dim UB As Integer
        Try
            UB = N.GetUpperBound(0)
            For I = 0 To UB
                CBX_GNode1.Items.Add(N(I).Name)
                CBX_GNode2.Items.Add(N(I).Name)
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Pushes one record into the controls. Setting SelectedIndex and Checked raises the change
    ''' handlers, which write the same values back into STR3D at the selected index.
    ''' </summary>
    Private Sub Update_Anchor3D(ByRef S As Anchor3D)

        TXT_Name.Text = S.Name
        ' Numeric fields go into Text through VB implicit conversion to String.
        TXT_AngleXY.Text = S.angleB
        TXT_AngleZ.Text = S.angleZ
        TXT_Lfix.Text = S.Lfix
        TXT_Lfree.Text = S.Lfree
        CHK_AutoAngle.Checked = S.AutoAngle
        CBX_SEC.SelectedIndex = S.TB_Index
        CHK_AutoGEN.Checked = S.AutoGEN

        ' Checking a radio button raises its CheckedChanged handler, which switches between the
        ' wale-segment controls and the general-node combo.
        If S.UseWale1 = True Then
            RB_UseWale1.Checked = True
            CBX_WS1.SelectedIndex = S.WS_Index1
            CBX_WS1_N.Enabled = True
        Else
            RB_GenNode1.Checked = True
            CBX_WS2_N.Enabled = False
        End If
        ' N1 is shown in CBX_GNode1 even for a wale end. CBX_GNode1_SelectedIndexChanged then
        ' writes the same index back into N1.
        CBX_GNode1.SelectedIndex = S.N1


        CHK_UseEndPoint.Checked = S.UseNode2
        If S.UseWale2 = True Then
            RB_UseWale2.Checked = True

            CBX_WS2_N.Enabled = True
            CBX_WS2.SelectedIndex = S.WS_Index2
        Else
            RB_GenNode2.Checked = True
            CBX_WS2_N.Enabled = False
        End If
        CBX_GNode2.SelectedIndex = S.N2

        TXT_Coff1.Text = S.Xoff1
        TXT_Coff2.Text = S.Xoff2

        ' Grid rows mirror IsActive. A record without an IsActive array gets a single True entry,
        ' so at least one row appears. Example: IsActive = {True, False} gives rows "0" and "1"
        ' holding 1 and 0.
        Try
            CHK_userAct.Checked = S.UserActive
            DGR_ACT.Rows.Clear()
            Dim UB As Integer, K As Integer
            Try
                UB = S.IsActive.GetUpperBound(0)
            Catch ex As Exception
                UB = 0
                ReDim S.IsActive(0)
                S.IsActive(0) = True
            End Try

            For K = 0 To UB
                DGR_ACT.Rows.Add()
                DGR_ACT.Rows(K).HeaderCell.Value = K.ToString
                If S.IsActive(K) = True Then DGR_ACT.Item(0, K).Value = 1 Else DGR_ACT.Item(0, K).Value = 0
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Reverse of Update_Anchor3D: reads the controls into the record passed ByRef, updating the
    ''' caller's array element in place. BTNOk_Click calls it to capture edits whose Validated
    ''' events have not fired yet.
    ''' </summary>
    Private Sub Get_Anchor3D(ByRef S As Anchor3D)
        Try
            S.Name = TXT_Name.Text
        Catch ex As Exception
            S.Name = " "
        End Try

        S.WS_Index1 = CBX_WS1.SelectedIndex
        S.WS_Index2 = CBX_WS2.SelectedIndex
        ' Text becomes a number by implicit conversion. Non-numeric text throws out of this Sub,
        ' since it has no Try here, and the caller's catch swallows it, leaving the later fields
        ' unread.
        S.angleB = TXT_AngleXY.Text
        S.angleZ = TXT_AngleZ.Text
        S.Lfix = TXT_Lfix.Text
        S.Lfree = TXT_Lfree.Text
        S.AutoAngle = CHK_AutoAngle.Checked
        S.AutoGEN = CHK_AutoGEN.Checked
        S.TB_Index = CBX_SEC.SelectedIndex
        S.WS_Index1 = CBX_WS1.SelectedIndex

        ' N1 is read from the general-node combo only for a non-wale end. For a wale end, N1 is
        ' set by the wale-node handlers.
        If RB_UseWale1.Checked = True Then
            S.UseWale1 = True
        Else
            S.UseWale1 = False
            S.N1 = CBX_GNode1.SelectedIndex
        End If

        S.UseNode2 = CHK_UseEndPoint.Checked
        S.WS_Index2 = CBX_WS2.SelectedIndex
        If RB_UseWale2.Checked = True Then
            S.UseWale2 = True
        Else
            ' Math.Max keeps N2 at 0 when no general node is selected (SelectedIndex -1).
            S.N2 = Math.Max(CBX_GNode2.SelectedIndex, 0)
            S.UseWale2 = False
        End If

        S.Xoff1 = TXT_Coff1.Text
        S.Xoff2 = TXT_Coff2.Text

    End Sub
#End Region
#Region "INPUT ROUTINES"
    ''' <summary>
    ''' Rebuilds IsActive from the grid. IsActive gets one element fewer than Rows.Count; for
    ''' example, three grid rows give I = 1 and IsActive(0..1). The ReDim without Preserve resets
    ''' every entry to False. A cell value of 1 sets True and 0 sets False.
    ''' </summary>
    Private Sub DGR_ACT_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DGR_ACT.Validated
        Dim S As Integer
        Dim N As Integer
        Dim I As Integer
        If DGR_ACT.Enabled Then
            Try
                N = LST_TB.SelectedIndex
                I = DGR_ACT.Rows.Count - 2
                If I >= 0 Then
                    ReDim STR3D(N).IsActive(I)

                    DGR_ACT.Rows(S).HeaderCell.Value = S.ToString
                    For S = 0 To I
                        I = DGR_ACT.Item(0, S).Value
                        If I = 0 Then
                            STR3D(N).IsActive(S) = False
                        ElseIf I = 1 Then
                            STR3D(N).IsActive(S) = True
                        End If
                    Next
                Else
                    ' With fewer than two rows, a single-element array is kept, and its entry is
                    ' left False.
                    ReDim STR3D(N).IsActive(0)
                End If

            Catch ex As Exception

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Stores the user-active flag on the selected record when the checkbox loses focus. With no
    ''' selection nothing is written.
    ''' </summary>
    Private Sub CHK_UserAct_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHK_userAct.Validated
        Dim I As Integer
        Dim UB As Integer
        Try
            I = LST_TB.SelectedIndex
            If I >= 0 Then
                STR3D(I).UserActive = CHK_userAct.Checked
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Commits the session: captures the current controls into the selected record, then replaces
    ''' Anchors3D with the working array, or sets it to Nothing when the working array is empty.
    ''' </summary>
    Private Sub BTNOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        Dim I As Integer
        Dim UB As Integer
        Dim N As Integer
        Try
            ' Measured on STR3D, so it reflects any records added or deleted during this session.
            UB = STR3D.GetUpperBound(0)
        Catch ex As Exception
            UB = -1
        End Try
        ' With no selection N is -1, and indexing throws. The catch lets the commit continue
        ' without capturing the controls.
        Try
            N = LST_TB.SelectedIndex
            Get_Anchor3D(STR3D(N))

        Catch e2 As Exception

        End Try


        Try
            If UB >= 0 Then
                ReDim Anchors3D(UB)
                For I = 0 To UB
                    Anchors3D(I) = STR3D(I)
                Next
            Else
                Try
                    ' The empty state is Nothing, not an empty array. The constructor detects it
                    ' through the GetUpperBound exception.
                    Anchors3D = Nothing
                Catch exR As Exception

                End Try
            End If
        Catch ex As Exception

        End Try

        ' Hide ends the ShowDialog call inside the constructor.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()


    End Sub
    Private Sub BTNCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub BTNNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNNew.Click
        Dim I As Integer

        Try
            I = LST_TB.Items.Count - 1
        Catch ex As Exception

        End Try
        If I < 0 Then I = -1
        I = I + 1
        ' ReDim Preserve on Nothing creates a new array, so adding works after the last record was
        ' deleted.
        ReDim Preserve STR3D(I)
        STR3D(I).Name = "3D-Anchor " & I
        STR3D(I).Xoff1 = 0
        STR3D(I).UseWale1 = False
        STR3D(I).WS_Index1 = 0
        STR3D(I).UseWale2 = False
        STR3D(I).WS_Index2 = 0
        STR3D(I).N1 = 0
        STR3D(I).N2 = 0

        If I >= 0 Then
            LST_TB.Enabled = True
            GBR_0.Enabled = True
            GRB_1.Enabled = True
            GRB_2.Enabled = True
            BTNdelete.Enabled = True
        End If

        Try
            LST_TB.Items.Add(STR3D(I).Name)
            ' Selecting the new item loads it into the controls via LST_TB_SelectedIndexChanged.
            LST_TB.SelectedIndex = I
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Removes the selected record from both STR3D and LST_TB, keeping them index-aligned. Nothing
    ''' happens without a selection.
    ''' </summary>
    Private Sub BTNdelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNdelete.Click
        Dim I As Integer
        Dim N As Integer
        Dim UB As Integer
        Try
            UB = LST_TB.Items.Count - 1
        Catch ex As Exception
            UB = -1
        End Try
        If UB >= 0 Then
            N = LST_TB.SelectedIndex
            If N >= 0 Then
                ' Deleting the only record returns the form to the empty startup state. OK then
                ' sets Anchors3D to Nothing.
                If UB = 0 Then
                    STR3D = Nothing
                    LST_TB.Items.Clear()

                    GBR_0.Enabled = False
                    GRB_1.Enabled = False
                    GRB_2.Enabled = False

                    LST_TB.Enabled = False
                    BTNdelete.Enabled = False
                Else
                    ' For the last item, the array is trimmed and the selection moved to the
                    ' previous entry before the list item is removed. The reload raised by the
                    ' selection change therefore reads an index that still exists.
                    If N = UB Then
                        ReDim Preserve STR3D(UB - 1)
                        LST_TB.SelectedIndex = UB - 1
                        LST_TB.Items.RemoveAt(N)
                    Else
                        ' Example: five records, delete N = 1. Entries 2..4 shift down to 1..3 and
                        ' the array is trimmed to 0..3.
                        For I = N To UB - 1
                            STR3D(I) = STR3D(I + 1)
                        Next
                        ReDim Preserve STR3D(UB - 1)
                        LST_TB.Items.RemoveAt(N)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lists the two end nodes of the chosen segment, where entry 0 is its N1 and entry 1 its N2,
    ''' then selects the entry matching the record's N1. If N1 matches neither and end 1 uses a
    ''' wale, N1 is reset to the segment's first node.
    ''' </summary>
    Private Sub CBX_WS1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBX_WS1.SelectedIndexChanged

        Dim WS As Integer
        WS = CBX_WS1.SelectedIndex
        Dim N As Integer, N1 As Integer, N2 As Integer, SNode As String

        Try
            CBX_WS1_N.Items.Clear()
        Catch ex As Exception

        End Try

        Try
            ' When WS is -1, N1 and N2 stay 0, so both entries show the name of NODES(0).
            If WS >= 0 Then N1 = WaleSegments(WS).N1
            SNode = NODES(N1).Name
            CBX_WS1_N.Items.Add(SNode)
            If WS >= 0 Then N2 = WaleSegments(WS).N2
            SNode = NODES(N2).Name
            CBX_WS1_N.Items.Add(SNode)
            N = LST_TB.SelectedIndex
            If N >= 0 Then
                ' Keeps CBX_WS_Node1VAL from writing N1 while the entry is chosen in code.
                IsUpdating = True
                ' Example: segment nodes 4 and 9. Record N1 = 9 selects entry 1. Record N1 = 2
                ' selects entry 0 and, on a wale end, sets N1 to 4. Case N1 is tested first.
                Select Case STR3D(N).N1
                    Case N1 : CBX_WS1_N.SelectedIndex = 0
                    Case N2 : CBX_WS1_N.SelectedIndex = 1
                    Case Else
                        CBX_WS1_N.SelectedIndex = 0
                        If STR3D(N).UseWale1 Then STR3D(N).N1 = N1
                End Select
                IsUpdating = False

            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Switching end 1 to a wale enables the segment, segment-node and offset controls and disables
    ''' the general-node combo. It also stores the flag on the selected record.
    ''' </summary>
    Private Sub RB_UseWale1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_UseWale1.CheckedChanged
        If RB_UseWale1.Checked = True Then
            Try
                Dim I As Integer
                I = LST_TB.SelectedIndex
                STR3D(I).UseWale1 = True
            Catch ex As Exception

            End Try
            CBX_WS1.Enabled = True
            CBX_WS1_N.Enabled = True
            TXT_Coff1.Enabled = True
            CBX_GNode1.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' General-node counterpart of RB_UseWale1. With no selection the index -1 throws, and only the
    ''' control states change.
    ''' </summary>
    Private Sub RB_GenNode1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_GenNode1.CheckedChanged
        Dim I As Integer
        Dim UB As Integer
        If RB_GenNode1.Checked = True Then
            Try
                I = LST_TB.SelectedIndex
                STR3D(I).UseWale1 = False
            Catch ex As Exception

            End Try
            CBX_WS1_N.Enabled = False
            CBX_WS1.Enabled = False
            TXT_Coff1.Enabled = False
            CBX_GNode1.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Same flow as CBX_WS1_SelectedIndexChanged for end 2, but it also stores the segment index in
    ''' WS_Index2 here. End 1 stores WS_Index1 in CBX_WS1_Validated and Get_Anchor3D.
    ''' </summary>
    Private Sub CBX_WS2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBX_WS2.SelectedIndexChanged
        Dim WS As Integer
        WS = CBX_WS2.SelectedIndex
        Dim N As Integer, N1 As Integer, N2 As Integer, SNode As String
        Try
            CBX_WS2_N.Items.Clear()
        Catch ex As Exception

        End Try
        Try
            If WS >= 0 Then N1 = WaleSegments(WS).N1
            SNode = NODES(N1).Name
            CBX_WS2_N.Items.Add(SNode)
            If WS >= 0 Then N2 = WaleSegments(WS).N2
            SNode = NODES(N2).Name
            CBX_WS2_N.Items.Add(SNode)
            N = LST_TB.SelectedIndex
            If N >= 0 Then
                IsUpdating = True
                Select Case STR3D(N).N2
                    Case N1 : CBX_WS2_N.SelectedIndex = 0
                    Case N2 : CBX_WS2_N.SelectedIndex = 1
                    Case Else
                        CBX_WS2_N.SelectedIndex = 0
                        If STR3D(N).UseWale2 Then STR3D(N).N2 = N1
                End Select
                IsUpdating = False
                STR3D(N).WS_Index2 = WS
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' End-2 counterpart of RB_UseWale1_CheckedChanged.
    ''' </summary>
    Private Sub RB_UseWale2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_UseWale2.CheckedChanged
        If RB_UseWale2.Checked = True Then
            Try
                Dim I As Integer
                I = LST_TB.SelectedIndex
                STR3D(I).UseWale2 = True
            Catch ex As Exception
            End Try
            CBX_WS2.Enabled = True
            CBX_WS2_N.Enabled = True
            TXT_Coff2.Enabled = True
            CBX_GNode2.Enabled = False
        End If


    End Sub
    Private Sub RB_GenNode2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_GenNode2.CheckedChanged
        Dim I As Integer
        Dim UB As Integer
        If RB_GenNode2.Checked = True Then
            Try
                I = LST_TB.SelectedIndex
                STR3D(I).UseWale2 = False
            Catch ex As Exception

            End Try
            CBX_WS2_N.Enabled = False
            CBX_WS2.Enabled = False
            TXT_Coff2.Enabled = False
            CBX_GNode2.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Loads the newly selected record. After the list is cleared SelectedIndex is -1, so indexing
    ''' throws and the controls keep their old contents.
    ''' </summary>
    Private Sub LST_TB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LST_TB.SelectedIndexChanged, LST_TB.SelectedIndexChanged
        Dim I As Integer
        Try
            I = LST_TB.SelectedIndex
            Update_Anchor3D(STR3D(I))
            GBR_0.Enabled = True
            GRB_1.Enabled = True
            GRB_2.Enabled = True
            BTNdelete.Enabled = True
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Stores end 1's general node as soon as it is picked. An index of -1 (nothing selected) is
    ''' ignored.
    ''' </summary>
    Private Sub CBX_GNode1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBX_GNode1.SelectedIndexChanged
        Dim I As Integer, J As Integer
        Try
            I = LST_TB.SelectedIndex
            J = CBX_GNode1.SelectedIndex
            If I >= 0 And J >= 0 Then STR3D(I).N1 = J
        Catch ex As Exception

        End Try

    End Sub

    Private Sub CBX_GNode2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBX_GNode2.SelectedIndexChanged
        Dim I As Integer, N As Integer

        Try
            I = LST_TB.SelectedIndex
            N = CBX_GNode2.SelectedIndex
            If I >= 0 And N >= 0 Then STR3D(I).N2 = N
        Catch ex As Exception

        End Try

    End Sub

#End Region
#Region "Validating events"
    ''' <summary>
    ''' Checkbox flags are stored on change rather than on validation, so a click takes effect at
    ''' once.
    ''' </summary>
    Private Sub CHK_AutoAngle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHK_AutoAngle.CheckedChanged
        Dim N As Integer
        Try
            N = LST_TB.SelectedIndex
            If N >= 0 Then STR3D(N).AutoAngle = CHK_AutoAngle.Checked

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' An empty name is stored as a single space. The list entry at the same index is rewritten so
    ''' LST_TB shows the new name.
    ''' </summary>
    Private Sub TXT_NameVAL(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Name.Validated
        Dim SNAME As String
        Dim N As Integer
        ErrorProvider1.SetError(sender, "")
        Try
            N = LST_TB.SelectedIndex
            If Not (TXT_Name.Text = "") Then
                SNAME = TXT_Name.Text
                STR3D(N).Name = SNAME
            Else
                STR3D(N).Name = " "
            End If
            LST_TB.Items(N) = STR3D(N).Name

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Stores the segment index for end 1 when the combo loses focus. A value of -1 is stored as
    ''' is.
    ''' </summary>
    Private Sub CBX_WS1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBX_WS1.Validated
        Dim WS As Integer
        Dim N As Integer
        ErrorProvider1.SetError(sender, "")
        Try
            N = LST_TB.SelectedIndex
            WS = CBX_WS1.SelectedIndex
            STR3D(N).WS_Index1 = WS
        Catch ex As Exception

        End Try
    End Sub
    Private Sub CBX_WS2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBX_WS2.Validated
        Dim WS As Integer
        Dim N As Integer
        ErrorProvider1.SetError(sender, "")
        Try
            N = LST_TB.SelectedIndex
            WS = CBX_WS2.SelectedIndex
            STR3D(N).WS_Index2 = WS
        Catch ex As Exception

        End Try
    End Sub
    Private Sub CBX_GenNode1_VAL(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBX_GNode1.Validated
        Dim GNode As Integer
        Dim N As Integer
        ErrorProvider1.SetError(sender, "")
        Try
            N = LST_TB.SelectedIndex
            GNode = CBX_GNode1.SelectedIndex
            If GNode >= 0 Then STR3D(N).N1 = GNode
        Catch ex As Exception

        End Try
    End Sub
    Private Sub CBX_GenNode2_VAL(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBX_GNode2.Validated
        Dim GNode As Integer
        Dim N As Integer
        ErrorProvider1.SetError(sender, "")
        Try
            N = LST_TB.SelectedIndex
            GNode = CBX_GNode2.SelectedIndex
            If GNode >= 0 Then STR3D(N).N2 = GNode
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Shared by both offset boxes; sender decides which offset is set. It runs only after
    ''' TXT_CoffVALidating accepted the text.
    ''' </summary>
    Private Sub TXT_CoffVAL(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Coff1.Validated, TXT_Coff2.Validated
        Dim T As Double
        Dim N As Integer
        ErrorProvider1.SetError(sender, "")
        Try
            N = LST_TB.SelectedIndex
            If sender Is TXT_Coff2 Then
                STR3D(N).Xoff2 = sender.text
            Else
                STR3D(N).Xoff1 = sender.text
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Offsets must convert to Double. Cancelling Validating keeps focus in the box and skips its
    ''' Validated handler.
    ''' </summary>
    Private Sub TXT_CoffVALidating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Coff1.Validating, TXT_Coff2.Validating
        Dim S As String
        Dim DBR As Double
        Try
            S = sender.text
            DBR = S
        Catch ex As Exception
            e.Cancel = True
        End Try
    End Sub
    ''' <summary>
    ''' Converts the accepted text to Double and stores it as the free length of the selected
    ''' record.
    ''' </summary>
    Private Sub TXT_Lfreevalidated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Lfree.Validated
        Dim D As Double
        Dim N As Integer
        Dim S As String
        ErrorProvider1.SetError(sender, "")
        Try
            D = sender.text
            N = LST_TB.SelectedIndex
            STR3D(N).Lfree = D
        Catch ex As Exception

        End Try
    End Sub
    Private Sub TXT_Lfixvalidated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Lfix.Validated
        Dim N As Integer
        Dim D As Double
        Dim S As String
        ErrorProvider1.SetError(sender, "")
        Try
            D = sender.text
            N = LST_TB.SelectedIndex
            STR3D(N).Lfix = D
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Lengths must convert to a number of 0 or greater. For example, "-1.5" converts but is
    ''' rejected; the thrown exception only routes control to the Cancel branch.
    ''' </summary>
    Private Sub TXT_Lvalidating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Lfix.Validating, TXT_Lfree.Validating
        Dim S As String
        Dim DBR As Double
        Try
            S = sender.text
            DBR = S
            If DBR < 0 Then Throw New Exception("Enter 0 or greater")
        Catch ex As Exception
            e.Cancel = True
        End Try
    End Sub
    ''' <summary>
    ''' Maps the segment-node entry to a NODES index (entry 0 is the segment's N1, entry 1 its N2)
    ''' and stores it as the record's N1. This is skipped while IsUpdating is set.
    ''' </summary>
    Private Sub CBX_WS_Node1VAL(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBX_WS1_N.Validated
        Dim WNode As Integer
        Dim GNODE As Integer
        Dim N As Integer
        Dim WS As Integer
        ErrorProvider1.SetError(sender, "")
        Try
            N = LST_TB.SelectedIndex
            WNode = CBX_WS1_N.SelectedIndex
            WS = CBX_WS1.SelectedIndex
            If Not IsUpdating Then
                If WNode >= 0 And WS >= 0 Then
                    If WNode = 0 Then
                        GNODE = WaleSegments(WS).N1
                    ElseIf WNode = 1 Then
                        GNODE = WaleSegments(WS).N2
                    End If
                    STR3D(N).N1 = GNODE
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' End-2 counterpart of CBX_WS_Node1VAL, writing the record's N2 from CBX_WS2/CBX_WS2_N.
    ''' </summary>
    Private Sub CBX_WS_Node2VAL(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBX_WS2_N.Validated
        Dim WNode As Integer
        Dim GNODE As Integer
        Dim N As Integer
        Dim WS As Integer
        ErrorProvider1.SetError(sender, "")
        Try
            N = LST_TB.SelectedIndex
            WS = CBX_WS2.SelectedIndex
            WNode = CBX_WS2_N.SelectedIndex
            If Not IsUpdating Then
                If WNode >= 0 And WS >= 0 Then
                    If WNode = 0 Then
                        GNODE = WaleSegments(WS).N1
                    ElseIf WNode = 1 Then
                        GNODE = WaleSegments(WS).N2
                    End If
                    STR3D(N).N2 = GNODE
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Stores the accepted Z angle on the selected record; conversion failure leaves it unchanged.
    ''' </summary>
    Private Sub TXT_Azvalidated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_AngleZ.Validated
        Dim D As Double
        Dim N As Integer
        Dim S As String
        ErrorProvider1.SetError(sender, "")
        Try
            D = sender.text
            N = LST_TB.SelectedIndex
            STR3D(N).angleZ = D
        Catch ex As Exception

        End Try
    End Sub
    Private Sub TXT_AXYvalidated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_AngleXY.Validated
        Dim D As Double
        Dim N As Integer
        Dim S As String
        ErrorProvider1.SetError(sender, "")
        Try
            D = sender.text
            N = LST_TB.SelectedIndex
            STR3D(N).angleB = D
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Angles only need to convert to Double, so negatives are accepted, unlike the length boxes.
    ''' </summary>
    Private Sub TXT_Avalidating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_AngleZ.Validating, TXT_AngleXY.Validating
        Dim S As String
        Dim DBR As Double
        Try
            S = sender.text
            DBR = S
        Catch ex As Exception
            e.Cancel = True
        End Try
    End Sub
    ''' <summary>
    ''' Stores the auto-generate flag on the selected record as soon as it is clicked.
    ''' </summary>
    Private Sub CHK_AutoGEN_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHK_AutoGEN.CheckedChanged
        Dim N As Integer
        Try
            N = LST_TB.SelectedIndex
            If N >= 0 Then STR3D(N).AutoGEN = CHK_AutoGEN.Checked

        Catch ex As Exception

        End Try
    End Sub

    Private Sub CHK_UseEndPoint_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHK_UseEndPoint.CheckedChanged

    End Sub
#End Region
#Region "LOCALE"
    ''' <summary>
    ''' Hands the form to MOD_Localization, which applies the localized control texts.
    ''' </summary>
    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub
#End Region
    
End Class
