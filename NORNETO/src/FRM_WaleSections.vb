''' <summary>
''' Editor of the wale sections (MOD_Wales.WaleSections, shared by all design sections): steel beam
''' or concrete section, number of beams, angle options and materials. The session runs inside the
''' constructor on a copy of the array; the copy replaces WaleSections only after OK, and wale beams
''' and 3-D wale segments that point past the new last section are clamped to it.
''' </summary>
Public Class FRM_WaleSections
    ''' <summary>
    ''' Working copy. WaleSection is a structure, so the copy is independent of the globals.
    ''' </summary>
    Dim MyWS1() As MOD_Wales.WaleSection
    Public GetValues As Boolean = False
    Dim CurW As Integer = -1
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
    ''' nW is the wale section selected when the dialog opens (clamped to the last one).
    ''' </summary>
    Public Sub New(ByRef nW As Integer)
        GetValues = False
        InitializeComponent()
        InitFormLocale()
        UpdateMyUnits(GeneralInfo)
        ' Type 0 steel, 1 concrete, 2 composite, as the section's type field.
        CBX_Type.Items.Add("Steel")
        CBX_Type.Items.Add("Concrete")
        CBX_Type.Items.Add("Composite")
        Try : MOD_Materials.UpdateMaterialList(CBX_SteelMat, Steel) : Catch ex As Exception : End Try
        Try : MOD_Materials.UpdateMaterialList(CBX_ConcMat, Concrete) : Catch ex As Exception : End Try
        Try : MOD_Materials.UpdateMaterialList(CBX_RebarMat, RebarSteel) : Catch ex As Exception : End Try

        Dim i, j, k, n As Integer
        Try
            n = WaleSections.GetUpperBound(0)
        Catch ex As Exception
            n = -1
        End Try
        If n >= 0 Then
            ReDim MyWS1(n)
            For i = 0 To n
                MyWS1(i) = WaleSections(i)
                LST_Wales.Items.Add(MyWS1(i).Name)
            Next
            LST_Wales.SelectedIndex = Math.Min(Math.Max(nW, 0), n)
        End If

        Me.ShowDialog()

        If GetValues And MyWS1 IsNot Nothing Then
            n = MyWS1.GetUpperBound(0)
            ReDim WaleSections(n)
            For i = 0 To n
                WaleSections(i) = MyWS1(i)
            Next
            ' Wale beams (Index) and 3-D wale segments (WS_Index) refer to a wale section.
            For j = 0 To DesignSections.GetUpperBound(0)
                Try
                    For k = 0 To DesignSections(j).WaleBeams.GetUpperBound(0)
                        DesignSections(j).WaleBeams(k).Index = Math.Min(DesignSections(j).WaleBeams(k).Index, n)
                    Next
                Catch ex As Exception
                End Try
            Next
            Try
                For k = 0 To WaleSegments.GetUpperBound(0)
                    WaleSegments(k).WS_Index = Math.Min(WaleSegments(k).WS_Index, n)
                Next
            Catch ex As Exception
            End Try
            MOD_DesignSections.UpdateBitmapsNow(DesignSections, True, 0)
            MOD_DesignSections.ResetALLDesignSections(DesignSections)
        End If
        MyBase.Dispose()
    End Sub

    Private Sub UpdateMyUnits(ByRef MyI As MODprojectInfo.ProjectInformation)
        LAB_U_D.Text = MyI.UnitD
        LAB_U_Bf.Text = MyI.UnitD
        LAB_U_Cclear.Text = MyI.UnitD
        LAB_U_FySteel.Text = MyI.UnitFy
        LAB_U_Fc.Text = MyI.UnitFy
        LAB_U_FyRebar.Text = MyI.UnitFy
    End Sub

    ''' <summary>
    ''' Lists the steel sections of the design section's size standard; channel wales list only
    ''' channels.
    ''' </summary>
    Private Sub UpdateSectionList(ByVal OnlyChannels As Boolean)
        Try
            CBX_Section.Items.Clear()
            MOD_SteelBeams.UpdateBeamListFromDataBase(CBX_Section, DesignSections(nDesignSection).SizeStandard, ReadMetricSteelMemberDatabase, OnlyChannels, Not OnlyChannels)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub UpdateWaleForm(ByRef W As MOD_Wales.WaleSection)
        Loading = True
        TXT_Name.Text = W.Name
        Try : CBX_Type.SelectedIndex = Math.Min(Math.Max(W.Type, 0), 2) : Catch ex As Exception : End Try
        CHK_IsChannel.Checked = W.IsChannel
        UpdateSectionList(W.IsChannel)
        CBX_Section.SelectedIndex = CBX_Section.Items.IndexOf(W.BM.DES)
        CHK_UseMultipleBeams.Checked = W.UseMultipleBeams
        TXT_nBeams.Text = W.nBeams
        TXT_nBeams.Enabled = W.UseMultipleBeams
        TXT_D.Text = W.SL.D
        TXT_Bf.Text = W.SL.Bf
        TXT_Cclear.Text = W.Cclear
        TXT_Beta.Text = W.Beta
        CHK_Auto_Angle.Checked = W.Auto_Angle
        TXT_Beta.Enabled = Not W.Auto_Angle
        CHK_Auto_Internal.Checked = W.Auto_Internal
        CHK_InclineWithTiebacks.Checked = W.InclineWithTiebacks
        CHK_IsCapBeam.Checked = W.IsCapBeam
        Try : CBX_SteelMat.SelectedIndex = W.SteelMatIndex : Catch ex As Exception : CBX_SteelMat.SelectedIndex = -1 : End Try
        Try : CBX_ConcMat.SelectedIndex = W.ConcMatIndex : Catch ex As Exception : CBX_ConcMat.SelectedIndex = -1 : End Try
        Try : CBX_RebarMat.SelectedIndex = W.RebarMatIndex : Catch ex As Exception : CBX_RebarMat.SelectedIndex = -1 : End Try
        TXT_FySteel.Text = W.FySteel
        TXT_Fc.Text = W.Fc
        TXT_FyRebar.Text = W.FyRebar
        ShowTypeBoxes(W.Type)
        Loading = False
    End Sub

    ''' <summary>
    ''' A steel wale uses the beam section, a concrete wale the slab dimensions; a composite wale
    ''' uses both.
    ''' </summary>
    Private Sub ShowTypeBoxes(ByVal MyType As Integer)
        Dim IsSteel As Boolean = (MyType <> 1)
        Dim IsConc As Boolean = (MyType <> 0)
        CBX_Section.Enabled = IsSteel
        CHK_IsChannel.Enabled = IsSteel
        CBX_SteelMat.Enabled = IsSteel
        TXT_FySteel.Enabled = IsSteel
        TXT_D.Enabled = IsConc
        TXT_Bf.Enabled = IsConc
        TXT_Cclear.Enabled = IsConc
        CBX_ConcMat.Enabled = IsConc
        TXT_Fc.Enabled = IsConc
        CBX_RebarMat.Enabled = IsConc
        TXT_FyRebar.Enabled = IsConc
    End Sub

    Private Sub LST_Wales_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LST_Wales.SelectedIndexChanged
        Dim k As Integer = LST_Wales.SelectedIndex
        If k < 0 Then Exit Sub
        CurW = k
        UpdateWaleForm(MyWS1(k))
    End Sub

    Private Sub TXT_Name_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Name.TextChanged
        If Loading Or CurW < 0 Then Exit Sub
        MyWS1(CurW).Name = TXT_Name.Text
        LST_Wales.Items(CurW) = TXT_Name.Text
    End Sub

    Private Sub CBX_Type_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBX_Type.SelectedIndexChanged
        If CBX_Type.SelectedIndex < 0 Then Exit Sub
        ShowTypeBoxes(CBX_Type.SelectedIndex)
        If Loading Or CurW < 0 Then Exit Sub
        MyWS1(CurW).Type = CBX_Type.SelectedIndex
    End Sub

    Private Sub CHK_IsChannel_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_IsChannel.CheckedChanged
        If Loading Or CurW < 0 Then Exit Sub
        MyWS1(CurW).IsChannel = CHK_IsChannel.Checked
        MyWS1(CurW).BM.IsChannel = CHK_IsChannel.Checked
        UpdateSectionList(CHK_IsChannel.Checked)
        CBX_Section.SelectedIndex = CBX_Section.Items.IndexOf(MyWS1(CurW).BM.DES)
    End Sub

    ''' <summary>
    ''' The chosen designation is read from the steel database into the wale's beam, keeping the
    ''' wale's channel flag.
    ''' </summary>
    Private Sub CBX_Section_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBX_Section.SelectionChangeCommitted
        If CurW < 0 Or CBX_Section.SelectedIndex < 0 Then Exit Sub
        Dim MyBeam As MOD_SteelBeams.SteelBeam
        Dim Selection As String = CBX_Section.SelectedItem
        Try
            If MOD_SteelBeams.GetSteelBeamFromDataBaseNew(Selection, MyBeam, ReadMetricSteelMemberDatabase, GeneralInfo.UnitSystem, True) Then
                MyBeam.DES = Selection
                MyBeam.Name = Selection
                MyBeam.Section = Selection
                MyBeam.IsChannel = MyWS1(CurW).IsChannel
                MyWS1(CurW).BM = MyBeam
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CHK_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_UseMultipleBeams.CheckedChanged, CHK_Auto_Angle.CheckedChanged, CHK_Auto_Internal.CheckedChanged, CHK_InclineWithTiebacks.CheckedChanged, CHK_IsCapBeam.CheckedChanged
        TXT_nBeams.Enabled = CHK_UseMultipleBeams.Checked
        TXT_Beta.Enabled = Not CHK_Auto_Angle.Checked
        If Loading Or CurW < 0 Then Exit Sub
        MyWS1(CurW).UseMultipleBeams = CHK_UseMultipleBeams.Checked
        MyWS1(CurW).Auto_Angle = CHK_Auto_Angle.Checked
        MyWS1(CurW).Auto_Internal = CHK_Auto_Internal.Checked
        MyWS1(CurW).InclineWithTiebacks = CHK_InclineWithTiebacks.Checked
        MyWS1(CurW).IsCapBeam = CHK_IsCapBeam.Checked
    End Sub

    ''' <summary>
    ''' Each material list sets its index and copies the grade into the wale: Ft(0) of the steel or
    ''' rebar, f'c of the concrete.
    ''' </summary>
    Private Sub CBX_Mat_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBX_SteelMat.SelectedIndexChanged, CBX_ConcMat.SelectedIndexChanged, CBX_RebarMat.SelectedIndexChanged
        Dim i As Integer = sender.SelectedIndex
        If Loading Or CurW < 0 Or i < 0 Then Exit Sub
        Try
            If sender Is CBX_SteelMat Then
                MyWS1(CurW).SteelMatIndex = i
                MyWS1(CurW).FySteel = Steel(i).Ft(0)
                TXT_FySteel.Text = MyWS1(CurW).FySteel
            ElseIf sender Is CBX_ConcMat Then
                MyWS1(CurW).ConcMatIndex = i
                MyWS1(CurW).Fc = Concrete(i).Fc
                TXT_Fc.Text = MyWS1(CurW).Fc
            Else
                MyWS1(CurW).RebarMatIndex = i
                MyWS1(CurW).FyRebar = RebarSteel(i).Ft(0)
                TXT_FyRebar.Text = MyWS1(CurW).FyRebar
            End If
        Catch ex As Exception
        End Try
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

    ''' <summary>
    ''' The number of beams is a whole number of at least 1.
    ''' </summary>
    Private Sub ValidateBeams(ByVal sender As Object)
        ValidatePositiveNumber(sender)
        If CDbl(sender.Text) < 1 Or CDbl(sender.Text) <> Math.Round(CDbl(sender.Text)) Then
            Throw New Exception("Enter a whole number of 1 or more")
        End If
    End Sub

    Private Sub TXT_Number_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_nBeams.Validating, TXT_D.Validating, TXT_Bf.Validating, TXT_Cclear.Validating, TXT_Beta.Validating, TXT_FySteel.Validating, TXT_Fc.Validating, TXT_FyRebar.Validating
        Try
            If sender Is TXT_nBeams Then
                ValidateBeams(sender)
            Else
                ValidatePositiveNumber(sender)
            End If
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The concrete depth and width also set the section area A = D * Bf, as the default wale does.
    ''' </summary>
    Private Sub TXT_Number_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_nBeams.Validated, TXT_D.Validated, TXT_Bf.Validated, TXT_Cclear.Validated, TXT_Beta.Validated, TXT_FySteel.Validated, TXT_Fc.Validated, TXT_FyRebar.Validated
        ErrorProvider1.SetError(sender, "")
        If Loading Or CurW < 0 Then Exit Sub
        Dim v As Double = CDbl(sender.Text)
        Select Case sender.Name
            Case "TXT_nBeams" : MyWS1(CurW).nBeams = CInt(v)
            Case "TXT_D"
                MyWS1(CurW).SL.D = v
                MyWS1(CurW).SL.A = MyWS1(CurW).SL.D * MyWS1(CurW).SL.Bf
            Case "TXT_Bf"
                MyWS1(CurW).SL.Bf = v
                MyWS1(CurW).SL.Bw = v
                MyWS1(CurW).SL.A = MyWS1(CurW).SL.D * MyWS1(CurW).SL.Bf
            Case "TXT_Cclear" : MyWS1(CurW).Cclear = v
            Case "TXT_Beta" : MyWS1(CurW).Beta = v
            Case "TXT_FySteel" : MyWS1(CurW).FySteel = v
            Case "TXT_Fc" : MyWS1(CurW).Fc = v
            Case "TXT_FyRebar" : MyWS1(CurW).FyRebar = v
        End Select
    End Sub

    ''' <summary>
    ''' Appends a copy of the shown section under a new name and selects it.
    ''' </summary>
    Private Sub BTN_New_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_New.Click
        Dim n As Integer
        If MyWS1 Is Nothing Then
            SetDefaultWales(MyWS1)
            n = 0
        Else
            n = MyWS1.GetUpperBound(0) + 1
            ReDim Preserve MyWS1(n)
            MyWS1(n) = MyWS1(Math.Max(CurW, 0))
            MyWS1(n).Name = "Wale " & CStr(n)
        End If
        LST_Wales.Items.Add(MyWS1(n).Name)
        LST_Wales.SelectedIndex = n
    End Sub

    ''' <summary>
    ''' Removes the selected section; the last remaining one cannot be deleted.
    ''' </summary>
    Private Sub BTN_Delete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_Delete.Click
        Dim k, n As Integer
        k = LST_Wales.SelectedIndex
        If k < 0 Or MyWS1 Is Nothing Then Exit Sub
        n = MyWS1.GetUpperBound(0)
        If n = 0 Then
            MsgBox("At least one wale section is required.", MsgBoxStyle.Exclamation, "DEEP: Wale sections")
            Exit Sub
        End If
        If MsgBox("Delete wale section " & MyWS1(k).Name & "?", MsgBoxStyle.YesNo, "DEEP: Wale sections") <> MsgBoxResult.Yes Then Exit Sub
        Array_RemoveItem(MyWS1, k)
        CurW = -1
        LST_Wales.Items.RemoveAt(k)
        LST_Wales.SelectedIndex = Math.Min(k, n - 1)
    End Sub

    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        ' Runs Validating and Validated of every box, so a value typed last is written into the
        ' shown item even when the focus never left its box.
        If Not Me.ValidateChildren() Then Exit Sub
        Dim B As Object
        For Each B In New Object() {TXT_D, TXT_Bf, TXT_Cclear, TXT_Beta, TXT_FySteel, TXT_Fc, TXT_FyRebar}
            Try
                ValidatePositiveNumber(B)
            Catch ex As Exception
                ErrorProvider1.SetError(B, ex.Message)
                Exit Sub
            End Try
        Next
        Try
            ValidateBeams(TXT_nBeams)
        Catch ex As Exception
            ErrorProvider1.SetError(TXT_nBeams, ex.Message)
            Exit Sub
        End Try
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
