' Keeps the selected slab's section properties, self-weight and materials in step with the
' material combos, and fills the redesign controls. When a concrete or rebar entry is picked, its
' strength and modulus are shown in the text boxes, stored on the MySL1 entry selected in
' LST_Slabs, and Calc_SlabCapacities is called to recompute the capacities. The
' SelectedIndexChanged handlers only refresh the displayed values, while the
' SelectedValueChanged/Validated handlers also write them to the slab. Exceptions are caught and
' ignored, so a failing step leaves earlier assignments in place.
Imports NORNETO.MOD_Materials
Imports NORNETO.MOD_Localization

Partial Public Class FRM_Slabs
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The rectangle and T-beam flags are tested separately, so when both are set the T-beam values
    ''' win, and when neither is set A and Ixx keep their old values.
    ''' </summary>
    Private Sub RecalculateSlabProperties(ByVal MyN As Integer)
        If MySL1(MyN).IsRect = True Then
            MySL1(MyN).A = Math.Round(MySL1(MyN).Bf * MySL1(MyN).D, GeneralInfo.RoundA)
            MySL1(MyN).Ixx = Math.Round(I_rect(MySL1(MyN).Bf, MySL1(MyN).D), GeneralInfo.RoundIX)
        End If
        If MySL1(MyN).IsTbeam = True Then
            MySL1(MyN).A = Math.Round(A_Tbeam(MySL1(MyN).Bf, MySL1(MyN).Bw, MySL1(MyN).Tf, MySL1(MyN).D), GeneralInfo.RoundA)
            MySL1(MyN).Ixx = Math.Round(I_Tbeam(MySL1(MyN).Bf, MySL1(MyN).Bw, MySL1(MyN).Tf, MySL1(MyN).D), GeneralInfo.RoundIX)
        End If
        ' The area is scaled by ConvDX squared and multiplied by the unit weight g of the slab's
        ' concrete. For example, A = 3000 with ConvDX = 0.01 gives 0.3, and times g = 25 that
        ' gives 7.5.
        MySL1(MyN).W = MySL1(MyN).A * (GeneralInfo.ConvDX ^ 2) * Concrete(MySL1(MyN).ConcMatIndex).g              ' kN/m3
        MySL1(MyN).W = Math.Round(MySL1(MyN).W, 3)
    End Sub

    ''' <summary>
    ''' The two depth fields can only be edited while this box is ticked.
    ''' </summary>
    Private Sub CHK_RED_IncreaseSlab_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHK_RED_IncreaseSlab.CheckedChanged
        If CHK_RED_IncreaseSlab.Checked = True Then
            TXT_RED_Dmax.Enabled = True
            TXT_RED_DSslab.Enabled = True
        Else
            TXT_RED_Dmax.Enabled = False
            TXT_RED_DSslab.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Setting Checked raises CheckedChanged, so the depth fields are enabled or disabled to match
    ''' R.SLB_Increase.
    ''' </summary>
    Private Sub Update_RedesignItems(R As DEEP_Redesign)
        TXT_RED_DSslab.Text = R.SLB_DSslab
        TXT_RED_DS.Text = R.SLB_DS
        TXT_RED_Smax.Text = R.SLB_Smax
        TXT_RED_Smin.Text = R.SLB_Smin
        TXT_RED_Dmax.Text = R.SLB_Dmax
        If R.SLB_Increase = True Then
            CHK_RED_IncreaseSlab.Checked = True
        Else
            CHK_RED_IncreaseSlab.Checked = False
        End If
    End Sub


    ''' <summary>
    ''' Each list is filled in its own Try, so a failure on the concrete list does not stop the
    ''' rebar list.
    ''' </summary>
    Private Sub UpdateMaterials1()
        'update the material list
        Try
            MOD_Materials.UpdateMaterialList(CBX_ConcMat, Concrete)
        Catch eX As Exception

        End Try
        Try
            MOD_Materials.UpdateMaterialList(CBX_RebarMat, RebarSteel)
        Catch eX As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The combo index also indexes Concrete, so the list order must match the array.
    ''' </summary>
    Private Sub CBX_ConcMat_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBX_ConcMat.SelectedValueChanged, CBX_ConcMat.Validated
        Dim i As Integer = CBX_ConcMat.SelectedIndex
        If i < 0 Then Exit Sub
        Try
            CBX_Fc.Text = Concrete(i).Fc
            TXT_E.Text = Math.Round(Concrete(i).E, 2)
            Dim j As Integer
            Dim myMaterial As String = sender.text

            ' With no slab selected, j is -1 and MySL1(j) throws. The outer Catch then leaves only
            ' the display fields updated.
            j = LST_Slabs.SelectedIndex()
            MySL1(j).ConcMatIndex = i
            ' Fy, Fc and E are read back from the control text, which relies on implicit
            ' string-to-number conversion.
            MySL1(j).Fy = CBX_fy.Text
            MySL1(j).Fc = CBX_Fc.Text
            MySL1(j).E = TXT_E.Text

            MySL1(j).W = MySL1(j).A * (GeneralInfo.ConvDX ^ 2) * Concrete(MySL1(j).ConcMatIndex).g              ' kN/m3
            MySL1(j).W = Math.Round(MySL1(j).W, 3)
            TXT_Wload.Text = MySL1(j).W

            Try
                Calc_SlabCapacities(MySL1(j), j)
            Catch ex As Exception

            End Try
        Catch ex As Exception
        End Try
    End Sub
    Private Sub CBX_RebarMat_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBX_RebarMat.SelectedValueChanged, CBX_RebarMat.Validated
        Dim i As Integer = CBX_RebarMat.SelectedIndex
        If i < 0 Then Exit Sub
        Dim j As Integer

        Try
            ' The yield strength shown comes from the first entry of the chosen steel's Ft.
            CBX_fy.Text = RebarSteel(i).Ft(0)
            Dim myMaterial As String = sender.text

            j = LST_Slabs.SelectedIndex()


            MySL1(j).RebarMatIndex = i
            MySL1(j).Fy = CBX_fy.Text
            ' Fc and E are stored again from the current controls, so the slab matches what is
            ' displayed.
            MySL1(j).Fc = CBX_Fc.Text
            MySL1(j).E = TXT_E.Text

            Try
                Calc_SlabCapacities(MySL1(j), j)
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Display only. The slab receives the values in the handler above on value change or
    ''' validation.
    ''' </summary>
    Private Sub CBX_ConcMat_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBX_ConcMat.SelectedIndexChanged
        Try
            Dim i As Integer = CBX_ConcMat.SelectedIndex
            If i < 0 Then Exit Sub
            CBX_Fc.Text = Concrete(i).Fc
            TXT_E.Text = Math.Round(Concrete(i).E, 2)
        Catch ex As Exception
        End Try
    End Sub


    Private Sub CBX_RebarMat_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBX_RebarMat.SelectedIndexChanged
        Try
            Dim i As Integer = CBX_RebarMat.SelectedIndex
            If i < 0 Then Exit Sub
            CBX_fy.Text = RebarSteel(i).Ft(0)
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' The old curves are cleared first, and a new curve is added only when Menv has more than one
    ''' entry (upper bound above zero). It pairs Menv with Nenv under a label built from the slab
    ''' number and name.
    ''' </summary>
    Private Sub UpdateMomentEnv(ByRef SLB As MOD_Slabs.Slab, ByVal iSLB As Integer)
        Dim i, NN As Integer
        Dim GraphName As String

        Try
            CorrelationValuePicker1.clearCurves()
        Catch ex As Exception

        End Try


        Dim hasBeams As Boolean = False
        Try
            NN = SLB.Menv.GetUpperBound(0)
            If NN > 0 Then
                hasBeams = True
                GraphName = "Slab: " & iSLB & ": " & SLB.Name
                CorrelationValuePicker1.addCurve(New correlationControl.GraphCurve(GraphName, Color.Red, SLB.Menv, SLB.Nenv))
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub InitFormLocale()
        ' Delegates to the shared localization routine, passing this form.
        MOD_Localization.InitFormLocale(Me)
    End Sub
End Class
