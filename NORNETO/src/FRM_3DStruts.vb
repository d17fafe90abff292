''' <summary>
''' Edits the shared Struts3D array through a modal dialog that works on a private copy, STR3D. The
''' numeric constructor copies Struts3D into STR3D, fills the node, section, wale-segment and strut
''' lists, selects the requested strut and then shows itself. Selecting a strut in LST_Struts loads
''' it into the controls through UpdateSTR3D, and most control handlers then write their value
''' straight into the selected STR3D entry. OK re-reads the selected strut from all controls with
''' Get_Strut and copies STR3D back into Struts3D, while Cancel only hides the form. Each strut end
''' is either a general node index or one end of a wale segment, and IsUpdating is raised while code
''' changes the wale-end combos so their handlers do not overwrite N1 or N2.
''' </summary>
Public Class FRM_3DStruts
    ''' <summary>
    ''' Working copy of the struts being edited; its index matches the LST_Struts item index, and it
    ''' is Nothing while no strut exists.
    ''' </summary>
    Dim STR3D() As Strut3D
    ''' <summary>
    ''' True while code is setting combos itself, so the wale-end SelectedIndexChanged and Validated
    ''' handlers skip writing N1 or N2.
    ''' </summary>
    Dim IsUpdating As Boolean
#Region "Constructors/Handlers"
    ''' <summary>
    ''' Builds the form without loading strut data or showing it, and passes it with the given
    ''' document and node to AddControlFormToXml.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)

        ' Questa chiamata è richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        InitFormLocale()
        AddControlFormToXml(Me, xDoc, node)
    End Sub
    ''' <summary>
    ''' nS is the strut selected on opening; a negative value leaves none selected. The constructor
    ''' returns only after the dialog is closed, because ShowDialog runs at its end.
    ''' </summary>
    Public Sub New(ByVal nS As Integer)
        Dim n, nn, nw As Integer

        ' Questa chiamata è richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        InitFormLocale()

        ' GetUpperBound throws when Struts3D is Nothing, so the catch turns an empty model into nw
        ' = -1.
        Try
            nw = Struts3D.GetUpperBound(0)
        Catch ex As Exception
            nw = -1
        End Try
        ' Held True while the lists are filled and the first strut is chosen, so programmatic
        ' selections do not write into the struts.
        IsUpdating = True
        Try
            ' Node, section and wale lists must be filled before any strut is selected, because
            ' UpdateSTR3D sets SelectedIndex on these combos by position.
            Call Update_NODES(Nodes)
        Catch ex As Exception

        End Try
        Try
            Call Update_SECLIST(False)
        Catch ex As Exception

        End Try
        Try
            Call Update_WaleSegs()
        Catch ex As Exception

        End Try
        If nw >= 0 Then
            ' STR3D gets the same bounds as Struts3D, and each entry is taken from the matching
            ' Struts3D entry.
            ReDim STR3D(nw)
            For n = 0 To nw
                Try
                    ' A strut with no IsActive array gets a one-entry array in Struts3D, so later
                    ' code can always index entry 0.
                    nn = Struts3D(n).IsActive.GetUpperBound(0)
                Catch ex As Exception
                    nn = 0
                    ReDim Preserve Struts3D(n).IsActive(0)
                End Try
                ReDim Preserve STR3D(n).IsActive(nn)
                STR3D(n) = Struts3D(n)
            Next n
            ' With at least one strut, the list, the edit groups and the delete button are usable.
            LST_Struts.Enabled = True
            GBR_0.Enabled = True
            GRB_1.Enabled = True
            GRB_2.Enabled = True

            BTNdelete.Enabled = True
        Else
            ' With no struts, everything stays disabled until BTNNew adds one.
            LST_Struts.Enabled = False
            GBR_0.Enabled = False
            GRB_1.Enabled = False
            GRB_2.Enabled = False

            BTNdelete.Enabled = False
        End If
        Try
            ' Setting SelectedIndex raises LST_Struts_SelectedIndexChanged, which loads that strut
            ' into the controls; an index beyond the list throws and is ignored, leaving nothing
            ' selected.
            Update_STR3Dlist(STR3D)
            If nS >= 0 Then
                LST_Struts.SelectedIndex = nS
            Else

            End If
        Catch ex As Exception

        End Try
        IsUpdating = False

        ' Visualizza la finestra di dialogo
        Me.ShowDialog()

    End Sub
    ''' <summary>
    ''' Loads strut S into every edit control. S is passed ByRef as an STR3D element, and control
    ''' changes made here also fire handlers that write into STR3D, so some fields are normalised
    ''' and restored along the way.
    ''' </summary>
    Private Sub UpdateSTR3D(ByRef S As Strut3D)
        Dim n, nn, i, k As Integer
        Dim u As Boolean
        Dim NNSTR As String

        ' GenMultiple is saved first because the radio-button handlers fired below can clear it
        ' through STR3D; it is put back at the end.
        u = S.GenMultiple
        CHK_IsConc.Checked = S.IsConcrete
        Try
            ' An SP_Index outside the current section list falls back to the first entry.
            CBX_SEC.SelectedIndex = S.SP_Index
        Catch ex As Exception
            CBX_SEC.SelectedIndex = 0

        End Try
        TXT_Name.Text = S.Name
        TXT_Coff1.Text = S.OFFset1
        TXT_Coff2.Text = S.OFFset2
        TXT_S.Text = S.S
        CHK_GenMult.Checked = S.GenMultiple
        ' Multiple generation is only offered when both ends sit on wale segments.
        If Not S.UseWaleN1 Or Not S.UseWaleN2 Then
            CHK_GenMult.Checked = False
            S.GenMultiple = False
            GRB_Mult.Enabled = False
        End If
        IsUpdating = True
        Try
            ' Selecting the segment raises CBX_WS1_SelectedIndexChanged, which refills CBX_WS1_N
            ' with the segment's two end-node names; a stored -1 is lifted to 0.
            CBX_WS1.SelectedIndex = Math.Max(S.WL1_Index, 0)
        Catch ex As Exception
        End Try
        IsUpdating = False
        If S.UseWaleN1 Then
            IsUpdating = True
            RB_UseWale1.Checked = True
            RB_GenNode1.Checked = False
            IsUpdating = False
            CBX_WS1_N.Enabled = True
            CBX_WS1.Enabled = True
            TXT_Coff1.Enabled = True
            CBX_GNode1.Enabled = False

            Try
                ' A -1 segment index is written back as 0 so the lookups below stay in range.
                S.WL1_Index = Math.Max(S.WL1_Index, 0)
                IsUpdating = True
                k = S.N1
                ' Combo entry 0 stands for the segment's N1 and entry 1 for its N2; a node
                ' matching neither falls back to 0. Example: segment N1 = 4, N2 = 9 and strut N1 =
                ' 9 select entry 1.
                If k = WaleSegments(S.WL1_Index).N1 Then
                    CBX_WS1_N.SelectedIndex = 0
                ElseIf k = WaleSegments(S.WL1_Index).N2 Then
                    CBX_WS1_N.SelectedIndex = 1
                Else
                    CBX_WS1_N.SelectedIndex = 0
                End If
                IsUpdating = False

            Catch ex As Exception
                CBX_WS1_N.SelectedIndex = 0
            End Try
        Else
            RB_GenNode1.Checked = True
            RB_UseWale1.Checked = False
            CBX_WS1_N.Enabled = False
            CBX_WS1.Enabled = False
            TXT_Coff1.Enabled = False
            CBX_GNode1.Enabled = True
            Try
                ' The node combos list Nodes in order, so N1 is used directly as the combo index;
                ' an invalid index clears the selection.
                CBX_GNode1.SelectedIndex = S.N1
            Catch ex As Exception
                CBX_GNode1.SelectedIndex = -1
            End Try
        End If
        Try
            ' Same lift of -1 to 0 as for end 1, applied before the segment combo is set.
            S.WL2_Index = Math.Max(S.WL2_Index, 0)
            CBX_WS2.SelectedIndex = Math.Max(S.WL2_Index, 0)
        Catch ex As Exception
        End Try
        If S.UseWaleN2 Then
            RB_UseWale2.Checked = True
            RB_GenNode2.Checked = False

            CBX_WS2_N.Enabled = True
            CBX_WS2.Enabled = True
            TXT_Coff2.Enabled = True
            CBX_GNode2.Enabled = False
            ' Unlike end 1, the end-2 node list is filled here directly from the chosen segment
            ' instead of through the segment combo's change handler.
            CBX_WS2_N.Items.Clear()
            NNSTR = Nodes(WaleSegments(S.WL2_Index).N1).Name
            CBX_WS2_N.Items.Add(NNSTR)

            NNSTR = Nodes(WaleSegments(S.WL2_Index).N2).Name
            CBX_WS2_N.Items.Add(NNSTR)

            IsUpdating = True
            Try
                k = S.N2
                ' Same mapping as end 1: entry 0 is the segment's N1, entry 1 its N2, anything
                ' else entry 0.
                If k = WaleSegments(S.WL2_Index).N1 Then
                    CBX_WS2_N.SelectedIndex = 0
                ElseIf k = WaleSegments(S.WL2_Index).N2 Then
                    CBX_WS2_N.SelectedIndex = 1
                Else
                    CBX_WS2_N.SelectedIndex = 0
                End If
            Catch ex As Exception
                CBX_WS2_N.SelectedIndex = 0
            End Try
            IsUpdating = False
        Else
            RB_GenNode2.Checked = True
            RB_UseWale2.Checked = False
            CBX_WS2_N.Enabled = False
            CBX_WS2.Enabled = False
            TXT_Coff2.Enabled = False
            CBX_GNode2.Enabled = True
            Try
                CBX_GNode2.SelectedIndex = S.N2
            Catch ex As Exception
                CBX_GNode2.SelectedIndex = -1
            End Try
        End If
        ' The Mult group is only enabled when both ends use wale segments; otherwise it keeps the
        ' state set above.
        If S.UseWaleN1 And S.UseWaleN2 Then
            GRB_Mult.Enabled = True
        End If
        ' Restores the GenMultiple value captured on entry, both on the checkbox and on the strut.
        CHK_GenMult.Checked = u
        S.GenMultiple = u
        CHK_userAct.Checked = S.UserActive
        Try
            CHK_userAct.Checked = S.UserActive

            DGR_ACT.Rows.Clear()
            Try
                ' A missing IsActive array is replaced by one entry set True, so the grid shows at
                ' least one row.
                nn = S.IsActive.GetUpperBound(0)

            Catch ex As Exception
                nn = 0
                ReDim S.IsActive(0)
                S.IsActive(0) = True
            End Try
            For n = 0 To nn
                DGR_ACT.Rows.Add()
                DGR_ACT.Rows(n).HeaderCell.Value = n.ToString
                ' The first cell of each row holds 1 for active and 0 for inactive, the encoding
                ' DGR_ACT_Validated reads back.
                If S.IsActive(n) Then
                    DGR_ACT.Item(0, n).Value = 1
                Else
                    DGR_ACT.Item(0, n).Value = 0
                End If


            Next n
        Catch ex As Exception

        End Try


        ' Numeric fields are shown as text; the Validating handlers later keep invalid text from
        ' being stored.
        TXT_AngleZ.Text = S.AngleZ
        TXT_AngleXY.Text = S.AngleXY
        CHK_IsRaker.Checked = S.IsRaker
        TXT_Luser.Text = S.Luser
        CHK_UserL.Checked = S.UseCustomL

    End Sub
    ''' <summary>
    ''' Fills the section combo with Struts names when UseConc is False and with Slabs names
    ''' otherwise, so SP_Index is a position in whichever list is shown. An empty source array
    ''' throws and leaves the combo empty.
    ''' </summary>
    Private Sub Update_SECLIST(ByVal UseConc As Boolean)
        Dim n As Integer
        If UseConc = False Then
            Try
                CBX_SEC.Items.Clear()

                For n = 0 To Struts.GetUpperBound(0)
                    CBX_SEC.Items.Add(Struts(n).Name)
                Next n
            Catch ex As Exception

            End Try

        Else
            Try
                CBX_SEC.Items.Clear()

                For n = 0 To Slabs.GetUpperBound(0)
                    CBX_SEC.Items.Add(Slabs(n).Name)
                Next n
            Catch ex As Exception

            End Try

        End If
    End Sub
    ''' <summary>
    ''' Both segment combos receive the same list, so a combo index equals the WaleSegments index.
    ''' When WaleSegments is Nothing, GetUpperBound throws and both wale radio buttons are disabled,
    ''' leaving only general nodes.
    ''' </summary>
    Private Sub Update_WaleSegs()
        Dim n As Integer
        Try
            For n = 0 To WaleSegments.GetUpperBound(0)
                CBX_WS1.Items.Add(WaleSegments(n).Name)
                CBX_WS2.Items.Add(WaleSegments(n).Name)
            Next n
        Catch ex As Exception
            RB_UseWale1.Enabled = False
            RB_UseWale2.Enabled = False

        End Try
    End Sub
    ''' <summary>
    ''' Adds every strut name to LST_Struts in array order; an empty array throws and disables the
    ''' edit groups.
    ''' </summary>
    Private Sub update_str3Dlist(ByRef S() As Strut3D)
        Dim n As Integer
        Try
            For n = 0 To S.GetUpperBound(0)
                LST_Struts.Items.Add(S(n).Name)
            Next n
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
    ''' Both general-node combos get every node name in array order, so a combo index is the node
    ''' index stored in N1 or N2.
    ''' </summary>
    Private Sub Update_NODES(ByVal N() As NODE)
        Dim n1 As Integer
        Try
            For n1 = 0 To N.GetUpperBound(0)
                CBX_GNode1.Items.Add(N(n1).Name)
                CBX_GNode2.Items.Add(N(n1).Name)

            Next n1
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the end-1 node list for the newly chosen segment and reselects the end that the
    ''' selected strut currently uses.
    ''' </summary>
    Private Sub CBX_WS1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles CBX_WS1.SelectedIndexChanged
        Dim n1, nC1, nsts As Integer
        Dim NN As String
        nsts = CBX_WS1.SelectedIndex
        Try
            CBX_WS1_N.Items.Clear()
        Catch ex As Exception

        End Try
        Try
            ' With no segment chosen, n1 and nC1 stay 0, so both entries show the name of
            ' Nodes(0).
            If nsts >= 0 Then n1 = WaleSegments(nsts).N1
            NN = Nodes(n1).Name
            CBX_WS1_N.Items.Add(NN)

            If nsts >= 0 Then nC1 = WaleSegments(nsts).N2
            NN = Nodes(nC1).Name
            CBX_WS1_N.Items.Add(NN)

            Dim n As Integer
            n = LST_Struts.SelectedIndex
            If n >= 0 Then
                IsUpdating = True
                Dim rr As Integer
                ' Reselection runs under IsUpdating so the end-node handlers do not rewrite N1; a
                ' strut node matching neither end leaves the list unselected.
                rr = STR3D(n).N1
                If rr = n1 Then
                    CBX_WS1_N.SelectedIndex = 0
                ElseIf rr = nC1 Then
                    CBX_WS1_N.SelectedIndex = 1
                End If
                IsUpdating = False

            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Switches end 1 of the selected strut to a wale segment and enables only the wale controls.
    ''' </summary>
    Private Sub RB_UseWale1_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RB_UseWale1.CheckedChanged
        Dim n As Integer
        If RB_UseWale1.Checked Then
            Try
                n = LST_Struts.SelectedIndex
                ' Only a strut that was on a general node is moved to its stored segment, or
                ' segment 0, and that segment's first end; one already on a wale keeps its choice.
                If Not STR3D(n).UseWaleN1 Then
                    CBX_WS1.SelectedIndex = Math.Max(0, STR3D(n).WL1_Index)
                    CBX_WS1_N.SelectedIndex = 0
                End If
                STR3D(n).UseWaleN1 = True
            Catch ex As Exception

            End Try
            CBX_WS1.Enabled = True
            CBX_WS1_N.Enabled = True
            TXT_Coff1.Enabled = True
            CBX_GNode1.Enabled = False
            ' Multiple generation needs both ends on wales; otherwise it is turned off. With no
            ' strut selected, n is -1, STR3D(n) threw above, and only the checkbox is cleared.
            If RB_UseWale1.Checked And RB_UseWale2.Checked Then
                GRB_Mult.Enabled = True
            Else
                GRB_Mult.Enabled = False
                If n >= 0 Then STR3D(n).GenMultiple = False
                CHK_GenMult.Checked = False
            End If

        End If
    End Sub
    ''' <summary>
    ''' Switches end 1 to a general node and shows the node already stored in N1.
    ''' </summary>
    Private Sub RB_GenNode1_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RB_GenNode1.CheckedChanged
        Dim n As Integer
        Dim n1 As Integer
        If RB_GenNode1.Checked Then
            Try
                n = LST_Struts.SelectedIndex
                STR3D(n).UseWaleN1 = False
            Catch ex As Exception

            End Try
            Try
                n1 = STR3D(n).N1
                CBX_GNode1.SelectedIndex = n1
            Catch ex As Exception
                ' If N1 is out of range for the node combo, node 0 is selected and stored instead.
                CBX_GNode1.SelectedIndex = 0
                If n >= 0 Then STR3D(n).N1 = 0
            End Try
            CBX_WS1.Enabled = False
            CBX_WS1_N.Enabled = False
            TXT_Coff1.Enabled = False
            CBX_GNode1.Enabled = True

        End If


    End Sub
    ''' <summary>
    ''' Mirror of CBX_WS1_SelectedIndexChanged for end 2, rebuilding CBX_WS2_N and reselecting the
    ''' strut's current N2.
    ''' </summary>
    Private Sub CBX_WS2_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles CBX_WS2.SelectedIndexChanged
        Dim n1, nC1, nsts As Integer
        Dim NN As String
        nsts = CBX_WS2.SelectedIndex
        Try
            CBX_WS2_N.Items.Clear()
        Catch ex As Exception

        End Try
        Try
            If nsts >= 0 Then n1 = WaleSegments(nsts).N1
            NN = Nodes(n1).Name
            CBX_WS2_N.Items.Add(NN)

            If nsts >= 0 Then nC1 = WaleSegments(nsts).N2
            NN = Nodes(nC1).Name
            CBX_WS2_N.Items.Add(NN)

            Dim n As Integer
            n = LST_Struts.SelectedIndex

            If n >= 0 Then
                IsUpdating = True
                Dim rr As Integer
                rr = STR3D(n).N2
                If rr = n1 Then
                    CBX_WS2_N.SelectedIndex = 0
                ElseIf rr = nC1 Then
                    CBX_WS2_N.SelectedIndex = 1
                End If
                IsUpdating = False

            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Mirror of RB_UseWale1_CheckedChanged for end 2, with the same rule that both ends must be
    ''' wale-based for multiple generation.
    ''' </summary>
    Private Sub RB_UseWale2_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RB_UseWale2.CheckedChanged
        Dim n As Integer
        If RB_UseWale2.Checked Then
            Try
                n = LST_Struts.SelectedIndex
                If Not STR3D(n).UseWaleN2 Then
                    CBX_WS2.SelectedIndex = Math.Max(0, STR3D(n).WL2_Index)
                    CBX_WS2_N.SelectedIndex = 0
                End If
                STR3D(n).UseWaleN2 = True
            Catch ex As Exception

            End Try


            CBX_WS2.Enabled = True
            CBX_WS2_N.Enabled = True
            TXT_Coff2.Enabled = True
            CBX_GNode2.Enabled = False
            If RB_UseWale1.Checked And RB_UseWale2.Checked Then
                GRB_Mult.Enabled = True
            Else
                GRB_Mult.Enabled = False
                If n >= 0 Then STR3D(n).GenMultiple = False
                CHK_GenMult.Checked = False
            End If

        End If
    End Sub
    ''' <summary>
    ''' Mirror of RB_GenNode1_CheckedChanged for end 2, falling back to node 0 when N2 is out of
    ''' range.
    ''' </summary>
    Private Sub RB_GenNode2_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RB_GenNode2.CheckedChanged
        Dim n As Integer
        Dim n1 As Integer
        If RB_GenNode2.Checked Then
            Try
                n = LST_Struts.SelectedIndex
                STR3D(n).UseWaleN2 = False
            Catch ex As Exception

            End Try

            Try
                n1 = STR3D(n).N2
                CBX_GNode2.SelectedIndex = n1
            Catch ex As Exception
                CBX_GNode2.SelectedIndex = 0
                If n >= 0 Then STR3D(n).N2 = 0
            End Try


            CBX_WS2.Enabled = False
            CBX_WS2_N.Enabled = False
            TXT_Coff2.Enabled = False
            CBX_GNode2.Enabled = True

        End If

    End Sub
    ''' <summary>
    ''' Only loads the newly selected strut; edits to the previous one were already written by the
    ''' field handlers. With no selection, STR3D(-1) throws and the groups keep their state.
    ''' </summary>
    Private Sub LST_Struts_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles LST_Struts.SelectedIndexChanged

        Try
            Dim n As Integer
            n = LST_Struts.SelectedIndex
            UpdateSTR3D(STR3D(n))
            GBR_0.Enabled = True
            GRB_1.Enabled = True
            GRB_2.Enabled = True

            BTNdelete.Enabled = True
        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Stores the chosen general node as N1 as soon as it changes, ignoring a cleared selection.
    ''' </summary>
    Private Sub CBX_GNode1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles CBX_GNode1.SelectedIndexChanged
        Try
            Dim n As Integer
            Dim n1 As Integer
            n = LST_Struts.SelectedIndex
            n1 = CBX_GNode1.SelectedIndex
            If n >= 0 And n1 >= 0 Then
                STR3D(n).N1 = n1
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same as CBX_GNode1_SelectedIndexChanged for N2.
    ''' </summary>
    Private Sub CBX_GNode2_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles CBX_GNode2.SelectedIndexChanged
        Try
            Dim n As Integer
            Dim n1 As Integer
            n = LST_Struts.SelectedIndex
            n1 = CBX_GNode2.SelectedIndex
            If n >= 0 And n1 >= 0 Then
                STR3D(n).N2 = n1
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Reads every edit control back into S, choosing each end node from the general-node combo or
    ''' from the chosen wale segment end.
    ''' </summary>
    Private Sub Get_Strut(ByRef S As Strut3D)
        Dim Ind1, Ind2, uI As Integer
        Try
            S.Name = TXT_Name.Text
        Catch ex As Exception
            S.Name = " "
        End Try
        S.IsConcrete = CHK_IsConc.Checked
        ' Segment indices are stored as shown, -1 included, but are clamped to 0 when looking up
        ' an end node.
        S.WL1_Index = CBX_WS1.SelectedIndex
        S.WL2_Index = CBX_WS2.SelectedIndex
        If RB_GenNode1.Checked Then
            S.UseWaleN1 = False
            Ind1 = CBX_GNode1.SelectedIndex
            Ind1 = Math.Max(Ind1, 0)
            S.N1 = Ind1
        Else
            S.UseWaleN1 = True
            uI = S.WL1_Index
            uI = Math.Max(uI, 0)
            ' A wale end takes the segment's N1 by default and its N2 when the end combo shows
            ' entry 1.
            S.N1 = WaleSegments(uI).N1
            If CBX_WS1_N.SelectedIndex = 1 Then
                S.N1 = WaleSegments(uI).N2
            End If
        End If

        If RB_GenNode2.Checked Then
            S.UseWaleN2 = False
            Ind2 = CBX_GNode2.SelectedIndex
            Ind2 = Math.Max(Ind2, 0)
            ' A general end with no node selected is stored as node 0.
            S.N2 = Ind2
        Else
            S.UseWaleN2 = True
            uI = S.WL2_Index
            uI = Math.Max(uI, 0)
            S.N2 = WaleSegments(uI).N1
            If CBX_WS2_N.SelectedIndex = 1 Then
                S.N2 = WaleSegments(uI).N2
            End If
        End If
        ' Text is assigned to the strut's fields through implicit conversion; the Validating
        ' handlers keep focus in a numeric box until CDbl can parse it.
        S.OFFset1 = TXT_Coff1.Text
        S.OFFset2 = TXT_Coff2.Text
        S.GenMultiple = CHK_GenMult.Checked
        S.IsRaker = CHK_IsRaker.Checked
        S.AngleXY = TXT_AngleXY.Text
        S.AngleZ = TXT_AngleZ.Text
        S.Luser = TXT_Luser.Text
        S.UseCustomL = CHK_UserL.Checked

    End Sub
    ''' <summary>
    ''' Commits the edits: saves the selected strut from the controls, then replaces Struts3D with a
    ''' copy of every STR3D entry.
    ''' </summary>
    Private Sub BTNOk_Click(sender As System.Object, e As System.EventArgs) Handles BTNOk.Click, BTNOk.Click
        Dim n As Integer
        Dim ix As Integer

        Dim nn As Integer
        Try
            nn = STR3D.GetUpperBound(0)
        Catch ex As Exception
            nn = -1
        End Try
        Try
            ix = LST_Struts.SelectedIndex
            ' The selected strut is re-read from every control first, so a field whose Validated
            ' event has not yet fired is still saved.
            Get_Strut(STR3D(ix))
        Catch ex As Exception

        End Try


        If nn >= 0 Then
            ' Struts3D is rebuilt with exactly nn + 1 entries, dropping whatever it held before.
            ReDim Struts3D(nn)
            For n = 0 To nn
                Try
                    ' Each strut is given at least a one-entry IsActive array before it is copied.
                    ix = STR3D(n).IsActive.GetUpperBound(0)
                Catch ex As Exception
                    ix = 0
                    ReDim Preserve STR3D(n).IsActive(ix)
                End Try
                ReDim Preserve STR3D(n).IsActive(ix)
                Struts3D(n) = STR3D(n)
            Next n
        Else
            Try
                ' With no struts left, Struts3D becomes Nothing, which the constructor treats as
                ' an empty model.
                Struts3D = Nothing
            Catch ex As Exception

            End Try

        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        ' Hiding ends the ShowDialog call in the constructor, and DialogResult tells the caller
        ' that OK closed it.
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Closes without copying STR3D back into Struts3D.
    ''' </summary>
    Private Sub BTNCancel_Click(sender As System.Object, e As System.EventArgs) Handles BTNCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub
    Private Sub BTNNew_Click(sender As System.Object, e As System.EventArgs) Handles BTNNew.Click
        Dim n As Integer
        Try
            ' The new index is the current item count; for example, three listed struts give n = 3
            ' and the name "3D-Strut 3".
            n = LST_Struts.Items.Count - 1
        Catch ex As Exception
        End Try
        If n < 0 Then
            n = -1
        End If
        n = n + 1

        ' ReDim Preserve keeps the existing struts and also creates the array when STR3D is
        ' Nothing.
        ReDim Preserve STR3D(n)
        STR3D(n).Name = "3D-Strut " & n
        STR3D(n).OFFset1 = 0.0#
        STR3D(n).SP_Index = 0
        STR3D(n).UseWaleN1 = False
        STR3D(n).UseWaleN2 = False
        STR3D(n).N1 = 0
        STR3D(n).N2 = 0
        ' -1 marks that no wale segment is chosen; both ends start as general nodes at node 0.
        STR3D(n).WL1_Index = -1
        STR3D(n).WL2_Index = -1
        STR3D(n).S = 10
        If n >= 0 Then
            LST_Struts.Enabled = True
            GBR_0.Enabled = True
            GRB_1.Enabled = True
            GRB_2.Enabled = True
            GRB_5.Enabled = True

            GRB_Mult.Enabled = True

            BTNdelete.Enabled = True
        End If
        Try
            LST_Struts.Items.Add(STR3D(n).Name)
            ' Selecting the new item loads its defaults into the controls through
            ' LST_Struts_SelectedIndexChanged.
            LST_Struts.SelectedIndex = n

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Removes the selected strut from STR3D and from the list, keeping the two in the same order.
    ''' </summary>
    Private Sub BTNdelete_Click(sender As System.Object, e As System.EventArgs) Handles BTNdelete.Click
        Dim n As Integer
        Dim n1 As Integer
        Dim nn As Integer
        Try
            nn = LST_Struts.Items.Count - 1
        Catch ex As Exception
            nn = -1
        End Try
        If nn < 0 Then
        Else
            n1 = LST_Struts.SelectedIndex
            If n1 >= 0 Then
                ' Deleting the only strut empties STR3D and disables editing until BTNNew adds
                ' another.
                If nn = 0 Then
                    STR3D = Nothing
                    LST_Struts.Items.Clear()
                    GBR_0.Enabled = False
                    GRB_1.Enabled = False
                    GRB_2.Enabled = False
                    GRB_5.Enabled = False

                    GRB_Mult.Enabled = False

                    LST_Struts.Enabled = False

                    BTNdelete.Enabled = False
                ElseIf n1 = nn Then
                    ' For the last strut, the selection moves to the previous item before removal,
                    ' so the change handler loads a strut that survives the shrink.
                    ReDim Preserve STR3D(nn - 1)
                    LST_Struts.SelectedIndex = nn - 1
                    LST_Struts.Items.RemoveAt(n1)
                Else
                    ' For a middle strut, later entries shift down one place: with four struts and
                    ' index 1 removed, 2 moves to 1 and 3 to 2, then the array is cut to 0..2.
                    For n = n1 To nn - 1
                        STR3D(n) = STR3D(n + 1)
                    Next n
                    ReDim Preserve STR3D(nn - 1)
                    LST_Struts.Items.RemoveAt(n1)

                End If
            Else
            End If
        End If

    End Sub
#End Region
#Region "Validating"
    ''' <summary>
    ''' Stores the edited name on the selected strut and updates its list text; an empty name is
    ''' stored as a single space.
    ''' </summary>
    Private Sub TXT_NameVAL(sender As System.Object, e As System.EventArgs) Handles TXT_Name.Validated
        ErrorProvider1.SetError(DirectCast(sender, Control), "")
        Try
            Dim n As Integer
            Dim s As String
            n = LST_Struts.SelectedIndex
            If TXT_Name.Text <> "" Then
                s = TXT_Name.Text
                STR3D(n).Name = s
            Else
                STR3D(n).Name = " "

            End If

            LST_Struts.Items(n) = STR3D(n).Name

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Stores the segment index, -1 included, on the selected strut; N1 itself is set by the
    ''' end-node handlers.
    ''' </summary>
    Private Sub CBX_WS1_Validated(sender As System.Object, e As System.EventArgs) Handles CBX_WS1.Validated
        ErrorProvider1.SetError(DirectCast(sender, Control), "")

        Try
            Dim n, n1 As Integer
            Dim s As String

            n = LST_Struts.SelectedIndex
            n1 = CBX_WS1.SelectedIndex

            STR3D(n).WL1_Index = n1


        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Same as CBX_WS1_Validated for the end-2 segment index.
    ''' </summary>
    Private Sub CBX_WS2_Validated(sender As System.Object, e As System.EventArgs) Handles CBX_WS2.Validated
        ErrorProvider1.SetError(DirectCast(sender, Control), "")
        Try
            Dim n, n2 As Integer

            n = LST_Struts.SelectedIndex
            n2 = CBX_WS2.SelectedIndex
            STR3D(n).WL2_Index = n2

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' A negative selection is ignored, so N1 keeps its last valid node.
    ''' </summary>
    Private Sub CBX_GenNode1_VAL(sender As System.Object, e As System.EventArgs) Handles CBX_GNode1.Validated
        ErrorProvider1.SetError(DirectCast(sender, Control), "")
        Try
            Dim n, n1 As Integer
            Dim s As String

            n = LST_Struts.SelectedIndex
            n1 = CBX_GNode1.SelectedIndex
            If Not n1 < 0 Then
                STR3D(n).N1 = n1
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same as CBX_GenNode1_VAL for N2.
    ''' </summary>
    Private Sub CBX_GenNode2_VAL(sender As System.Object, e As System.EventArgs) Handles CBX_GNode2.Validated
        ErrorProvider1.SetError(DirectCast(sender, Control), "")
        Try
            Dim n, n2 As Integer

            n = LST_Struts.SelectedIndex
            n2 = CBX_GNode2.SelectedIndex
            If Not n2 < 0 Then

                STR3D(n).N2 = n2
            End If


        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Skipped while IsUpdating; uses the segment currently shown in CBX_WS1, whereas the
    ''' SelectedIndexChanged handler uses the stored WL1_Index.
    ''' </summary>
    Private Sub CBX_WS_Node1VAL(sender As System.Object, e As System.EventArgs) Handles CBX_WS1_N.Validated
        ErrorProvider1.SetError(DirectCast(sender, Control), "")
        Try
            Dim n, nn, nsts, nsN As Integer
            Dim Nind As Integer
            n = LST_Struts.SelectedIndex
            nn = CBX_WS1_N.SelectedIndex
            nsts = CBX_WS1.SelectedIndex
            If IsUpdating = False Then
                If (nn >= 0 And nsts >= 0) Then
                    If nn = 0 Then
                        Nind = WaleSegments(nsts).N1
                    ElseIf nn = 1 Then
                        Nind = WaleSegments(nsts).N2
                    End If
                    STR3D(n).N1 = Nind

                End If
            End If


        Catch ex As Exception
        End Try


    End Sub
    ''' <summary>
    ''' Same as CBX_WS_Node1VAL for end 2, using the segment shown in CBX_WS2.
    ''' </summary>
    Private Sub CBX_WS_Node2VAL(sender As System.Object, e As System.EventArgs) Handles CBX_WS2_N.Validated
        ErrorProvider1.SetError(DirectCast(sender, Control), "")
        Try
            Dim n, nn, nsts, nsN As Integer
            Dim Nind As Integer
            n = LST_Struts.SelectedIndex
            nsts = CBX_WS2.SelectedIndex
            nn = CBX_WS2_N.SelectedIndex
            If IsUpdating = False Then
                If nn >= 0 And nsts >= 0 Then
                    If nn = 0 Then
                        Nind = WaleSegments(nsts).N1
                    ElseIf nn = 1 Then
                        Nind = WaleSegments(nsts).N2
                    End If
                    STR3D(n).N2 = Nind
                End If
            End If


        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Runs for either offset box but writes both offsets, and also the end-1 segment index, to the
    ''' selected strut.
    ''' </summary>
    Private Sub TXT_CoffVAL(sender As System.Object, e As System.EventArgs) Handles TXT_Coff1.Validated, TXT_Coff2.Validated
        ErrorProvider1.SetError(DirectCast(sender, Control), "")
        Try
            Dim n, n1 As Integer
            Dim s As String

            n = LST_Struts.SelectedIndex
            n1 = CBX_WS1.SelectedIndex
            STR3D(n).WL1_Index = n1
            STR3D(n).OFFset1 = TXT_Coff1.Text
            STR3D(n).OFFset2 = TXT_Coff2.Text
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' A CDbl failure cancels validation, so focus stays in the box and the Validated handler does
    ''' not run.
    ''' </summary>
    Private Sub TXT_CoffVALidating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles TXT_Coff1.Validating, TXT_Coff2.Validating
        Try
            Dim s As String
            Dim u As Double
            s = sender.text
            u = CDbl(s)

        Catch
            e.Cancel = True
        End Try

    End Sub
    ''' <summary>
    ''' Stores the text of TXT_S on the selected strut; TXT_Svalidating has already checked it.
    ''' </summary>
    Private Sub TXT_SVAL(sender As System.Object, e As System.EventArgs) Handles TXT_S.Validated
        ErrorProvider1.SetError(DirectCast(sender, Control), "")
        Try
            Dim n, n1 As Integer
            Dim s As String

            n = LST_Struts.SelectedIndex
            n1 = CBX_WS1.SelectedIndex

            STR3D(n).S = TXT_S.Text


        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Zero passes; only negative values and text that CDbl cannot parse are refused, keeping focus
    ''' in the box.
    ''' </summary>
    Private Sub TXT_Svalidating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles TXT_S.Validating, TXT_Luser.Validating
        Try
            Dim s As String
            Dim u As Double
            s = sender.text
            u = CDbl(s)
            If u < 0 Then
                Throw New Exception("Must be greater than 0")
            End If

        Catch
            e.Cancel = True
        End Try
    End Sub
    ''' <summary>
    ''' Stores the user length text on the selected strut once TXT_Svalidating has accepted it.
    ''' </summary>
    Private Sub TXT_Luser_Validated(sender As Object, e As System.EventArgs) Handles TXT_Luser.Validated
        ErrorProvider1.SetError(DirectCast(sender, Control), "")
        Try
            Dim n, n1 As Integer
            Dim s As String

            n = LST_Struts.SelectedIndex
            n1 = CBX_WS1.SelectedIndex

            STR3D(n).Luser = TXT_Luser.Text


        Catch ex As Exception
        End Try


    End Sub
    ''' <summary>
    ''' Rebuilds the selected strut's IsActive array from the first column of DGR_ACT, renumbering
    ''' the row headers on the way.
    ''' </summary>
    Private Sub DGR_ACT_Validated(sender As Object, e As EventArgs) Handles DGR_ACT.Validated
        If DGR_ACT.Enabled = False Then

        Else
            Try
                Dim n1, n2, n3, nnn As Integer
                n3 = LST_Struts.SelectedIndex

                ' Rows.Count - 2 is the upper bound used, so the grid's last row is left out; for
                ' example, four rows give IsActive entries 0 to 2.
                n1 = DGR_ACT.Rows.Count - 2

                If n1 >= 0 Then
                    ' ReDim without Preserve resets every entry to False, so a cell holding
                    ' anything other than 0 or 1 leaves its entry inactive.
                    ReDim STR3D(n3).IsActive(n1)

                    For n2 = 0 To n1
                        nnn = CInt(DGR_ACT(0, n2).Value)
                        DGR_ACT.Rows(n2).HeaderCell.Value = n2.ToString
                        If nnn = 0 Then

                            STR3D(n3).IsActive(n2) = False

                        ElseIf nnn = 1 Then

                            STR3D(n3).IsActive(n2) = True

                        End If
                    Next n2
                Else
                    ' With no rows kept, IsActive becomes a single False entry.
                    ReDim STR3D(n3).IsActive(0)
                End If
            Catch ex As Exception

            End Try
        End If

    End Sub
    ''' <summary>
    ''' Stores the checkbox state on the selected strut only when a strut is selected.
    ''' </summary>
    Private Sub CHK_UserAct_Validated(sender As Object, e As System.EventArgs) Handles CHK_userAct.Validated
        Try
            Dim n As Integer
            n = LST_Struts.SelectedIndex
            If Not n < 0 Then


                STR3D(n).UserActive = CHK_userAct.Checked
            End If

        Catch

        End Try
    End Sub
    ''' <summary>
    ''' Stores the section position on the selected strut, with no selection stored as 0.
    ''' </summary>
    Private Sub CBX_SEC_Validated(sender As System.Object, e As System.EventArgs) Handles CBX_SEC.Validated
        ErrorProvider1.SetError(DirectCast(sender, Control), "")
        Try
            Dim n As Integer
            Dim s32 As Int32

            n = LST_Struts.SelectedIndex
            s32 = CBX_SEC.SelectedIndex
            If s32 < 0 Then s32 = 0

            STR3D(n).SP_Index = s32


        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Switches the section list between Struts and Slabs and keeps SP_Index inside the new list.
    ''' </summary>
    Private Sub CHK_IsConc_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_IsConc.CheckedChanged
        Dim n, nn As Integer
        Dim n3 As Integer
        Dim stt As Boolean
        Dim ns As Integer
        stt = CHK_IsConc.Checked
        Try
            Call Update_SECLIST(stt)
        Catch ex As Exception

        End Try
        Try
            n = LST_Struts.SelectedIndex
            nn = CBX_SEC.Items.Count - 1
            ns = STR3D(n).SP_Index
            ' Example: SP_Index 5 with a new list of three entries gives nn = 2, so SP_Index
            ' becomes 2.
            If ns > nn Then
                ns = nn
                STR3D(n).SP_Index = ns
                CBX_SEC.SelectedIndex = ns
            Else
                CBX_SEC.SelectedIndex = ns
            End If

        Catch ex As Exception

        End Try
        Try
            ' The concrete flag is written after the list is rebuilt.
            STR3D(n).IsConcrete = CHK_IsConc.Checked
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Outside IsUpdating, maps the end-1 combo entry to a node of the strut's stored segment
    ''' (WL1_Index, -1 taken as 0): entry 0 gives the segment's N1, entry 1 its N2.
    ''' </summary>
    Private Sub CBX_WS1_N_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CBX_WS1_N.SelectedIndexChanged
        Try
            Dim n, nn, nsts, newj As Integer
            n = LST_Struts.SelectedIndex
            nn = CBX_WS1_N.SelectedIndex
            nsts = 0
            If IsUpdating Then
            Else

                If (n >= 0 And nn >= 0) Then
                    nsts = Math.Max(STR3D(n).WL1_Index, 0)
                    Select Case True
                        Case nn = 0
                            newj = WaleSegments(nsts).N1
                        Case nn = 1
                            newj = WaleSegments(nsts).N2
                        Case Else
                            newj = WaleSegments(nsts).N1
                    End Select
                    STR3D(n).N1 = newj

                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same as CBX_WS1_N_SelectedIndexChanged for end 2, using WL2_Index.
    ''' </summary>
    Private Sub CBX_WS2_N_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CBX_WS2_N.SelectedIndexChanged
        Try
            Dim n, nn, nsts, newj As Integer
            n = LST_Struts.SelectedIndex
            nn = CBX_WS2_N.SelectedIndex
            nsts = 0
            If IsUpdating Then
            Else

                If (n >= 0 And nn >= 0) Then
                    nsts = Math.Max(STR3D(n).WL2_Index, 0)
                    Select Case True
                        Case nn = 0
                            newj = WaleSegments(nsts).N1
                        Case nn = 1
                            newj = WaleSegments(nsts).N2
                        Case Else
                            newj = WaleSegments(nsts).N1
                    End Select
                    STR3D(n).N2 = newj

                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes the checkbox to GenMultiple immediately, including when code changes it during
    ''' UpdateSTR3D.
    ''' </summary>
    Private Sub CHK_GenMult_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_GenMult.CheckedChanged
        Try
            Dim n, nn, nsts As Integer
            n = LST_Struts.SelectedIndex
            nn = CBX_WS1_N.SelectedIndex
            STR3D(n).GenMultiple = CHK_GenMult.Checked
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only changes which groups are enabled; the IsRaker field itself is written by
    ''' CHK_IsRaker_Validated.
    ''' </summary>
    Private Sub CHK_IsRaker_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_IsRaker.CheckedChanged
        If CHK_IsRaker.Checked Then
            GRB_2.Enabled = False
            GRB_Mult.Enabled = True
        Else
            GRB_2.Enabled = True

        End If
    End Sub

    Private Sub CHK_IsRaker_Validated(sender As Object, e As EventArgs) Handles CHK_IsRaker.Validated
        Dim n As Integer
        n = LST_Struts.SelectedIndex

        If Not n < 0 Then
            STR3D(n).IsRaker = CHK_IsRaker.Checked

        End If
    End Sub

    ''' <summary>
    ''' Text that CDbl cannot parse throws before the store, leaving AngleZ unchanged;
    ''' TXT_Avalidating normally refuses such text first.
    ''' </summary>
    Private Sub TXT_Azvalidated(sender As Object, e As EventArgs) Handles TXT_AngleZ.Validated
        ErrorProvider1.SetError(DirectCast(sender, Control), "")
        Try
            Dim n As Integer
            Dim d As Double
            d = CDbl(sender.text)
            n = LST_Struts.SelectedIndex


            STR3D(n).AngleZ = d


        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Same as TXT_Azvalidated for AngleXY.
    ''' </summary>
    Private Sub TXT_AXYvalidated(sender As Object, e As EventArgs) Handles TXT_AngleXY.Validated
        ErrorProvider1.SetError(DirectCast(sender, Control), "")
        Try
            Dim n As Integer
            Dim d As Double
            d = CDbl(sender.text)
            n = LST_Struts.SelectedIndex


            STR3D(n).AngleXY = d


        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Both angle boxes accept any value CDbl can parse, negatives included.
    ''' </summary>
    Private Sub TXT_Avalidating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles TXT_AngleXY.Validating, TXT_AngleZ.Validating
        Try
            Dim s As String
            Dim u As Double
            s = sender.text
            u = CDbl(s)

        Catch
            e.Cancel = True
        End Try
    End Sub

    ''' <summary>
    ''' The user length box is editable only while custom length is checked.
    ''' </summary>
    Private Sub CHK_UserL_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_UserL.CheckedChanged
        TXT_Luser.Enabled = CHK_UserL.Checked
    End Sub

    ''' <summary>
    ''' Stores the custom-length flag on the selected strut only when a strut is selected.
    ''' </summary>
    Private Sub CHK_UserL_Validated(sender As Object, e As EventArgs) Handles CHK_UserL.Validated
        Dim n As Integer
        n = LST_Struts.SelectedIndex

        If Not n < 0 Then
            STR3D(n).UseCustomL = CHK_UserL.Checked

        End If
    End Sub
#End Region
#Region "locale"
    ''' <summary>
    ''' Passes this form to MOD_Localization.InitFormLocale; both constructors call it right after
    ''' InitializeComponent.
    ''' </summary>
    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub
#End Region
End Class
