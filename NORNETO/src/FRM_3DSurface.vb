' A modal dialog for editing the project's 3D surfaces works on a private working array, S3D, and
' writes it back to the global Surfaces3D only when OK is pressed. The display constructor copies
' each global surface into S3D. It fills the list and combo boxes from NODES, NODES_VAR,
' Perimeters3D and WallPerimeters, then shows the dialog. Selecting a list entry loads that
' surface into the controls through Update_SUR. Each change or validation handler then writes one
' control back into S3D at LST.SelectedIndex, so list positions and S3D indexes must stay aligned.
' OK copies S3D into Surfaces3D and passes the index arrays to Examine3D_Items, while Cancel only
' hides the form.
Imports NORNETO.MOD_Draw2DPlan

Public Class FRM_3DSurface
    ''' <summary>
    ''' Working set of surfaces edited by every handler; entry i always corresponds to LST item i,
    ''' and nothing reaches Surfaces3D until BTNOk_Click copies it back.
    ''' </summary>
    Private S3D() As Surface3D
    '
    Private NstagesMAX As Integer = 0
    '
    'Redefine indexes
    Private iOriginal() As Integer
    ''' <summary>
    ''' These index arrays are filled by Examine3D_PassOriginalIndexes in the display constructor
    ''' and handed to Examine3D_Items on OK; only iSurOriginal is changed here.
    ''' </summary>
    Private iOriginalV() As Integer
    Private iPerOriginal() As Integer
    Private iWallPerOriginal() As Integer
    ''' <summary>
    ''' Kept the same length as S3D: add appends -1 for a new surface, and delete removes the
    ''' matching slot.
    ''' </summary>
    Private iSurOriginal() As Integer
    Private iWalesOriginal() As Integer
    '
    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)
        '
        InitializeComponent()
        ' This constructor only builds and localizes the controls and registers them in xDoc; it
        ' loads no surface data and does not show the dialog.
        InitFormLocale()
        '
        'TRANSLATIONS
        Call AddControlFormToXml(Me, xDoc, node)
        '
    End Sub
