''' <summary>
''' Editor of the tieback sections (ModMain.Tiebacks, shared by all design sections): tendon,
''' steel and grout materials, areas, capacities, prestress and geotechnical capacity. The whole
''' session runs inside the constructor, on a copy of the array; the copy replaces Tiebacks only
''' after OK. Supports and soil nails that point past the new last section are clamped to it.
''' </summary>
Public Class FRM_Tiebacks
    ''' <summary>
    ''' Working copy of Tiebacks. Tieback is a structure, so the copy is independent of the globals.
    ''' </summary>
    Dim MyTB1() As MOD_Tiebacks.Tieback
    ''' <summary>
    ''' Set True only by OK, after the boxes have been validated.
    ''' </summary>
    Public GetValues As Boolean = False
    Dim nSectionCur As Integer
    ''' <summary>
    ''' The section whose values the boxes show; edits are written to MyTB1(CurTB).
    ''' </summary>
    Dim CurTB As Integer = -1
    ''' <summary>
    ''' Set while the boxes are filled, so the change handlers do not write back half-filled values.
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
    ''' MyStage is the stage the caller shows (the sections do not depend on it), nSection the design
    ''' section (its steel codes give the capacity factors) and nTB the tieback section selected when
    ''' the dialog opens (clamped to the last one).
    ''' </summary>
    Public Sub New(ByVal MyStage As Integer, ByRef nSection As Integer, ByRef nTB As Integer)
        GetValues = False
        InitializeComponent()
        InitFormLocale()
        Try
            nSectionCur = MOD_DesignSections.GetMyDSparent(DesignSections, nSection)
        Catch ex As Exception
            nSectionCur = 0
        End Try
        UpdateMyUnits(GeneralInfo)
        Try : MOD_Materials.UpdateMaterialList(CBX_RebarMat, RebarSteel) : Catch ex As Exception : End Try
        Try : MOD_Materials.UpdateMaterialList(CBX_ConcMat, Concrete) : Catch ex As Exception : End Try
        ' Type 0 is a monostrand (or bar) tendon, 1 a multistrand tendon.
        CBX_Type.Items.Add("Monostrand / bar")
        CBX_Type.Items.Add("Multistrand")

        Dim i, j, k, n As Integer
        Try
            n = Tiebacks.GetUpperBound(0)
        Catch ex As Exception
            n = -1
        End Try
        If n >= 0 Then
            ReDim MyTB1(n)
            For i = 0 To n
                MyTB1(i) = Tiebacks(i)
                LST_Tiebacks.Items.Add(MyTB1(i).Name)
            Next
            LST_Tiebacks.SelectedIndex = Math.Min(Math.Max(nTB, 0), n)
        End If

        Me.ShowDialog()

        If GetValues And MyTB1 IsNot Nothing Then
            n = MyTB1.GetUpperBound(0)
            ReDim Tiebacks(n)
            For i = 0 To n
                Tiebacks(i) = MyTB1(i)
            Next
            ' Anchors (support type 0) that are not helical and soil nails refer to a tieback
            ' section by index; an index past the new last section is lowered to it.
            For j = 0 To DesignSections.GetUpperBound(0)
                Try
                    For k = 0 To DesignSections(j).Supports.GetUpperBound(0)
                        If DesignSections(j).Supports(k).Type = 0 And DesignSections(j).Supports(k).IsHelicalAnchor = False Then
                            DesignSections(j).Supports(k).Index = Math.Min(DesignSections(j).Supports(k).Index, n)
                        End If
                    Next
                Catch ex As Exception
                End Try
                Try
                    For k = 0 To DesignSections(j).SoilNails.GetUpperBound(0)
                        DesignSections(j).SoilNails(k).TiebackIndex = Math.Min(DesignSections(j).SoilNails(k).TiebackIndex, n)
                    Next
                Catch ex As Exception
                End Try
            Next
            MOD_DesignSections.UpdateBitmapsNow(DesignSections, True, 0)
            MOD_DesignSections.ResetALLDesignSections(DesignSections)
        End If
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' Unit captions from the project units: diameters in displacement units, areas, stresses,
    ''' moduli and forces.
    ''' </summary>
    Private Sub UpdateMyUnits(ByRef MyI As MODprojectInfo.ProjectInformation)
        LAB_U_Dstrand.Text = MyI.UnitD
        LAB_U_Dinternal.Text = MyI.UnitD
        LAB_U_Dfix.Text = MyI.UnitD
        LAB_U_Astrand.Text = MyI.UnitA
        LAB_U_Afree.Text = MyI.UnitA
        LAB_U_Afix.Text = MyI.UnitA
        LAB_U_Fy.Text = MyI.UnitFy
        LAB_U_Fc.Text = MyI.UnitFy
        LAB_U_Efree.Text = MyI.UnitE
        LAB_U_Efix.Text = MyI.UnitE
        LAB_U_Fmax.Text = MyI.UnitF
        LAB_U_Fall.Text = MyI.UnitF
        LAB_U_FmaxGEO.Text = MyI.UnitF
        LAB_U_FallGEO.Text = MyI.UnitF
        LAB_U_Pressure.Text = MyI.UnitS
    End Sub

    ''' <summary>
    ''' Fills the boxes from one tieback section.
    ''' </summary>
    Private Sub UpdateTiebackForm(ByRef T As MOD_Tiebacks.Tieback)
        Loading = True
        TXT_Name.Text = T.Name
        Try : CBX_Type.SelectedIndex = Math.Min(Math.Max(T.Type, 0), 1) : Catch ex As Exception : End Try
        Try : CBX_RebarMat.SelectedIndex = T.RebarMatIndex : Catch ex As Exception : CBX_RebarMat.SelectedIndex = -1 : End Try
        Try : CBX_ConcMat.SelectedIndex = T.ConcMatIndex : Catch ex As Exception : CBX_ConcMat.SelectedIndex = -1 : End Try
        TXT_Nstrands.Text = T.Nstrands
        TXT_Dstrand.Text = T.Dstrand
        TXT_Dinternal.Text = T.Dinternal
        TXT_Astrand.Text = T.Astrand
        TXT_Afree.Text = T.Afree
        TXT_Fy.Text = T.Fy
        TXT_Efree.Text = T.Efree
        TXT_AllSTR.Text = T.AllSTR
        TXT_Fmax.Text = T.Fmax
        TXT_Fall.Text = T.Fall
        CHK_IsPressured.Checked = T.IsPressured
        TXT_Pressure.Text = T.Pressure
        TXT_Pressure.Enabled = T.IsPressured
        TXT_Dfix.Text = T.Dfix
        TXT_Afix.Text = T.Afix
        TXT_Fc.Text = T.Fc
        TXT_Efix.Text = T.Efix
        TXT_FSgeo.Text = T.FSgeo
        CHK_UserGeoCap.Checked = T.UserGeoCap
        TXT_FmaxGEO.Text = T.FmaxGEO
        TXT_FallGEO.Text = T.FallGEO
        TXT_FmaxGEO.Enabled = T.UserGeoCap
        TXT_FallGEO.Enabled = T.UserGeoCap
        TXT_BarName.Text = T.BarName
        TXT_Manufacturer.Text = T.Manufacturer
        Loading = False
    End Sub

    ''' <summary>
    ''' Ultimate capacity with the Rtb of the section's ultimate steel code, allowable capacity with
    ''' the section's own ratio AllSTR, as the material updates of the program compute them.
    ''' </summary>
    Private Sub RecalcCapacity(ByRef T As MOD_Tiebacks.Tieback)
        Try
            T.Fmax = Math.Round(MOD_Tiebacks.TiebackFmax(T, GeneralInfo, SteelCodes(DesignSections(nSectionCur).MySupportSteelCodeULT).Rtb), 2)
        Catch ex As Exception
        End Try
        T.Fall = Math.Round(MOD_Tiebacks.TiebackFmax(T, GeneralInfo, T.AllSTR), 2)
        TXT_Fmax.Text = T.Fmax
        TXT_Fall.Text = T.Fall
    End Sub

    Private Sub LST_Tiebacks_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LST_Tiebacks.SelectedIndexChanged
        Dim k As Integer = LST_Tiebacks.SelectedIndex
        If k < 0 Then Exit Sub
        CurTB = k
        UpdateTiebackForm(MyTB1(k))
    End Sub

    Private Sub TXT_Name_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Name.TextChanged
        If Loading Or CurTB < 0 Then Exit Sub
        MyTB1(CurTB).Name = TXT_Name.Text
        LST_Tiebacks.Items(CurTB) = TXT_Name.Text
    End Sub

    Private Sub TXT_Text_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_BarName.Validated, TXT_Manufacturer.Validated
        If CurTB < 0 Then Exit Sub
        If sender Is TXT_BarName Then MyTB1(CurTB).BarName = TXT_BarName.Text
        If sender Is TXT_Manufacturer Then MyTB1(CurTB).Manufacturer = TXT_Manufacturer.Text
    End Sub

    Private Sub CBX_Type_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBX_Type.SelectedIndexChanged
        If Loading Or CurTB < 0 Or CBX_Type.SelectedIndex < 0 Then Exit Sub
        MyTB1(CurTB).Type = CBX_Type.SelectedIndex
    End Sub

    ''' <summary>
    ''' The tendon takes the modulus and the yield stress (Ft(0)) of the chosen steel.
    ''' </summary>
    Private Sub CBX_RebarMat_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBX_RebarMat.SelectedIndexChanged
        Dim i As Integer = CBX_RebarMat.SelectedIndex
        If Loading Or CurTB < 0 Or i < 0 Then Exit Sub
        Try
            MyTB1(CurTB).RebarMatIndex = i
            MyTB1(CurTB).Efree = RebarSteel(i).E
            MyTB1(CurTB).Fy = RebarSteel(i).Ft(0)
            TXT_Efree.Text = MyTB1(CurTB).Efree
            TXT_Fy.Text = MyTB1(CurTB).Fy
            RecalcCapacity(MyTB1(CurTB))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The grout takes the modulus and f'c of the chosen concrete.
    ''' </summary>
    Private Sub CBX_ConcMat_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBX_ConcMat.SelectedIndexChanged
        Dim i As Integer = CBX_ConcMat.SelectedIndex
        If Loading Or CurTB < 0 Or i < 0 Then Exit Sub
        Try
            MyTB1(CurTB).ConcMatIndex = i
            MyTB1(CurTB).Efix = Concrete(i).E
            MyTB1(CurTB).Fc = Concrete(i).Fc
            TXT_Efix.Text = MyTB1(CurTB).Efix
            TXT_Fc.Text = MyTB1(CurTB).Fc
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CHK_IsPressured_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_IsPressured.CheckedChanged
        TXT_Pressure.Enabled = CHK_IsPressured.Checked
        If Loading Or CurTB < 0 Then Exit Sub
        MyTB1(CurTB).IsPressured = CHK_IsPressured.Checked
    End Sub

    Private Sub CHK_UserGeoCap_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_UserGeoCap.CheckedChanged
        TXT_FmaxGEO.Enabled = CHK_UserGeoCap.Checked
        TXT_FallGEO.Enabled = CHK_UserGeoCap.Checked
        If Loading Or CurTB < 0 Then Exit Sub
        MyTB1(CurTB).UserGeoCap = CHK_UserGeoCap.Checked
    End Sub

    ''' <summary>
    ''' Throws with a user message for an empty, non-numeric or negative entry; zero is accepted.
    ''' </summary>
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

    Private Sub TXT_Number_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Nstrands.Validating, TXT_Dstrand.Validating, TXT_Dinternal.Validating, TXT_Astrand.Validating, TXT_Fy.Validating, TXT_Efree.Validating, TXT_AllSTR.Validating, TXT_Pressure.Validating, TXT_Dfix.Validating, TXT_Fc.Validating, TXT_Efix.Validating, TXT_FSgeo.Validating, TXT_FmaxGEO.Validating, TXT_FallGEO.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes a checked box into the shown section. The strand count and area give the total area
    ''' Afree, the fixed body diameter gives its area Afix, and the strand diameters give Ixx, Sxx
    ''' and Zxx; the structural capacities follow every change of area, Fy or ratio.
    ''' </summary>
    Private Sub TXT_Number_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Nstrands.Validated, TXT_Dstrand.Validated, TXT_Dinternal.Validated, TXT_Astrand.Validated, TXT_Fy.Validated, TXT_Efree.Validated, TXT_AllSTR.Validated, TXT_Pressure.Validated, TXT_Dfix.Validated, TXT_Fc.Validated, TXT_Efix.Validated, TXT_FSgeo.Validated, TXT_FmaxGEO.Validated, TXT_FallGEO.Validated
        ErrorProvider1.SetError(sender, "")
        If Loading Or CurTB < 0 Then Exit Sub
        Dim value As Double = CDbl(sender.Text)
        Select Case sender.Name
            Case "TXT_Nstrands"
                MyTB1(CurTB).Nstrands = value
                MyTB1(CurTB).Afree = Math.Round(MyTB1(CurTB).Astrand * MyTB1(CurTB).Nstrands, 2)
                TXT_Afree.Text = MyTB1(CurTB).Afree
                RecalcCapacity(MyTB1(CurTB))
            Case "TXT_Astrand"
                MyTB1(CurTB).Astrand = value
                MyTB1(CurTB).Afree = Math.Round(MyTB1(CurTB).Astrand * MyTB1(CurTB).Nstrands, 2)
                TXT_Afree.Text = MyTB1(CurTB).Afree
                RecalcCapacity(MyTB1(CurTB))
            Case "TXT_Dstrand"
                MyTB1(CurTB).Dstrand = value
                MOD_Tiebacks.Tieback_SetSxxZxxIxx(MyTB1(CurTB), GeneralInfo)
            Case "TXT_Dinternal"
                MyTB1(CurTB).Dinternal = value
                MOD_Tiebacks.Tieback_SetSxxZxxIxx(MyTB1(CurTB), GeneralInfo)
            Case "TXT_Fy"
                MyTB1(CurTB).Fy = value
                RecalcCapacity(MyTB1(CurTB))
            Case "TXT_Efree"
                MyTB1(CurTB).Efree = value
            Case "TXT_AllSTR"
                MyTB1(CurTB).AllSTR = value
                RecalcCapacity(MyTB1(CurTB))
            Case "TXT_Pressure"
                MyTB1(CurTB).Pressure = value
            Case "TXT_Dfix"
                MyTB1(CurTB).Dfix = value
                MyTB1(CurTB).Afix = Math.Round((Math.PI * value ^ 2) / 4, 3)
                TXT_Afix.Text = MyTB1(CurTB).Afix
            Case "TXT_Fc"
                MyTB1(CurTB).Fc = value
            Case "TXT_Efix"
                MyTB1(CurTB).Efix = value
            Case "TXT_FSgeo"
                MyTB1(CurTB).FSgeo = value
            Case "TXT_FmaxGEO"
                MyTB1(CurTB).FmaxGEO = value
            Case "TXT_FallGEO"
                MyTB1(CurTB).FallGEO = value
        End Select
    End Sub

    ''' <summary>
    ''' Appends a copy of the shown section under a new name and selects it.
    ''' </summary>
    Private Sub BTN_New_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_New.Click
        Dim n As Integer
        If MyTB1 Is Nothing Then Exit Sub
        n = MyTB1.GetUpperBound(0) + 1
        ReDim Preserve MyTB1(n)
        MyTB1(n) = MyTB1(Math.Max(CurTB, 0))
        MyTB1(n).Name = "Tieback " & CStr(n)
        LST_Tiebacks.Items.Add(MyTB1(n).Name)
        LST_Tiebacks.SelectedIndex = n
    End Sub

    ''' <summary>
    ''' Removes the selected section; the last remaining one cannot be deleted.
    ''' </summary>
    Private Sub BTN_Delete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_Delete.Click
        Dim k, n As Integer
        k = LST_Tiebacks.SelectedIndex
        If k < 0 Or MyTB1 Is Nothing Then Exit Sub
        n = MyTB1.GetUpperBound(0)
        If n = 0 Then
            MsgBox("At least one tieback section is required.", MsgBoxStyle.Exclamation, "DEEP: Tieback sections")
            Exit Sub
        End If
        If MsgBox("Delete tieback section " & MyTB1(k).Name & "?", MsgBoxStyle.YesNo, "DEEP: Tieback sections") <> MsgBoxResult.Yes Then Exit Sub
        Array_RemoveItem(MyTB1, k)
        CurTB = -1
        LST_Tiebacks.Items.RemoveAt(k)
        LST_Tiebacks.SelectedIndex = Math.Min(k, n - 1)
    End Sub

    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        ' Runs Validating and Validated of every box, so a value typed last is written into the
        ' shown item even when the focus never left its box.
        If Not Me.ValidateChildren() Then Exit Sub
        ' The boxes are checked once more, since a disabled box is skipped by ValidateChildren.
        Dim B As Object
        For Each B In New Object() {TXT_Nstrands, TXT_Dstrand, TXT_Dinternal, TXT_Astrand, TXT_Fy, TXT_Efree, TXT_AllSTR, TXT_Pressure, TXT_Dfix, TXT_Fc, TXT_Efix, TXT_FSgeo, TXT_FmaxGEO, TXT_FallGEO}
            Try
                ValidatePositiveNumber(B)
            Catch ex As Exception
                ErrorProvider1.SetError(B, ex.Message)
                Exit Sub
            End Try
        Next
        If CurTB >= 0 Then
            MyTB1(CurTB).BarName = TXT_BarName.Text
            MyTB1(CurTB).Manufacturer = TXT_Manufacturer.Text
        End If
        GetValues = True
        ' DialogResult ends ShowDialog and enables the owner again; control returns to the constructor.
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
