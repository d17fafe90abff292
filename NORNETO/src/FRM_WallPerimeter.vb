''' <summary>
''' Edits the shared WallPerimeters array through a modal dialog, working on a private copy (WPS) so
''' that nothing changes until OK is pressed. The constructor that takes an index does the whole
''' cycle itself: it fills the lists, copies each perimeter, shows the dialog, then commits and
''' disposes. Control handlers write single fields back into the WPS entry at LST_WP.SelectedIndex,
''' mostly when a control is validated. On OK, GetMyVALS rebuilds WallPerimeters from WPS, and
''' Examine3D_Items then receives the original-index arrays. Adding and deleting entries keeps
''' iWallPerOriginal aligned with WPS, and new entries get -1 there.
''' </summary>
Public Class FRM_WallPerimeter
    ''' <summary>
    ''' Only BTNOk_Click sets this, so Cancel or closing the window leaves WallPerimeters untouched
    ''' and the copy in WPS is simply discarded.
    ''' </summary>
    Dim GetValues As Boolean = False
    ''' <summary>
    ''' Working copy, one entry per LST_WP item in the same order; the list position is the array
    ''' index used by every handler.
    ''' </summary>
    Dim WPS() As WallPerimeter
    Dim iOriginal() As Integer
    Dim iOriginalV() As Integer
    Dim iPerOriginal() As Integer
    ''' <summary>
    ''' These arrays are filled by Examine3D_PassOriginalIndexes and handed to Examine3D_Items after
    ''' commit; this form resizes only iWallPerOriginal itself.
    ''' </summary>
    Dim iWallPerOriginal() As Integer
    Dim iSurOriginal() As Integer
    Dim iWalesOriginal() As Integer

    ''' <summary>
    ''' Builds the form without reading any model arrays and passes it, with xDoc and node, to
    ''' AddControlFormToXml; the dialog is never shown here.
    ''' </summary>
    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)
        InitializeComponent()
        InitFormLocale()
        AddControlFormToXml(Me, xDoc, node)
    End Sub

    ''' <summary>
    ''' nP_Index is the perimeter selected first; the caller needs nothing else, because editing,
    ''' commit and disposal all happen inside this constructor.
    ''' </summary>
    Public Sub New(ByVal nP_Index As Integer)
        InitializeComponent()
        InitFormLocale()
        Dim I As Integer
        Dim UI, UJ As Integer
        Dim J, J2 As Integer
        ' If Perimeters3D is unallocated, GetUpperBound throws, and the import controls are
        ' disabled instead of filled.
        Try
            J2 = Perimeters3D.GetUpperBound(0)
            For I = 0 To J2
                CBX_PER.Items.Add(Perimeters3D(I).Name)
                CBX_PerONLY.Items.Add(Perimeters3D(I).Name)
            Next I
        Catch ex As Exception
            CBX_PER.Enabled = False
            BTN_FromPerimeter.Enabled = False
        End Try

        ' This call has no Try, so WallPerimeters must hold at least one entry.
        J = WallPerimeters.GetUpperBound(0)
        ReDim WPS(J)
        For I = 0 To J
            LST_WP.Items.Add(WallPerimeters(I).Name)
            ' Each perimeter is copied, so edits in the dialog touch only WPS until OK.
            Copy_WallPerimeter3D(WallPerimeters(I), WPS(I))
        Next I
        '--------------------------------------------
        Call Examine3D_PassOriginalIndexes(iOriginal, iOriginalV, iPerOriginal, iSurOriginal, iWallPerOriginal, iWalesOriginal)

        ' CBX_DS must be filled before any perimeter is shown, because Update_WPform selects it by
        ' DS_Index.
        Update_DS_List(DesignSections)
        ' The node columns must hold names before segments are displayed, since the grid cells
        ' store node names rather than indexes.
        Update_NodeLists(NODES, NODES_VAR)

        ' Setting the index raises ListBox1_SelectedIndexChanged, which loads that perimeter into
        ' the controls.
        LST_WP.SelectedIndex = nP_Index
        ' Blocks until OK or Cancel hides the form.
        Me.ShowDialog()
        If GetValues = True Then
            'bring back inputs
            Call GetMyVALS(WallPerimeters)
            Try
                ' Any exception here is swallowed, so the rebuilt WallPerimeters stays committed
                ' even if this step fails.
                Call Examine3D_Items(NODES, NODES_VAR, iOriginal, iOriginalV, iPerOriginal, iWallPerOriginal, iSurOriginal, iWalesOriginal,
                                     Perimeters3D, Surfaces3D, Struts3D, WallPerimeters, WaleSegments)
            Catch ex As Exception

            End Try
        End If
        Try
            Me.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' With no selection the index is -1, and the resulting exception is ignored.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LST_WP.SelectedIndexChanged
        Try
            Dim nIndex As Integer = LST_WP.SelectedIndex
            Call Update_WPform(WPS(nIndex))
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A combo position equals the design section index, which is the value stored in DS_Index.
    ''' </summary>
    Private Sub Update_DS_List(ByRef DS() As DesignSection)
        CBX_DS.Items.Clear()
        Dim J, J2 As Integer
        J2 = DS.GetUpperBound(0)
        For J = 0 To J2
            CBX_DS.Items.Add(DS(J).Name)
        Next J
    End Sub

    '==========================================================
    Private Sub Update_NodeLists(ByRef NN() As NODE, ByRef NV() As NODE_VAR)
        ' Both columns list the fixed nodes, then a "VAR. NODES" separator, then the variable
        ' nodes. DGR_Validated maps a name back by searching NODES first and NODES_VAR second.
        Dim I As Integer, J As Integer

        Try
            J = NN.GetUpperBound(0)
            Col_N1.Items.Clear()
            Col_N2.Items.Clear()
            For I = 0 To J
                Col_N1.Items.Add(NN(I).Name)
                Col_N2.Items.Add(NN(I).Name)
            Next I
        Catch ex As Exception

        End Try
        ' The separator is added even when NODES is empty or unallocated.
        Col_N1.Items.Add("VAR. NODES")
        Col_N2.Items.Add("VAR. NODES")
        Try
            J = NV.GetUpperBound(0)
            For I = 0 To J
                Col_N1.Items.Add(NV(I).Name)
                Col_N2.Items.Add(NV(I).Name)
            Next I
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' WP is ByRef, so the repairs below (W_Index clamping, default IsActive) are written into the
    ''' WPS entry itself.
    ''' </summary>
    Private Sub Update_WPform(ByRef WP As WallPerimeter)
        TXT_Name.Text = WP.Name
        ' When the index changes, CBX_DS_SelectedIndexChanged refills CBX_WI with that section's
        ' walls before the W_Index check runs.
        CBX_DS.SelectedIndex = WP.DS_Index
        ' Example: three walls (Count 3) and W_Index 5 selects index 2 and also stores 2 back.
        If WP.W_Index > CBX_WI.Items.Count - 1 Then
            CBX_WI.SelectedIndex = CBX_WI.Items.Count - 1
            WP.W_Index = CBX_WI.Items.Count - 1
        Else
            CBX_WI.SelectedIndex = WP.W_Index
        End If

        'Stages Properties
        Dim I As Integer, J As Integer
        '1: StageActivation
        Try
            CHK_userAct.Checked = WP.UserActive '20170119
            DGR_ACT.Rows.Clear()
            Try
                ' An unallocated IsActive falls back to a single stage that is active.
                J = WP.IsActive.GetUpperBound(0)
            Catch ex As Exception
                J = 0
                ReDim WP.IsActive(0)
                WP.IsActive(0) = True
            End Try
            For I = 0 To J
                DGR_ACT.Rows.Add()
                DGR_ACT.Rows(I).HeaderCell.Value = I.ToString
                If WP.IsActive(I) = True Then
                    ' Column 0 holds 1 or 0, which DGR_ACT_Validated reads back as True or False.
                    DGR_ACT.Item(0, I).Value = 1
                Else
                    DGR_ACT.Item(0, I).Value = 0
                End If
            Next I
        Catch ex As Exception

        End Try


        '2: Segments
        Try
            J = WP.SEGS.GetUpperBound(0)
            DGR.Rows.Clear()
            For I = 0 To J
                DGR.Rows.Add()
                DGR.Item(0, I).Value = WP.SEGS(I).Name
                ' The IsVar flag decides whether N1 indexes NODES or NODES_VAR; the same rule
                ' holds for N2 on the next line.
                If WP.SEGS(I).IsVar1 = False Then DGR.Item(1, I).Value = NODES(WP.SEGS(I).N1).Name Else DGR.Item(1, I).Value = NODES_VAR(WP.SEGS(I).N1).Name
                If WP.SEGS(I).IsVar2 = False Then DGR.Item(2, I).Value = NODES(WP.SEGS(I).N2).Name Else DGR.Item(2, I).Value = NODES_VAR(WP.SEGS(I).N2).Name

                ' ToeType 0 to 2 selects the column item at the same position, and any other value
                ' leaves the cell empty. DGR_Validated reads the type back from the first
                ' character of the cell text.
                Select Case WP.SEGS(I).ToeType
                    Case 0 : DGR.Item(3, I).Value = Col_TOE.Items(0)
                    Case 1 : DGR.Item(3, I).Value = Col_TOE.Items(1)
                    Case 2 : DGR.Item(3, I).Value = Col_TOE.Items(2)
                End Select
                DGR.Item(4, I).Value = WP.SEGS(I).L1
                DGR.Item(5, I).Value = WP.SEGS(I).L2
            Next I
        Catch ex As Exception

        End Try
        Try
            ' An out-of-range PER_Index throws and leaves the previous selection in place.
            CBX_PerONLY.SelectedIndex = WP.PER_Index
        Catch ex As Exception

        End Try
        ' If the value changes, CHK_UsePerOnly_CheckedChanged fires and writes UsePerimeterOnly
        ' and PER_Index back from the controls.
        CHK_UsePerOnly.Checked = WP.UsePerimeterOnly
    End Sub

    Private Sub CBX_DS_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBX_DS.SelectedIndexChanged
        Dim I As Integer
        Dim nIndexDS As Integer = CBX_DS.SelectedIndex
        Dim nIndexWP As Integer = LST_WP.SelectedIndex
        Try
            If nIndexDS >= 0 Then
                CBX_WI.Items.Clear()
                ' Clearing the list sets CBX_WI.SelectedIndex to -1, and
                ' CBX_WI_SelectedIndexChanged ignores that, so the stored W_Index survives the
                ' refill.
                For I = 0 To DesignSections(nIndexDS).MyWall.GetUpperBound(0)
                    CBX_WI.Items.Add(DesignSections(nIndexDS).MyWall(I).Name)
                Next I
            End If
        Catch ex As Exception

        End Try
        If nIndexDS < 0 Then Exit Sub
        WPS(nIndexWP).DS_Index = nIndexDS

    End Sub

    ''' <summary>
    ''' Validated fires when focus leaves the checkbox, not on every click.
    ''' </summary>
    Private Sub CHK_UserAct_Validated(sender As Object, e As EventArgs) Handles CHK_userAct.Validated
        Dim nIndex As Integer
        Dim I As Integer
        Try
            nIndex = LST_WP.SelectedIndex
            If nIndex >= 0 Then WPS(nIndex).UserActive = CHK_userAct.Checked
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' ResetALLDesignSections runs before the form hides. Hide rather than Close keeps the form
    ''' alive for the constructor to read GetValues and then dispose it.
    ''' </summary>
    Private Sub BTNOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        GetValues = True
        Call ResetALLDesignSections(DesignSections)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub CBX_WI_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CBX_WI.SelectedIndexChanged
        Dim nIndexWP As Integer = LST_WP.SelectedIndex
        If nIndexWP < 0 Then Exit Sub
        ' A -1 appears while CBX_WI is being refilled, and it must not overwrite the stored wall
        ' index.
        If CBX_WI.SelectedIndex < 0 Then Exit Sub
        WPS(nIndexWP).W_Index = CBX_WI.SelectedIndex

    End Sub

    ''' <summary>
    ''' Rebuilds all segments of the selected perimeter from the grid. Count - 2 skips the empty
    ''' new-row line: four visible rows including it give J = 2, which is three segments.
    ''' </summary>
    Private Sub DGR_Validated(sender As Object, e As EventArgs) Handles DGR.Validated
        Dim I As Integer, II As Integer
        Dim J As Integer, JJ As Integer
        Dim nIndex As Integer
        Dim nN As Integer
        Dim myStr As String
        Try
            nIndex = LST_WP.SelectedIndex
            J = DGR.Rows.Count - 2
            ' An empty grid leaves the existing SEGS unchanged.
            If J < 0 Then Exit Sub
            ReDim WPS(nIndex).SEGS(J)
            For I = 0 To J
                WPS(nIndex).SEGS(I).Name = DGR.Item(0, I).Value
                myStr = DGR.Item(1, I).Value
                ' A name found in neither list falls back to fixed node 0. Because fixed nodes are
                ' searched first, a name present in both lists resolves to the fixed node.
                nN = 0
                WPS(nIndex).SEGS(I).IsVar1 = False
                For II = 0 To NODES.GetUpperBound(0)
                    If myStr = NODES(II).Name Then
                        nN = II
                        WPS(nIndex).SEGS(I).IsVar1 = False

                        ' The jump ends both searches at the first match.
                        GoTo HEREIAM1
                    End If
                Next II
                For II = 0 To NODES_VAR.GetUpperBound(0)
                    If myStr = NODES_VAR(II).Name Then
                        nN = II
                        WPS(nIndex).SEGS(I).IsVar1 = True
                        GoTo HEREIAM1
                    End If
                Next II
HEREIAM1:
                WPS(nIndex).SEGS(I).N1 = nN
                myStr = DGR.Item(2, I).Value
                nN = 0
                WPS(nIndex).SEGS(I).IsVar2 = False
                For II = 0 To NODES.GetUpperBound(0)
                    If myStr = NODES(II).Name Then
                        nN = II
                        WPS(nIndex).SEGS(I).IsVar2 = False
                        GoTo HEREIAM2
                    End If
                Next II
                For II = 0 To NODES_VAR.GetUpperBound(0)
                    If myStr = NODES_VAR(II).Name Then
                        nN = II
                        WPS(nIndex).SEGS(I).IsVar2 = True
                        GoTo HEREIAM2
                    End If
                Next II
HEREIAM2:
                WPS(nIndex).SEGS(I).N2 = nN
                'ToeType:=0
                myStr = DGR.Item(3, I).Value
                ' Only the first character is compared; anything else keeps the ToeType of the
                ' freshly created element.
                If Not String.IsNullOrEmpty(myStr) Then myStr = myStr.Substring(0, 1)
                Select Case (myStr)
                    Case "0" : WPS(nIndex).SEGS(I).ToeType = 0
                    Case "1" : WPS(nIndex).SEGS(I).ToeType = 1
                    Case "2" : WPS(nIndex).SEGS(I).ToeType = 2
                End Select
                ' Cell values are converted implicitly; a value that fails to convert throws, and
                ' the loop stops there.
                WPS(nIndex).SEGS(I).L1 = DGR.Item(4, I).Value
                WPS(nIndex).SEGS(I).L2 = DGR.Item(5, I).Value
            Next I
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the stage flags from the grid, using the same Count - 2 rule as DGR_Validated.
    ''' Values other than 0 and 1 leave the entry at False from the ReDim.
    ''' </summary>
    Private Sub DGR_ACT_Validated(sender As Object, e As EventArgs) Handles DGR_ACT.Validated
        If DGR_ACT.Enabled = False Then Exit Sub
        Try
            Dim M, V As Integer
            Dim I, J As Integer
            M = LST_WP.SelectedIndex
            J = DGR_ACT.Rows.Count - 2
            If J >= 0 Then
                ReDim WPS(M).IsActive(J)
                Dim X As Integer
                For I = 0 To J
                    X = DGR_ACT.Item(0, I).Value
                    DGR_ACT.Rows(I).HeaderCell.Value = I.ToString
                    If X = 0 Then WPS(M).IsActive(I) = False
                    If X = 1 Then WPS(M).IsActive(I) = True
                Next I
            Else
                ' With no rows, a single stage is kept, set to False.
                ReDim WPS(M).IsActive(0)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub TXT_Name_Validated(sender As Object, e As EventArgs) Handles TXT_Name.Validated
        Dim nIndex As Integer
        Dim STR As String
        Try
            nIndex = LST_WP.SelectedIndex
            STR = TXT_Name.Text
            ' An empty name is stored as a single space.
            If STR = "" Then STR = " "
        Catch ex As Exception
            STR = " "
        End Try
        If nIndex < 0 Then Exit Sub
        WPS(nIndex).Name = STR
    End Sub

    ''' <summary>
    ''' Commits WPS into WP, which is WallPerimeters passed ByRef. DS_Index is clamped before
    ''' W_Index because the wall bound depends on the chosen section.
    ''' </summary>
    Private Sub GetMyVALS(ByRef WP() As WallPerimeter)
        Dim I, J As Integer, II As Integer
        Dim NSG As Integer
        Dim SG_A As Integer
        Dim i1, i2, i3 As Integer, I4 As Integer
        J = WPS.GetUpperBound(0)
        ReDim WP(J)
        For I = 0 To J
            Dim JJ, SG_JJ As Integer
            Dim NSGS As Integer
            NSG = WPS(I).SEGS.GetUpperBound(0)
            WP(I).Name = WPS(I).Name
            ' Example: two sections (upper bound 1) with DS_Index 4 stores 1.
            If WPS(I).DS_Index > DesignSections.GetUpperBound(0) Then WPS(I).DS_Index = DesignSections.GetUpperBound(0)
            WP(I).DS_Index = WPS(I).DS_Index

            If WPS(I).W_Index > DesignSections(WPS(I).DS_Index).MyWall.GetUpperBound(0) Then WPS(I).W_Index = DesignSections(WPS(I).DS_Index).MyWall.GetUpperBound(0)
            WP(I).W_Index = WPS(I).W_Index

            ReDim WP(I).SEGS(NSG)
            For SG_A = 0 To NSG
                ' Blank segment names become "SEG_" plus the position, e.g. "SEG_0"; the name is
                ' also written back into WPS.
                If WPS(I).SEGS(SG_A).Name = "" Then WPS(I).SEGS(SG_A).Name = "SEG_" & SG_A
                WP(I).SEGS(SG_A).Name = WPS(I).SEGS(SG_A).Name
                WP(I).SEGS(SG_A).L1 = WPS(I).SEGS(SG_A).L1
                WP(I).SEGS(SG_A).L2 = WPS(I).SEGS(SG_A).L2
                WP(I).SEGS(SG_A).ToeType = WPS(I).SEGS(SG_A).ToeType
                WP(I).SEGS(SG_A).N1 = WPS(I).SEGS(SG_A).N1
                WP(I).SEGS(SG_A).N2 = WPS(I).SEGS(SG_A).N2
                WP(I).SEGS(SG_A).IsVar1 = WPS(I).SEGS(SG_A).IsVar1
                WP(I).SEGS(SG_A).IsVar2 = WPS(I).SEGS(SG_A).IsVar2
            Next SG_A
            ' Update properties of stages
            WP(I).UserActive = WPS(I).UserActive '20170119
            Try
                NSGS = WPS(I).IsActive.GetUpperBound(0)
            Catch ex As Exception
                NSGS = 0
                ' A perimeter without stage flags gets one active stage, in both WPS and the
                ' result.
                ReDim Preserve WPS(I).IsActive(0)
                WPS(I).IsActive(0) = True
            End Try
            ReDim Preserve WP(I).IsActive(NSGS)
            For SG_JJ = 0 To NSGS
                WP(I).IsActive(SG_JJ) = WPS(I).IsActive(SG_JJ)
            Next
            WP(I).PER_Index = WPS(I).PER_Index
            WP(I).UsePerimeterOnly = WPS(I).UsePerimeterOnly
            ' The edited segments are replaced by the chain of node indexes in the chosen
            ' Perimeters3D. Example: nodes 7, 8, 9 (i1 = 2) give 7→8 and 8→9, a closed perimeter
            ' adds 9→7, and an open one is trimmed to two segments.
            If WP(I).UsePerimeterOnly = True Then
                'copy from perimeter
                Try
                    i3 = WP(I).PER_Index
                    i1 = Perimeters3D(WP(I).PER_Index).N1.GetUpperBound(0)
                    ' Preserve keeps the names, lengths and IsVar flags already copied into the
                    ' rows that are kept.
                    ReDim Preserve WP(I).SEGS(i1)
                    For i2 = 0 To i1 - 1
                        WP(I).SEGS(i2).N1 = Perimeters3D(i3).N1(i2)
                        WP(I).SEGS(i2).N2 = Perimeters3D(i3).N1(i2 + 1)
                        WP(I).SEGS(i2).ToeType = 0
                    Next
                    If Perimeters3D(i3).IsOpen = False Then
                        I4 = i1
                        WP(I).SEGS(I4).N1 = Perimeters3D(i3).N1(i1)
                        WP(I).SEGS(I4).N2 = Perimeters3D(i3).N1(0)
                        WP(I).SEGS(I4).ToeType = 0
                    Else
                        ReDim Preserve WP(I).SEGS(i1 - 1)
                    End If
                Catch ex As Exception

                End Try

            End If
        Next I
    End Sub

    ''' <summary>
    ''' Appends a perimeter with defaults: one segment from node 0 to node 1, with one active stage
    ''' per stage of the first design section.
    ''' </summary>
    Private Sub BTNNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNNew.Click
        Dim I, J As Integer
        Dim II As Integer
        J = WPS.GetUpperBound(0)
        ReDim Preserve WPS(J + 1)
        J = J + 1
        WPS(J).DS_Index = 0
        WPS(J).W_Index = 0
        WPS(J).Name = "New Perimeter " & J
        ReDim WPS(J).SEGS(0)
        WPS(J).SEGS(0).Name = "S1"
        WPS(J).SEGS(0).L1 = 1
        WPS(J).SEGS(0).L2 = 1
        WPS(J).SEGS(0).N1 = 0
        WPS(J).SEGS(0).N2 = 1
        WPS(J).SEGS(0).ToeType = 0
        WPS(J).PER_Index = 0
        WPS(J).UsePerimeterOnly = False
        LST_WP.Items.Add(WPS(J).Name)
        LST_WP.SelectedIndex = J

        WPS(J).UserActive = False '20170119
        II = DesignSections(0).Stages.GetUpperBound(0)
        ReDim Preserve WPS(J).IsActive(II)
        For I = 0 To II
            WPS(J).IsActive(I) = True
        Next
        ' iWallPerOriginal grows in step with WPS, and -1 marks an entry that has no original.
        ReDim Preserve iWallPerOriginal(J)
        iWallPerOriginal(J) = -1

    End Sub

    Private Sub BTNCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        ' GetValues stays False, so the constructor discards the edits.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Removes the selected perimeter but always keeps at least one. For the last entry the array
    ''' is only truncated; otherwise each later entry is shifted down one place, field by field, and
    ''' then the array is truncated. iWallPerOriginal loses the same index so that it stays aligned.
    ''' </summary>
    Private Sub BTNdelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNdelete.Click
        Dim II As Integer
        Dim J As Integer
        Dim JJ As Integer
        Dim nIndex As Integer
        Dim I2 As Integer
        Try
            nIndex = LST_WP.SelectedIndex
            J = LST_WP.Items.Count - 1
            If J < 1 Then Exit Sub
            If nIndex = J Then
                ReDim Preserve WPS(J - 1)
                LST_WP.Items.RemoveAt(J)
                LST_WP.SelectedIndex = J - 1
                Array_RemoveItem(iWallPerOriginal, J)
            Else
                For II = nIndex To J - 1
                    'copy from II+1 to II
                    I2 = WPS(II + 1).SEGS.GetUpperBound(0)
                    WPS(II).DS_Index = WPS(II + 1).DS_Index
                    WPS(II).Name = WPS(II + 1).Name
                    WPS(II).W_Index = WPS(II + 1).W_Index
                    ReDim Preserve WPS(II).SEGS(I2)
                    For JJ = 0 To I2
                        WPS(II).SEGS(JJ) = WPS(II + 1).SEGS(JJ)
                    Next
                    I2 = WPS(II + 1).IsActive.GetUpperBound(0)
                    ReDim Preserve WPS(II).IsActive(I2)
                    For JJ = 0 To I2
                        WPS(II).IsActive(JJ) = WPS(II + 1).IsActive(JJ)
                    Next
                    WPS(II).UsePerimeterOnly = WPS(II + 1).UsePerimeterOnly
                    WPS(II).PER_Index = WPS(II + 1).PER_Index
                    WPS(II).UserActive = WPS(II + 1).UserActive
                Next II
                ReDim Preserve WPS(J - 1)
                Array_RemoveItem(iWallPerOriginal, nIndex)
                LST_WP.Items.RemoveAt(nIndex)
                LST_WP.SelectedIndex = J - 1
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Writes the segments of the CBX_PER perimeter into the selected wall perimeter, starting at
    ''' the current grid row. Variable points first get fixed copies appended to NODES, named "NF"
    ''' plus their index, using the first Z value.
    ''' </summary>
    Private Sub BTN_FromPerimeter_Click(sender As Object, e As EventArgs) Handles BTN_FromPerimeter.Click
        Dim i1 As Integer
        Dim I As Integer, k As Integer
        Dim j As Integer
        Dim NADDV As Integer
        Dim i2 As Integer
        Dim iRow As Integer
        Dim iLast As Integer
        Dim JD As Integer
        Dim ISVAR As Boolean = False
        Dim S As String
        'user pressed the from perimeter
        k = LST_WP.SelectedIndex
        j = CBX_PER.SelectedIndex
        Try
            If j >= 0 Then
                'first see if to add variable nodes
                For I = 0 To Perimeters3D(j).N1.GetUpperBound(0)
                    If Perimeters3D(j).IsVAR(I) Then ISVAR = True : NADDV += 1
                Next I
                If ISVAR = True Then
                    S = "Perimeter includes variable nodes" & vbCrLf
                    S = S & "In order to proceed fixed equivalent nodes" & vbCrLf
                    S = S & "will be generated." & vbCrLf
                    S = S & "Would you like to proceed?"
                    JD = MsgBox(S, MsgBoxStyle.YesNo, "DEEP: Warning")
                    If JD <> vbYes Then Exit Sub
                    'add the nodes
                    i1 = NODES.GetUpperBound(0)
                    ReDim Preserve NODES(i1 + NADDV)
                    JD = i1
                    For I = 0 To Perimeters3D(j).N1.GetUpperBound(0)
                        If Perimeters3D(j).IsVAR(I) Then
                            JD += 1
                            NODES(JD).Name = "NF" & JD
                            NODES(JD).X = NODES_VAR(Perimeters3D(j).N1(I)).X
                            NODES(JD).Y = NODES_VAR(Perimeters3D(j).N1(I)).Y
                            NODES(JD).Z = NODES_VAR(Perimeters3D(j).N1(I)).Z(0)
                        End If
                    Next
                End If 'If ISVAR = True
                iRow = DGR.CurrentRow.Index
                If iRow < 0 Then iRow = 0
                ' Example: current row 2 and four points (bound 3): a closed perimeter gives iLast
                ' 5, rows 2–5; an open one gives iLast 4, rows 2–4.
                iLast = iRow + Perimeters3D(j).N1.GetUpperBound(0)
                If Perimeters3D(j).IsOpen = True Then iLast = iLast - 1
                ReDim Preserve WPS(k).SEGS(iLast)
                'go and add segments
                JD = i1
                For I = 0 To Perimeters3D(j).N1.GetUpperBound(0) - (If(Perimeters3D(j).IsOpen = True, 1, 0))
                    i2 = I + iRow
                    WPS(k).SEGS(i2).Name = "WS" & i2
                    WPS(k).SEGS(i2).ToeType = 0
                    ' Every new row takes L1 and L2 from the starting row.
                    WPS(k).SEGS(i2).L1 = WPS(k).SEGS(iRow).L1
                    WPS(k).SEGS(i2).L2 = WPS(k).SEGS(iRow).L2
                    WPS(k).SEGS(i2).IsVar1 = False
                    If Perimeters3D(j).IsVAR(I) = False Then
                        WPS(k).SEGS(i2).N1 = Perimeters3D(j).N1(I)
                    Else
                        JD += 1
                        WPS(k).SEGS(i2).N1 = JD
                    End If
                Next I
                ' N2 starts at point 1, so if point 0 was variable, its copy was already used as
                ' an N1, and the counter skips past it.
                JD = i1 + If(Perimeters3D(j).IsVAR(0), 1, 0)
                For I = 1 To Perimeters3D(j).N1.GetUpperBound(0)
                    i2 = I + iRow - 1
                    WPS(k).SEGS(i2).IsVar2 = False
                    If Perimeters3D(j).IsVAR(I) = False Then
                        WPS(k).SEGS(i2).N2 = Perimeters3D(j).N1(I)
                    Else
                        JD += 1
                        WPS(k).SEGS(i2).N2 = JD
                    End If
                Next I
                ' The closing segment runs from the last point back to the starting row's N1.
                If Perimeters3D(j).IsOpen = False Then
                    WPS(k).SEGS(iLast).Name = "WS" & iLast
                    WPS(k).SEGS(iLast).ToeType = 0
                    WPS(k).SEGS(iLast).L1 = WPS(k).SEGS(iRow).L1
                    WPS(k).SEGS(iLast).L2 = WPS(k).SEGS(iRow).L2
                    WPS(k).SEGS(iLast).N2 = WPS(k).SEGS(iRow).N1
                    WPS(k).SEGS(iLast).IsVar2 = WPS(k).SEGS(iRow).IsVar1
                    WPS(k).SEGS(iLast).N1 = WPS(k).SEGS(iLast - 1).N2
                    WPS(k).SEGS(iLast).IsVar1 = WPS(k).SEGS(iLast - 1).IsVar2
                End If
                Update_WPform(WPS(k))
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The toggle swaps between using a whole perimeter and hand-edited segments, then stores the
    ''' flag and the chosen perimeter, with 0 when none is selected.
    ''' </summary>
    Private Sub CHK_UsePerOnly_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_UsePerOnly.CheckedChanged
        If CHK_UsePerOnly.Checked = True Then
            CBX_PerONLY.Enabled = True
            GroupBox2.Enabled = False
            BTN_FromPerimeter.Enabled = False
            CBX_PER.Enabled = False
        Else
            CBX_PerONLY.Enabled = True
            GroupBox2.Enabled = False
            BTN_FromPerimeter.Enabled = True
            CBX_PER.Enabled = True
        End If
        'Update data
        Try
            Dim M, V As Integer
            Dim I, J As Integer
            M = LST_WP.SelectedIndex
            WPS(M).UsePerimeterOnly = CHK_UsePerOnly.Checked
            V = CBX_PerONLY.SelectedIndex
            If V < 0 Then V = 0
            WPS(M).PER_Index = V
        Catch ex As Exception

        End Try

    End Sub

    Private Sub CBX_PEROnly_Validated(sender As Object, e As EventArgs) Handles CBX_PerONLY.Validated
        Try
            Dim M, V As Integer
            Dim I, J As Integer
            M = LST_WP.SelectedIndex
            V = CBX_PerONLY.SelectedIndex
            ' No selection is stored as perimeter 0.
            If V < 0 Then V = 0
            WPS(M).PER_Index = V
        Catch ex As Exception

        End Try
    End Sub

    Private Sub InitFormLocale()
        ' Localisation is delegated to the module version, passing this form.
        Call MOD_Localization.InitFormLocale(Me)
    End Sub


End Class