#Region "Button Bar"
    ''' <summary>
    ''' nS is the surface to preselect and nMaxS the highest stage index; because ShowDialog runs at
    ''' the end, the constructor returns only after OK or Cancel hides the form.
    ''' </summary>
    Public Sub New(ByVal nS As Integer, ByVal nMaxS As Integer)
        '
        InitializeComponent()

        InitFormLocale()
        '
        NstagesMAX = nMaxS
        '
        Dim i As Integer
        Dim nn As Integer
        '
        Try
            ' GetUpperBound throws when Surfaces3D is Nothing, so the catch sets nn to -1 and
            ' disables the list and both groups, leaving nothing to edit until New is pressed.
            nn = Surfaces3D.GetUpperBound(0)
            LST.Enabled = True
            GRB_1.Enabled = True
            GRB_Act.Enabled = True
        Catch ex As Exception
            nn = -1
            LST.Enabled = False
            GRB_1.Enabled = False
            GRB_Act.Enabled = False
        End Try
        If nn >= 0 Then
            ReDim S3D(nn)
            For i = 0 To nn
                Try
                    Copy_Surface3D(Surfaces3D(i), S3D(i))
                    ' The name is added only after the copy succeeds, so LST item i names S3D(i).
                    LST.Items.Add(Surfaces3D(i).Name)
                Catch ex As Exception
                    MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "DEEP: ERROR COPYING Surfaces 3D to temporary")
                End Try
            Next
        End If
        '
        Try
            ' Each Update_ helper catches its own empty-array case and disables the matching
            ' controls; these outer Try blocks only swallow any other failure.
            Update_FixNodeLists(NODES)
            '
        Catch ex As Exception
        End Try
        '
        Try
            Update_VArNodeLists(NODES_VAR)
        Catch ex As Exception
        End Try

        '
        Try
            Update_PERlist(Perimeters3D)
        Catch ex As Exception
        End Try
        '
        Examine3D_PassOriginalIndexes(iOriginal, iOriginalV, iPerOriginal, iSurOriginal, iWallPerOriginal, iWalesOriginal)
        '
        Try
            Update_WallPerimeterCBX(WallPerimeters)
        Catch ex As Exception
            CHK_UseWallOffset.Checked = False
            CHK_UseWallOffset.Enabled = False
        End Try
        '
        Try
            ' Setting SelectedIndex raises LST_SelectedIndexChanged, which loads surface nS into
            ' the controls; an out-of-range nS throws, is ignored, and leaves nothing selected.
            LST.SelectedIndex = nS
        Catch ex As Exception
        End Try
        '
        Me.ShowDialog()

    End Sub
    ''' <summary>
    ''' Fills the combo column of the fixed-node grid with node names, so combo position equals
    ''' NODES index. When NODES is Nothing, GetUpperBound throws and the grid and its Z controls are
    ''' disabled. Update_SUR checks DGR.Enabled and then skips fixed-node loading.
    ''' </summary>
    Private Sub Update_FixNodeLists(ByRef NN() As NODE)
        Dim nUpper As Integer
        Dim i As Integer
        '
        i = 0

        Try
            nUpper = NN.GetUpperBound(0)
            Col_N1.Items.Clear()
            For i = 0 To nUpper
                Col_N1.Items.Add(NN(i).Name)
            Next
            i = i
        Catch ex As Exception
            DGR.Enabled = False
            CHK_ForceZfix.Enabled = False
            TXT_Zfix.Enabled = False
        End Try
        '
    End Sub
    '
    Private Sub Update_WallPerimeterCBX(ByRef WP() As WallPerimeter)
        ' Items are written as "index: name", for example "0: North", so the combo position equals
        ' the WallPerimeters index stored in WP_Index.
        Dim N As Integer
        Dim i As Integer
        Try
            N = WP.GetUpperBound(0)
            For i = 0 To N
                CBX_WP_Index.Items.Add(CStr(i) + ": " + WP(i).Name)
            Next
        Catch ex As Exception
            CBX_WP_Index.Enabled = False
        End Try
    End Sub
    '
    Private Sub Update_VArNodeLists(ByRef NN() As NODE_VAR)
        ' Same pattern for variable nodes; disabling DGR2 here makes DGR2_Validated and Update_SUR
        ' skip the variable-node list.
        Dim nUpper As Integer
        Dim i As Integer
        '
        Try
            nUpper = NN.GetUpperBound(0)
            COL_Nvar.Items.Clear()
            For i = 0 To nUpper
                COL_Nvar.Items.Add(NN(i).Name)
            Next
        Catch ex As Exception
            DGR2.Enabled = False
            TXT_Zvar.Enabled = False
            CHK_Zvar.Enabled = False
        End Try
        '
    End Sub
    '
    Private Sub Update_PERlist(ByVal P() As Perimeter3D)
        ' Combo position equals the Perimeters3D index stored as iPER; when there are no
        ' perimeters, Get_SUR sees the checkbox disabled and forces UsePerimeter off.
        Dim S As String
        Dim n As Integer
        Dim i As Integer
        Dim X1 As Double
        Dim Y1 As Double
        Dim ii As Integer
        Dim na As String
        '
        Dim xx As Integer
        '
        Try
            n = P.GetUpperBound(0)
            '
            For xx = 0 To n
                S = P(xx).Name
                CBX_Perimeter.Items.Add(S)
                '
            Next
            '
        Catch ex As Exception
            CBX_Perimeter.Enabled = False
            CHK_UsePerimeter.Enabled = False
        End Try
    End Sub
    '
    Private Sub Get_SUR(ByRef S As Surface3D)
        ' Reads every control into S in one pass, rather than field by field as the event handlers
        ' below do.
        S.Name = TXT_Name.Text
        S.ForceZ = CHK_Zall.Checked
        S.ForceZfix = CHK_ForceZfix.Checked
        S.ForceZper = CHK_Zper.Checked
        S.ForceZvar = CHK_Zvar.Checked
        S.UserZ = CHK_UserZ.Checked
        '
        If CHK_UsePerimeter.Enabled Then
            S.UsePerimeter = CHK_UsePerimeter.Checked
            ' A combo with no selection gives -1, which is stored as 0.
            S.iPER = CBX_Perimeter.SelectedIndex
            If S.iPER < 0 Then S.iPER = 0
            '
        Else
            S.iPER = 0
            S.UsePerimeter = False
        End If
        '
        S.IsExcavation = CHK_IsExc.Checked
        S.IsNatural = CHK_IsNatural.Checked
        S.MyColor = BTNColor.BackColor
        ' CDbl throws on text that is not numeric; TXT_Zvalidating normally keeps focus on the box
        ' until the text parses.
        S.Z = CDbl(TXT_Z.Text)
        '
        Dim N1 As Integer
        N1 = CBX_WP_Index.SelectedIndex
        If N1 < 0 Then N1 = 0
        ' Clamps to the last wall perimeter; for example, a selection of 5 with three perimeters
        ' (bounds 0 to 2) becomes 2.
        If N1 > WallPerimeters.GetUpperBound(0) Then N1 = WallPerimeters.GetUpperBound(0)
        S.WP_Index = N1
        S.UseWallOffset = CHK_UseWallOffset.Checked
    End Sub
    '
    Private Sub Update_SUR(ByRef S As Surface3D)
        ' Pushes S into the controls. Setting each Checked value fires its CheckedChanged handler,
        ' which enables the matching text box and writes the same value back into S3D at the
        ' selected index.
        Dim i, nn As Integer
        Dim CD As String
        Dim [iN] As Integer
        '
        TXT_Name.Text = S.Name
        BTNColor.BackColor = S.MyColor
        CHK_IsExc.Checked = S.IsExcavation
        CHK_IsNatural.Checked = S.IsNatural
        TXT_Z.Text = CStr(S.Z)
        TXT_Zfix.Text = CStr(S.Zfix)
        TXT_Zper.Text = CStr(S.Zper)
        TXT_Zvar.Text = CStr(S.Zvar)
        CHK_UserZ.Checked = S.UserZ
        '
        If CBX_Perimeter.Enabled Then
            CHK_UsePerimeter.Checked = S.UsePerimeter
            CHK_Zper.Checked = S.ForceZper
            '
            Try

                ' An iPER beyond the combo's items throws and is ignored, so the previous combo
                ' selection stays.
                CBX_Perimeter.SelectedIndex = S.iPER
            Catch ex As Exception
            End Try
        End If
        '
        CHK_Zall.Checked = S.ForceZ
        '
        If DGR.Enabled Then
            DGR.Rows.Clear()
            CHK_ForceZfix.Checked = S.ForceZfix
            '
            Try
                '  INDEXES
                nn = S.NFIX.GetUpperBound(0)
                For i = 0 To nn
                    ' NFIX holds NODES indexes, so row i shows the name of node NFIX(i); a Nothing
                    ' NFIX throws at GetUpperBound and leaves the grid empty.
                    CD = NODES(S.NFIX(i)).Name
                    DGR.Rows.Add()
                    DGR.Item(0, i).Value = CD
                Next
            Catch ex As Exception

            End Try
        End If
        '
        If DGR2.Enabled Then
            DGR2.Rows.Clear()
            CHK_Zvar.Checked = S.ForceZvar
            '
            Try
                '  INDEXES
                nn = S.NVAR.GetUpperBound(0)
                For i = 0 To nn
                    ' Same as the fixed-node grid, but NVAR indexes into NODES_VAR.
                    CD = NODES_VAR(S.NVAR(i)).Name
                    DGR2.Rows.Add()
                    DGR2.Item(0, i).Value = CD
                Next
            Catch ex As Exception
            End Try
        End If
        '
        If DGR_ACT.Enabled Then
            DGR_ACT.Rows.Clear()
            '
            CHK_Zvar.Checked = S.ForceZvar
            '
            Try
                '  INDEXES
                nn = S.IsActive.GetUpperBound(0)
                For i = 0 To nn
                    DGR_ACT.Rows.Add()
                    ' The row header shows the stage index, and column 0 holds 1 for an active
                    ' stage and 0 for an inactive one.
                    DGR_ACT.Rows(i).HeaderCell.Value = (i).ToString
                    If (S.IsActive(i) = True) Then
                        DGR_ACT.Item(0, i).Value = 1
                    Else
                        DGR_ACT.Item(0, i).Value = 0
                    End If
                Next
                '
            Catch ex As Exception
            End Try
            '
            Try
                'Zuser
                nn = S.Zuser.GetUpperBound(0)
                For i = 0 To nn
                    ' Zuser goes into column 1 of the rows built from IsActive; if Zuser is
                    ' longer, the first extra index throws and ends the loop.
                    DGR_ACT.Item(1, i).Value = S.Zuser(i)
                Next
            Catch ex As Exception
            End Try
        End If
        '
        Dim NW As Integer
        NW = S.WP_Index
        ' Clamps the stored index into range; for example, WP_Index 4 with two wall perimeters
        ' selects 1.
        If NW < 0 Then NW = 0
        If WallPerimeters IsNot Nothing Then
            If NW > WallPerimeters.GetUpperBound(0) Then NW = WallPerimeters.GetUpperBound(0)
            CBX_WP_Index.SelectedIndex = NW
        End If
        CHK_UseWallOffset.Checked = S.UseWallOffset

    End Sub
    '
    Private Sub update_TBlist(ByRef S() As Perimeter3D)
        ' Appends each perimeter name to LST and enables GRB_1; when the array is Nothing, it
        ' disables GRB_1 instead.
        Dim n, i As Integer
        Try
            n = S.GetUpperBound(0)
            For i = 0 To n
                LST.Items.Add(S(i).Name)
                '
            Next
            '
            GRB_1.Enabled = True
        Catch ex As Exception
            GRB_1.Enabled = False
        End Try
    End Sub
    ''' <summary>
    ''' Appends a new surface at index LST.Items.Count; for example, with three surfaces it creates
    ''' S3D(3) named "3D-Surface 3".
    ''' </summary>
    Private Sub BTNNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTN_New1.Click
        Dim i, nn As Integer
        Try
            nn = LST.Items.Count - 1
        Catch ex As Exception
        End Try
        ' With an empty list, Count - 1 is -1, so nn becomes 0 and S3D is created with one entry.
        If nn < 0 Then nn = -1
        nn += 1
        ReDim Preserve S3D(nn)
        S3D(nn).Name = "3D-Surface " + CStr(nn)
        S3D(nn).MyColor = Color.BurlyWood
        S3D(nn).UsePerimeter = False
        S3D(nn).UseWallOffset = True
        S3D(nn).WP_Index = 0
        '
        ReDim Preserve iSurOriginal(nn)
        ' -1 marks a surface that has no counterpart among the originals passed to
        ' Examine3D_Items.
        iSurOriginal(nn) = -1

        '
        Try
            ' The perimeter option defaults on when at least one perimeter exists; a Nothing
            ' Perimeters3D throws and leaves it off.
            If Perimeters3D.GetUpperBound(0) >= 0 Then S3D(nn).UsePerimeter = True
        Catch ex As Exception
        End Try
        Try
            'Declare ACTIVE as true
            ReDim S3D(nn).IsActive(NstagesMAX)
            ' Gives one entry per stage (0 to NstagesMAX), all active. Each Zuser starts at the Y
            ' of the first SurfaceR point of that stage in design section 0. A failure leaves the
            ' remaining entries at their defaults.
            ReDim S3D(nn).Zuser(NstagesMAX)
            For i = 0 To NstagesMAX
                S3D(nn).IsActive(i) = True
                S3D(nn).Zuser(i) = DesignSections(0).Stages(i).SurfaceR(0).Y
            Next
        Catch ex As Exception
        End Try
        '
        If nn >= 0 Then
            LST.Enabled = True
            GRB_1.Enabled = True
            ' GRB_Act is turned back on by the selection change at the end of this handler.
            GRB_Act.Enabled = False
            BTNDelete.Enabled = True
        End If
        Try
            LST.Items.Add(S3D(nn).Name)
            ' Selecting the new entry raises LST_SelectedIndexChanged, which loads it into the
            ' controls.
            LST.SelectedIndex = nn
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Removes the selected surface from S3D, LST and iSurOriginal together, so the three stay
    ''' aligned; nt is the last index and nP the selected one.
    ''' </summary>
    Private Sub BTNdelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNDelete.Click
        Dim i, nn As Integer
        Dim nt As Integer
        Dim nP As Integer
        Dim p As Integer
        '
        Try
            nt = LST.Items.Count - 1
        Catch ex As Exception
            nt = -1
        End Try
        If nt >= 0 Then
            nP = LST.SelectedIndex
            If nP >= 0 Then
                ' Removing the only surface empties everything and disables editing.
                If nt = 0 Then
                    S3D = Nothing
                    LST.Items.Clear()
                    GRB_1.Enabled = False
                    BTNDelete.Enabled = False
                    GRB_Act.Enabled = False
                    '
                    iSurOriginal = Nothing
                Else
                    ' Removing the last entry only needs the array truncated.
                    If nP = nt Then
                        ReDim Preserve S3D(nt - 1)
                        LST.Items.RemoveAt(nP)
                        '
                        Array_RemoveItem(iSurOriginal, nP)
                        '
                    Else
                        ' Shifts later surfaces down one place before truncating; for example,
                        ' with four surfaces, deleting 1 copies 2 to 1 and 3 to 2, then keeps
                        ' indexes 0 to 2.
                        For i = nP To nt - 1
                            Copy_Surface3D(S3D(i + 1), S3D(i))
                        Next
                        ReDim Preserve S3D(nt - 1)
                        LST.Items.RemoveAt(nP)
                        '
                        Array_RemoveItem(iSurOriginal, nP)
                    End If
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' The dialog result is not checked; cancelling leaves f.Color at the value taken from the
    ''' button, so the color does not change.
    ''' </summary>
    Private Sub BTNColor_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNColor.Click
        Dim f As New ColorDialog()
        Dim nS As Integer
        nS = LST.SelectedIndex
        f.AnyColor = True
        f.FullOpen = True
        f.AllowFullOpen = True
        f.ShowHelp = True
        f.Color = BTNColor.BackColor
        f.ShowDialog()
        BTNColor.BackColor = f.Color
        ' Without a selection, only the button color changes.
        If nS >= 0 Then S3D(nS).MyColor = BTNColor.BackColor

    End Sub
    ''' <summary>
    ''' Commits the working set: Surfaces3D is rebuilt from S3D, then the item data is passed to
    ''' Examine3D_Items.
    ''' </summary>
    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        Dim nn As Integer
        Dim i As Integer
        Dim ii As Integer
        Dim n As Integer
        '
        ' Copy TEMPORARY SURFACE 3D ARRAY TO real SURFACE3D array
        Try
            nn = S3D.GetUpperBound(0)
        Catch ex As Exception
            nn = -1
        End Try
        ' The global array is replaced as a whole; an empty working set sets Surfaces3D to
        ' Nothing.
        If nn >= 0 Then
            Try
                ReDim Surfaces3D(nn)
                For i = 0 To nn
                    Copy_Surface3D(S3D(i), Surfaces3D(i))
                Next
            Catch ex As Exception
            End Try

        Else
            Try
                Surfaces3D = Nothing
            Catch ex As Exception
            End Try
        End If
        '
        Try
            ' Receives the index arrays recorded when the dialog opened, plus the iSurOriginal
            ' kept aligned with the edits. Its errors are swallowed, and the dialog still closes
            ' with OK.
            Examine3D_Items(NODES, _
                                       NODES_VAR, _
                                       iOriginal, _
                                       iOriginalV, _
                                       iPerOriginal, _
                                       iWallPerOriginal, _
                                       iSurOriginal, _
                                       iWalesOriginal, _
                                       Perimeters3D, _
                                       Surfaces3D, _
                                       Struts3D, _
                                       WallPerimeters, _
                                       WaleSegments)
        Catch ex As Exception

        End Try
        '
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        ' Hide rather than Close ends the ShowDialog call in the constructor.
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Only S3D was edited, so cancelling leaves Surfaces3D and the index data unchanged.
    ''' </summary>
    Private Sub BTNCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Enables the matching Z box and mirrors the flag into the selected surface; the Try covers a
    ''' Nothing S3D.
    ''' </summary>
    Private Sub CHK_Zper_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHK_Zper.CheckedChanged
        If CHK_Zper.Checked Then
            TXT_Zper.Enabled = True
        Else
            TXT_Zper.Enabled = False
        End If
        '
        Try
            Dim i As Integer
            i = LST.SelectedIndex
            If i >= 0 Then S3D(i).ForceZper = CHK_Zper.Checked
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Same pattern for the overall Z and its text box.
    ''' </summary>
    Private Sub CHK_Zall_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHK_Zall.CheckedChanged
        If CHK_Zall.Checked Then
            TXT_Z.Enabled = True
        Else
            TXT_Z.Enabled = False
        End If
        '
        Try
            Dim i As Integer
            i = LST.SelectedIndex
            If i >= 0 Then S3D(i).ForceZ = CHK_Zall.Checked
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Same pattern for the fixed-node Z.
    ''' </summary>
    Private Sub CHK_ForceZfix_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHK_ForceZfix.CheckedChanged
        If CHK_ForceZfix.Checked Then
            TXT_Zfix.Enabled = True
        Else
            TXT_Zfix.Enabled = False
        End If
        '
        Try
            Dim i As Integer
            i = LST.SelectedIndex
            If i >= 0 Then S3D(i).ForceZfix = CHK_ForceZfix.Checked
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Same pattern for the variable-node Z.
    ''' </summary>
    Private Sub CHK_Zvar_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHK_Zvar.CheckedChanged
        If CHK_Zvar.Checked Then
            TXT_Zvar.Enabled = True
        Else
            TXT_Zvar.Enabled = False
        End If
        '
        Try
            Dim i As Integer
            i = LST.SelectedIndex
            If i >= 0 Then S3D(i).ForceZvar = CHK_Zvar.Checked
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Mirrors the natural flag into the selected surface.
    ''' </summary>
    Private Sub CHK_IsNatural_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHK_IsNatural.CheckedChanged
        Try
            Dim i As Integer
            i = LST.SelectedIndex
            If i >= 0 Then S3D(i).IsNatural = CHK_IsNatural.Checked
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Mirrors the excavation flag; CHK_IsExc_Validated may later reset it.
    ''' </summary>
    Private Sub CHK_IsExc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHK_IsExc.CheckedChanged
        Try
            Dim i As Integer
            i = LST.SelectedIndex
            If i >= 0 Then S3D(i).IsExcavation = CHK_IsExc.Checked
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Mirrors the perimeter flag into the selected surface.
    ''' </summary>
    Private Sub CHK_UsePerimeter_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHK_UsePerimeter.CheckedChanged
        Try
            Dim i As Integer
            i = LST.SelectedIndex
            If i >= 0 Then S3D(i).UsePerimeter = CHK_UsePerimeter.Checked
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Grows NFIX to the new row's index and seeds the row with the first node's name. With no
    ''' selection, i is -1, so the ReDim throws and is ignored.
    ''' </summary>
    Private Sub DGR_AddRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles DGR.UserAddedRow
        Dim i As Integer
        i = LST.SelectedIndex
        Dim ii As Integer

        Try
            ii = e.Row.Index
            ReDim Preserve S3D(i).NFIX(ii)

            Try
                Me.DGR.Item(0, ii).Value = NODES(0).Name
            Catch ex As Exception
            End Try
            '
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Stores the name in the selected surface and refreshes its list text, so LST keeps matching
    ''' S3D.
    ''' </summary>
    Private Sub TXT_NameVAL(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Name.Validated
        Dim i As Integer
        ErrorProvider1.SetError(sender, "")
        Try
            i = LST.SelectedIndex

            Dim CNAME As String
            If TXT_Name.Text <> "" Then
                CNAME = TXT_Name.Text
                S3D(i).Name = CNAME
            Else
                ' An empty name is stored as a single space so the list entry stays visible.
                S3D(i).Name = " "
            End If
            LST.Items(i) = S3D(i).Name

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds NFIX from the grid each time the grid loses focus, converting node names back into
    ''' NODES indexes.
    ''' </summary>
    Private Sub DGR_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGR.Validated
        Dim i As Integer
        Dim nE As Integer
        Dim nSel As Integer
        Dim CNODE As String
        Dim nN As Integer
        Dim ii As Integer

        Try
            nSel = LST.SelectedIndex
            ' Count minus 2 excludes the new-row placeholder; for example, three data rows plus
            ' the placeholder give Count 4, so nE is 2.
            nE = DGR.Rows.Count - 2
            '
            If nE >= 0 Then
                ReDim S3D(nSel).NFIX(nE)
                For i = 0 To nE
                    'cnode
                    CNODE = (DGR.Item(0, i).Value)
                    '
                    'find node
                    nN = 0
                    ' A linear search by name in which the first match wins; a name that is not
                    ' found maps to index 0.
                    For ii = 0 To NODES.GetUpperBound(0)
                        If CNODE = NODES(ii).Name Then
                            nN = ii
                            Exit For
                        End If
                    Next
                    S3D(nSel).NFIX(i) = nN
                Next
            Else
            End If
        Catch ex As Exception
            Try
                ' Any failure, such as no selection, clears NFIX rather than leaving it partly
                ' rebuilt.
                S3D(nSel).NFIX = Nothing
            Catch ex1 As Exception
            End Try
        End Try

    End Sub
    '
    Private Sub DGR2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGR2.Validated
        Dim i As Integer
        Dim nE As Integer
        Dim nSel As Integer
        Dim CNODE As String
        Dim nN As Integer
        Dim ii As Integer

        If Not DGR2.Enabled Then Exit Sub
        '
        Try
            nSel = LST.SelectedIndex
            ' Same rebuild as DGR_Validated, for NVAR against NODES_VAR.
            nE = DGR2.Rows.Count - 2
            '
            If nE >= 0 Then
                ReDim S3D(nSel).NVAR(nE)
                For i = 0 To nE
                    'cnode
                    CNODE = (DGR2.Item(0, i).Value)
                    '
                    'find node
                    nN = 0
                    For ii = 0 To NODES_VAR.GetUpperBound(0)
                        If CNODE = NODES_VAR(ii).Name Then
                            nN = ii
                            Exit For
                        End If
                    Next

                    S3D(nSel).NVAR(i) = nN
                Next
            Else
            End If
        Catch ex As Exception
            Try
                ' Any failure clears NVAR.
                S3D(nSel).NVAR = Nothing
            Catch ex1 As Exception
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds IsActive and Zuser from the stage grid; both arrays are reset first, so every value
    ''' comes from the current rows.
    ''' </summary>
    Private Sub DGR_ACT_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGR_ACT.Validated
        Dim i As Integer
        Dim nE As Integer
        Dim nSel As Integer
        Dim nx As Integer
        '
        If Not DGR_ACT.Enabled Then Exit Sub
        '
        Try
            nSel = LST.SelectedIndex
            nE = DGR_ACT.Rows.Count - 2
            '
            If nE >= 0 Then
                ReDim S3D(nSel).IsActive(nE)
                ReDim S3D(nSel).Zuser(nE)
                '
                For i = 0 To nE
                    'cnode
                    nx = CInt(DGR_ACT.Item(0, i).Value)
                    ' Row headers are renumbered so they match stage indexes after rows are added.
                    DGR_ACT.Rows(i).HeaderCell.Value = (i).ToString
                    ' A cell other than 0 or 1 leaves IsActive(i) at False, the value ReDim gave
                    ' it.
                    If nx = 0 Then
                        S3D(nSel).IsActive(i) = False
                    ElseIf nx = 1 Then
                        S3D(nSel).IsActive(i) = True
                    End If
                    'Zuser
                    '
                    Dim cz As Double
                    ' The cell converts implicitly to Double; an empty or non-numeric cell throws
                    ' and abandons the remaining rows.
                    cz = DGR_ACT.Item(1, i).Value
                    S3D(nSel).Zuser(i) = cz
                Next
            Else
                ' With no data rows, IsActive gets one False entry and Zuser is left as it was.
                ReDim S3D(nSel).IsActive(0)
            End If
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Runs only after TXT_Zvalidating has let focus leave, so the text normally parses.
    ''' </summary>
    Private Sub TXT_Z_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Z.Validated
        Try
            Dim i As Integer
            i = LST.SelectedIndex
            If i >= 0 Then S3D(i).Z = CDbl(TXT_Z.Text)
        Catch ex As Exception
        End Try

    End Sub
    Private Sub TXT_Zper_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TXT_Zper.Validated
        Try
            Dim i As Integer
            i = LST.SelectedIndex
            If i >= 0 Then S3D(i).Zper = CDbl(TXT_Zper.Text)
        Catch ex As Exception
        End Try

    End Sub
    '
    Private Sub TXT_Zfix_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TXT_Zfix.Validated
        Try
            Dim i As Integer
            i = LST.SelectedIndex
            If i >= 0 Then S3D(i).Zfix = CDbl(TXT_Zfix.Text)
        Catch ex As Exception
        End Try

    End Sub
    '
    Private Sub TXT_Zvar_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TXT_Zvar.Validated
        Try
            Dim i As Integer
            i = LST.SelectedIndex
            If i >= 0 Then S3D(i).Zvar = CDbl(TXT_Zvar.Text)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Shared numeric check for the four Z boxes. Setting e.Cancel keeps focus in the box and shows
    ''' the message until CDbl accepts the text: "1.5" passes and "abc" fails.
    ''' </summary>
    Private Sub TXT_Zvalidating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _
            TXT_Z.Validating, _
            TXT_Zfix.Validating, _
            TXT_Zper.Validating, _
            TXT_Zvar.Validating
        Dim S As String
        Dim Message As String = "Enter numeric value"
        Try
            S = sender.text
            Dim i As Double
            i = CDbl(S)
            e.Cancel = False
            ErrorProvider1.SetError(sender, "")
        Catch ex As Exception
            ErrorProvider1.SetError(sender, Message)
            e.Cancel = True
        End Try

    End Sub

    ''' <summary>
    ''' Writes the same value as CHK_UserZ_CheckedChanged, on validation as well as on change.
    ''' </summary>
    Private Sub CBX_UserZ_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHK_UserZ.Validated
        '
        Try
            Dim i As Integer
            i = LST.SelectedIndex
            If i >= 0 Then S3D(i).UserZ = CHK_UserZ.Checked
        Catch ex As Exception
        End Try
        '
    End Sub
    '
    Private Sub CHK_IsExc_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHK_IsExc.Validated
        ' Rejects an excavation flag on a surface without a perimeter by unchecking it, clearing
        ' the stored flag and moving focus to the perimeter combo.
        Try
            Dim i As Integer
            i = LST.SelectedIndex
            If (Not S3D(i).UsePerimeter) And (CHK_IsExc.Checked) Then
                Dim Mstring As String
                Mstring = "An excavation surface needs to have a perimeter included." + Chr(13) + Chr(10)
                Mstring = Mstring + "Please include a perimeter first."
                MsgBox(Mstring, MsgBoxStyle.OkOnly, "DEEP: Warning")
                S3D(i).IsExcavation = False
                CHK_IsExc.Checked = False
                CBX_Perimeter.Focus()
            End If
            '
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Loads the selected surface into the controls and sets which options may be edited for it.
    ''' </summary>
    Private Sub LST_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LST.SelectedIndexChanged
        Dim i As Integer
        '
        Try
            i = LST.SelectedIndex
            If i >= 0 Then
                GRB_Act.Enabled = True
                GRB_1.Enabled = True
                Update_SUR(S3D(i))
            End If
            If i = 0 Then
                ' For the first surface, delete and the perimeter, excavation and natural
                ' checkboxes are disabled, so these cannot be changed from the form while it is
                ' selected.
                BTNDelete.Enabled = False
                CHK_UsePerimeter.Enabled = False
                CHK_IsExc.Enabled = False
                CHK_IsNatural.Enabled = False
            ElseIf i > 0 Then
                BTNDelete.Enabled = True
                CHK_UsePerimeter.Enabled = True
                CHK_IsExc.Enabled = True
                CHK_IsNatural.Enabled = True
            End If
        Catch ex As Exception
        End Try
        '
    End Sub
    ''' <summary>
    ''' Stores the perimeter index in the selected surface, with no selection (-1) stored as 0.
    ''' </summary>
    Private Sub CBX_Perimeter_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBX_Perimeter.SelectedIndexChanged
        Dim i As Integer
        '
        Try
            i = LST.SelectedIndex
            If i >= 0 Then
                Dim per As Integer
                per = CBX_Perimeter.SelectedIndex
                If per < 0 Then per = 0
                S3D(i).iPER = per
            End If
        Catch ex As Exception
            ' Falls back to perimeter 0 when the combo index cannot be stored.
            S3D(i).iPER = 0
        End Try
    End Sub

    Private Sub CHK_UserZ_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHK_UserZ.CheckedChanged
        Dim i As Integer
        Try
            i = LST.SelectedIndex
            If i >= 0 Then S3D(i).UserZ = CHK_UserZ.Checked
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The wall-perimeter combo can be used only while the offset option is checked.
    ''' </summary>
    Private Sub CHK_UseWallOffset_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHK_UseWallOffset.CheckedChanged
        '
        If CHK_UseWallOffset.Checked Then
            CBX_WP_Index.Enabled = True
        Else
            CBX_WP_Index.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Stores the chosen wall-perimeter index. Unlike Get_SUR, an index past the end resets to 0;
    ''' for example, J = 5 with bounds 0 to 2 gives 0.
    ''' </summary>
    Private Sub CBX_PEROnly_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBX_WP_Index.Validated
        Try
            Dim i As Integer
            Dim J As Integer
            Dim N As Integer
            i = LST.SelectedIndex
            J = CBX_WP_Index.SelectedIndex
            If J < 0 Then J = 0
            N = WallPerimeters.GetUpperBound(0)
            If J > N Then J = 0
            S3D(i).WP_Index = J
        Catch ex As Exception
        End Try
    End Sub
    '
    Private Sub CBX_UseWallOffset_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHK_UseWallOffset.Validated
        ' Writes the offset flag and the current combo index together; -1 becomes 0, and there is
        ' no upper bound check here.
        Try
            Dim i As Integer
            Dim J As Integer
            Dim N As Integer
            i = LST.SelectedIndex
            '
            S3D(i).UseWallOffset = CHK_UseWallOffset.Checked
            J = CBX_WP_Index.SelectedIndex
            If J < 0 Then J = 0
            '
            S3D(i).WP_Index = J
        Catch ex As Exception
        End Try
    End Sub
    '
#End Region
#Region "LOCALIZATION"
    '//////////////////////////////////////////////////////////////
    '//////////////////////////////////////////////////////////////
    Private Sub InitFormLocale()
        ' Delegates to the shared localization routine for this form.
        MOD_Localization.InitFormLocale(Me)
    End Sub
#End Region


End Class
