' Edits a list of slab sections held in the shared array MySL1, with LST_Slabs listing their names
' in the same index order so that the selected list index picks the slab. Selecting an entry
' copies that slab into the form controls through UpdateSlabForm. Each edited box is checked in
' its Validating handler, which cancels the focus change and shows an ErrorProvider message on bad
' input. Its Validated handler then writes the value back to the selected slab and recomputes
' dependent geometry, self-weight and capacities through Calc_SlabCapacities. OK and Cancel set
' DialogResult and hide the form, and OK may also set getValues and clear the calculated flags.
Partial Public Class FRM_Slabs
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Replaces the concrete strength and steel yield choices with a fixed set only when the
    ''' current section's unit system is 2 or higher; for lower values the combo boxes keep whatever
    ''' items they already hold.
    ''' </summary>
    Private Sub UpdateYieldStrengths()
        If DesignSections(nSectionCur).MyInfo.UnitSystem < 2 Then Exit Sub
        CBX_Fc.Items.Clear()
        CBX_Fc.Items.Add(15)
        CBX_Fc.Items.Add(17.5)
        CBX_Fc.Items.Add(20)
        CBX_Fc.Items.Add(22.5)
        CBX_Fc.Items.Add(25)
        CBX_Fc.Items.Add(30)
        CBX_fy.Items.Clear()
        CBX_fy.Items.Add(310)
        CBX_fy.Items.Add(414)
        CBX_fy.Items.Add(550)
    End Sub
    ''' <summary>
    ''' Copies unit names from the project information onto the caption labels. Length captions use
    ''' UnitD through sL, while the distributed-load caption joins force and length units, so a
    ''' UnitF of "kN" and a UnitL of "m" give "kN/m".
    ''' </summary>
    Private Sub UpdateMyUnits(ByVal MyI As ProjectInformation)
        Dim sL, sD, sI, sSxx, sA, sFy, sE As String
        sL = MyI.UnitD
        sI = MyI.UnitI
        sSxx = MyI.UnitSxx
        sA = MyI.UnitA
        sFy = MyI.UnitFy
        sE = MyI.UnitE

        Me.LAB_E.Text = MyI.UnitE
        Me.LAB_M1.Text = MyI.UnitM
        Me.LAB_W1.Text = MyI.UnitF & "/" & MyI.UnitL
        Me.LAB_A1.Text = sA
        Me.LAB_A2.Text = sA
        Me.LAB_A3.Text = sA

        Me.LAB_L1.Text = sL
        Me.LAB_L2.Text = sL
        Me.LAB_L3.Text = sL
        Me.LAB_L4.Text = sL
        Me.LAB_L5.Text = sL
        Me.LAB_L6.Text = sL
        Me.Label13.Text = sL
        Me.Label14.Text = sL
        Me.Label17.Text = sL
        Me.Label19.Text = sL
        Me.Label24.Text = sL
        Me.LAB_A6.Text = sA
        Me.LAB_D22.Text = sL
        Me.LAB_D23.Text = sL
        Me.LAB_F1.Text = MyI.UnitF
        Me.LAB_F2.Text = MyI.UnitF

        Me.LAB_I1.Text = sI
        Me.LAB_Fc1.Text = sFy
        Me.LAB_Fc2.Text = sFy
        Me.LAB_E.Text = sE
    End Sub


    ''' <summary>
    ''' Writes the editable controls back into MySL1(MyN), the reverse of UpdateSlabForm, and only
    ''' index 0 of the bar arrays is filled. CDbl raises on a non-numeric box and leaves the fields
    ''' before it already written, so this relies on the boxes holding numbers.
    ''' </summary>
    Private Sub GetSlabFromForm(ByVal MyN As Integer)

        'Take a slab as input and update MySL1  with FORM TEXTBOXES VALUES
        Try
            MySL1(MyN).Name = TXT_Name.Text
        Catch ex As Exception
            MySL1(MyN).Name = " "
        End Try

        MySL1(MyN).A = TXT_Afix.Text
        MySL1(MyN).AsBot(0) = CDbl(TXT_AsBot.Text)
        MySL1(MyN).AsTop(0) = CDbl(TXT_AsTop.Text)
        MySL1(MyN).Bf = CDbl(TXT_Bf.Text)
        MySL1(MyN).Bw = CDbl(TXT_Bw.Text)
        MySL1(MyN).Cbot(0) = CDbl(TXT_Cbot.Text)
        MySL1(MyN).Ctop(0) = CDbl(TXT_Ctop.Text)
        MySL1(MyN).D = CDbl(TXT_D.Text)
        MySL1(MyN).E = CDbl(TXT_E.Text)
        MySL1(MyN).Fall = CDbl(TXT_Fall.Text)
        MySL1(MyN).Fmax = CDbl(TXT_Fmax.Text)

        MySL1(MyN).Fy = CDbl(CBX_fy.Text)
        MySL1(MyN).Ixx = CDbl(TXT_Ixx.Text)
        MySL1(MyN).Tf = CDbl(TXT_tf.Text)

        ' Web height is derived, not read: total depth less flange thickness, so D 50 and Tf 20
        ' give Tw 30.
        MySL1(MyN).Tw = MySL1(MyN).D - MySL1(MyN).Tf
        MySL1(MyN).W = CDbl(TXT_Wload.Text)

        ' Each checked radio button leaves exactly one shape flag true; if none is checked the
        ' slab keeps its previous flags.
        If RB_IsRect.Checked = True Then MySL1(MyN).IsRect = True : MySL1(MyN).IsTbeam = False : MySL1(MyN).IsCustom = False
        If RB_IsTslab.Checked = True Then MySL1(MyN).IsRect = False : MySL1(MyN).IsTbeam = True : MySL1(MyN).IsCustom = False
        If RB_IsCustom.Checked = True Then MySL1(MyN).IsRect = False : MySL1(MyN).IsTbeam = False : MySL1(MyN).IsCustom = True

        MySL1(MyN).MyColor = BTN_FreeColor.BackColor

        MySL1(MyN).ConcMatIndex = CBX_ConcMat.SelectedIndex
        MySL1(MyN).RebarMatIndex = CBX_RebarMat.SelectedIndex

        MySL1(MyN).Rv.Name = CBX_Rv.Text
        MySL1(MyN).Rv.Ast = CDbl(TXT_RV_As.Text)
        ' The bar diameter comes from the area of a circle, D = sqrt(4·A/π), so an area of 78.54
        ' gives a diameter of about 10.
        MySL1(MyN).Rv.D = Math.Sqrt(4 * MySL1(MyN).Rv.Ast / Math.PI)
        MySL1(MyN).Sh = CDbl(TXT_RV_sH.Text)
        MySL1(MyN).Sv = CDbl(TXT_RV_sV.Text)
    End Sub
    ''' <summary>
    ''' Fills the form from a slab and enables web width and flange thickness only for the T shape,
    ''' since the rectangular and custom shapes do not use them.
    ''' </summary>
    Private Sub UpdateSlabForm(ByVal MyST As Slab)
        Dim vPtmp As Double
        ' W is saved before the moment-envelope update and put back afterwards, so TXT_Wload shows
        ' the load the slab had on entry.
        vPtmp = MyST.W

        Me.TXT_Name.Text = MyST.Name
        TXT_Afix.Text = MyST.A 'FIXED SLAB
        TXT_AsBot.Text = MyST.AsBot(0)
        TXT_AsTop.Text = MyST.AsTop(0)
        TXT_Bf.Text = MyST.Bf
        TXT_Bw.Text = MyST.Bw
        TXT_Ctop.Text = MyST.Ctop(0)
        TXT_Cbot.Text = MyST.Cbot(0)
        TXT_D.Text = MyST.D
        TXT_E.Text = MyST.E
        TXT_Fall.Text = MyST.Fall
        TXT_Fmax.Text = MyST.Fmax
        CBX_Fc.Text = MyST.Fc
        CBX_fy.Text = MyST.Fy
        TXT_Ixx.Text = MyST.Ixx
        TXT_Mmax.Text = MyST.Mmax
        TXT_NRbot.Text = MyST.NRbot(0)
        TXT_NRtop.Text = MyST.NRtop(0)
        CBX_Rbot.Text = MyST.RBot(0).Name
        CBX_Rtop.Text = MyST.RTop(0).Name
        TXT_tf.Text = MyST.Tf

        Me.CBX_Rv.Text = MyST.Rv.Name
        Me.TXT_RV_As.Text = MyST.Rv.Ast
        Me.TXT_RV_sV.Text = MyST.Sv
        Me.TXT_RV_sH.Text = MyST.Sh

        If MyST.IsRect Then
            RB_IsRect.Checked = True
            TXT_Bw.Enabled = False
            TXT_tf.Enabled = False

        End If
        If MyST.IsTbeam Then
            RB_IsTslab.Checked = True
            TXT_Bw.Enabled = True
            TXT_tf.Enabled = True
        End If
        If MyST.IsCustom Then
            RB_IsCustom.Checked = True
            TXT_Bw.Enabled = False
            TXT_tf.Enabled = False
        End If

        BTN_FreeColor.BackColor = MyST.MyColor

        CBX_ConcMat.SelectedIndex = MyST.ConcMatIndex
        CBX_RebarMat.SelectedIndex = MyST.RebarMatIndex

        ' Any error from the envelope update is swallowed so that the load box below is still
        ' filled.
        Try
            UpdateMomentEnv(MyST, LST_Slabs.SelectedIndex)
        Catch ex As Exception

        End Try

        MyST.W = vPtmp
        TXT_Wload.Text = MyST.W
    End Sub
    ''' <summary>
    ''' Nothing is loaded when the list has no selection (index -1), which happens while the list is
    ''' cleared and rebuilt.
    ''' </summary>
    Private Sub LST_Slabs_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LST_Slabs.SelectedIndexChanged

        Dim K As Integer
        K = LST_Slabs.SelectedIndex
        If K < 0 Then Exit Sub
        UpdateSlabForm(MySL1(K))
    End Sub
    ''' <summary>
    ''' When results exist, asks in Italian if LangNumber is 1 and otherwise in English whether to
    ''' discard them. On Ok it sets getValues and clears both the global flag and the current
    ''' stage's flag. On Cancel getValues is left as it was, yet the dialog still closes with
    ''' DialogResult.OK.
    ''' </summary>
    Private Sub BTNOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        Dim MSG As String
        Dim myResult As MsgBoxResult

        If IsCalculated = True Then
            If LangNumber = 1 Then
                MSG = "Questa azione cancellerà i risultati dell' analisi precedente." & vbCrLf
                MSG = MSG & "Si desidera procedere?"
                Beep()
                myResult = MsgBox(MSG, MsgBoxStyle.OkCancel, "ParatiePlus: Avviso")
            Else
                MSG = "This action will reset project results." & vbCrLf
                MSG = MSG & "Do you want to proceed?"
                Beep()
                myResult = MsgBox(MSG, MsgBoxStyle.OkCancel, "DEEP: WARNING")
            End If
            If myResult = MsgBoxResult.Ok Then
                getValues = True
                IsCalculated = False
                DesignSections(nSectionCur).Stages(DesignSections(nSectionCur).StageCur).IsCalculated = False
            End If
        Else
            getValues = True
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
        Return

    End Sub
    Private Sub BTNCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Appends a slab by growing MySL1 by one and filling the new slot from the last slab through
    ''' CopySlab. The name uses the new index, so with slabs 0 to 2 the new one is "New-slab3".
    ''' </summary>
    Private Sub BTNNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTN_New1.Click
        Dim ub As Integer
        ub = MySL1.GetUpperBound(0) 'get the size of array
        ReDim Preserve MySL1(ub + 1)  'ADD NEW  ELEMENT
        MySL1(ub + 1) = MySL1(ub)
        CopySlab(MySL1(ub), MySL1(ub + 1))
        MySL1(ub + 1).Name = "New-slab" & (ub + 1)
        LST_Slabs.Items.Add(MySL1(ub + 1).Name)
        ' Setting the index raises SelectedIndexChanged, which already loads this slab; the call
        ' below loads it a second time.
        LST_Slabs.SelectedIndex = ub + 1 'DEFAULT SELCTION IS LAST ITEM
        UpdateSlabForm(MySL1(ub + 1))
    End Sub
    ''' <summary>
    ''' Removes the selected slab by shifting later entries down one place and shrinking the array.
    ''' With ub 3 and n 1, entries 2 and 3 move to 1 and 2, then the array becomes 0 to 2. The last
    ''' remaining slab is kept because ub must be above 0, and errors are swallowed.
    ''' </summary>
    Private Sub BTNdelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTN_Delete1.Click
        Dim n As Integer
        Dim ub As Integer
        Dim k, k1 As Integer
        ub = MySL1.GetUpperBound(0) 'get the size of array
        n = LST_Slabs.SelectedIndex
        Try
            If ub > 0 Then
                For k = n To ub - 1
                    MySL1(k) = MySL1(k + 1)
                Next
                ReDim Preserve MySL1(ub - 1)
                LST_Slabs.Items.RemoveAt(n)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Computes the maximum axial load, the allowable load as that maximum divided by 1.7, and the
    ''' moment capacity. It rounds them to one decimal, stores them on S and shows them. For unit
    ''' system 1 the routines work on S directly with unit code 1. For 2 and above they work on a
    ''' copy made by CopySlab and receive the actual unit system, while for any other value all
    ''' three stay 0.
    ''' </summary>
    Private Sub Calc_SlabCapacities(ByRef S As Slab, ByVal n As Integer)
        Dim smax As Double, sall As Double, mmax As Double

        If DesignSections(nSectionCur).MyInfo.UnitSystem = 1 Then
            smax = Pu_RectSlab(S, 0.0#, 0.0#, 0.0#, 1)
            sall = smax / 1.7
            mmax = Mn_Conc_Rect(0.0#, S, False, Codes(0), 1)
        End If

        If DesignSections(nSectionCur).MyInfo.UnitSystem >= 2 Then
            Dim MySH As Slab
            CopySlab(S, MySH)
            smax = Pu_RectSlab(MySH, 0.0#, 0.0#, 0.0#, DesignSections(nSectionCur).MyInfo.UnitSystem)
            mmax = Mn_Conc_Rect(0.0#, MySH, False, Codes(0), DesignSections(nSectionCur).MyInfo.UnitSystem)
            sall = smax / 1.7
            mmax = mmax
        End If

        S.Fall = Math.Round(sall, 1)
        S.Fmax = Math.Round(smax, 1)
        S.Mmax = Math.Round(mmax, 1)

        TXT_Fall.Text = S.Fall
        TXT_Fmax.Text = S.Fmax
        TXT_Mmax.Text = S.Mmax
    End Sub

    ''' <summary>
    ''' Throws with a message when the text is empty, not numeric, or below zero. The Validating
    ''' handlers catch it to cancel the focus change and show the message.
    ''' </summary>
    Private Sub ValidatePositiveNumber(ByVal sender As Object)
        Dim l As Double
        Dim msg As String
        Dim bDataIsNumeric As Boolean

        If sender.Text.Length() = 0 Then
            Throw New Exception("This is a required field")
        End If

        'String is not a valid number
        msg = sender.Text
        bDataIsNumeric = IsNumeric(msg)

        If bDataIsNumeric = False Then
            Throw New Exception("Enter a numeric value")
        Else
            ' The sign test uses the unrounded value, so -0.4 fails, and zero is accepted.
            l = CDbl(sender.Text)
            If l < 0 Then
                Throw New Exception("Enter a positive value")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike ValidatePositiveNumber, an empty box is filled with "0" instead of being rejected,
    ''' and negative numbers pass.
    ''' </summary>
    Private Sub ValidateNumber(ByVal sender As Object)
        Dim x As Long
        Dim msg As String
        Dim bDataIsNumeric As Boolean

        If sender.Text.Length() = 0 Then
            sender.Text = "0"
        Else
            'String is not a valid number
            msg = sender.Text
            bDataIsNumeric = IsNumeric(msg)

            If bDataIsNumeric = False Then
                Throw New Exception("Enter a numeric value")
            End If
        End If
    End Sub
    ''' <summary>
    ''' After a name passes validation, stores it on the selected slab, reloads the form and
    ''' rebuilds the list so the new name appears at the same index. Any exception in this sequence
    ''' is shown beside the box.
    ''' </summary>
    Private Sub TXT_name_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Name.Validated
        ErrorProvider1.SetError(sender, "")
        Dim msg As String
        Dim n As Integer
        Dim k As Integer
        Dim Cnt As Integer

        msg = sender.text
        n = LST_Slabs.SelectedIndex

        Try
            For k = 0 To LST_Slabs.Items.Count - 1
                Dim Snam As String
                If StrComp(msg, Snam, CompareMethod.Text) = 0 Then
                    If k < n Or k > n Then
                        Throw New Exception("This slab name already exists. Enter another name.")
                    End If
                End If
            Next
            Cnt = LST_Slabs.Items.Count
            MySL1(n).Name = msg
            UpdateSlabForm(MySL1(n))
            Update_SLB_List(n)
        Catch ex As Exception
            ErrorProvider1.SetError(sender, ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Rebuilds the list from MySL1 so that list entry k names MySL1(k), then reselects n, which
    ''' fires SelectedIndexChanged and reloads that slab.
    ''' </summary>
    Public Sub Update_SLB_List(ByVal n As Integer)

        Dim k As Integer
        Dim ub As Integer
        LST_Slabs.Items.Clear()
        ub = MySL1.GetUpperBound(0) 'get the size of array
        For k = 0 To ub 'ADD  ELEMENT
            LST_Slabs.Items.Add(MySL1(k).Name)
        Next
        LST_Slabs.SelectedIndex = n
    End Sub
    ''' <summary>
    ''' Cancels leaving the box when the typed name matches any list entry other than the selected
    ''' one, ignoring case. With j = 2, entry k-1 = 2 is skipped, so a slab may keep its own name.
    ''' </summary>
    Private Sub TXT_name_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Name.Validating
        Dim sT As String
        Dim Cnt As Integer
        Dim k As Integer
        Dim j As Integer

        Cnt = LST_Slabs.Items.Count
        j = LST_Slabs.SelectedIndex

        Try

            Dim msg As String = sender.Text
            For k = 1 To Cnt
                sT = LST_Slabs.Items(k - 1)
                If StrComp(msg.ToUpper, sT.ToUpper, CompareMethod.Text) = 0 Then
                    If j < k - 1 Or j > k - 1 Then
                        Throw New Exception("Slab name must be unique.")
                    End If
                End If
            Next
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the new area and derives loads from it: Fmax = 0.85·Fc·A and Fall = 0.5·Fc·A, both
    ''' scaled by 0.1 for unit system 2 and above. Fc 25 and A 1000 give 21250 and 12500, or 2125
    ''' and 1250 after scaling. The weight per length is A times ConvDX squared times the material's
    ''' g, rounded to three decimals.
    ''' </summary>
    Private Sub TXT_Afree_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Afix.Validated
        ErrorProvider1.SetError(sender, "")
        Dim msg As String
        Dim k As Integer
        msg = sender.text
        k = LST_Slabs.SelectedIndex
        MySL1(k).A = sender.Text
        'Update FMAX and FALL VALUES

        Try
            MySL1(k).Fmax = Math.Round(0.85 * MySL1(k).Fc * MySL1(k).A, 1)
            MySL1(k).Fall = Math.Round(0.5 * MySL1(k).Fc * MySL1(k).A, 1)

            If DesignSections(nSectionCur).MyInfo.UnitSystem >= 2 Then
                MySL1(k).Fmax *= 0.1 'Correct Unit Conversions
                MySL1(k).Fall *= 0.1 'Correct Unit Conversions
                MySL1(k).Fall = Math.Round(MySL1(k).Fall, 1)
                MySL1(k).Fmax = Math.Round(MySL1(k).Fmax, 1)
            End If
            MySL1(k).W = MySL1(k).A * GeneralInfo.ConvDX ^ 2 * Concrete(MySL1(k).ConcMatIndex).g
            MySL1(k).W = Math.Round(MySL1(k).W, 3)
            TXT_Wload.Text = MySL1(k).W

            TXT_Fmax.Text = MySL1(k).Fmax
            TXT_Fall.Text = MySL1(k).Fall

            ' This runs last, so its own Fmax and Fall replace the values just shown.
            Calc_SlabCapacities(MySL1(k), k)
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Rejects an empty, non-numeric or negative area before the Validated handler writes it into
    ''' the slab.
    ''' </summary>
    Private Sub TXT_Afree_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Afix.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Updates only bottom layer 0 and then recomputes capacities; the implicit text-to-Double
    ''' conversion relies on Validating having accepted the text.
    ''' </summary>
    Private Sub TXT_AsBot_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_AsBot.Validated
        ErrorProvider1.SetError(sender, "")
        Dim msg As String
        Dim k As Integer
        msg = sender.text
        Dim value As Double
        k = LST_Slabs.SelectedIndex
        value = msg

        MySL1(k).AsBot(0) = value

        Try
            Calc_SlabCapacities(MySL1(k), k)
        Catch ex As Exception

        End Try

    End Sub
    Private Sub TXT_Asbot_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_AsBot.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern as the bottom steel: top layer 0 is taken from the text, then capacities are
    ''' recomputed.
    ''' </summary>
    Private Sub TXT_AsTop_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_AsTop.Validated
        ErrorProvider1.SetError(sender, "")
        Dim msg As String
        Dim k As Integer
        msg = sender.text
        k = LST_Slabs.SelectedIndex
        MySL1(k).AsTop(0) = sender.Text

        Try
            Calc_SlabCapacities(MySL1(k), k)
        Catch ex As Exception

        End Try

    End Sub
    Private Sub TXT_AsTop_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_AsTop.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' For a rectangular slab, depth sets flange thickness, area and second moment of area; Bf 100
    ''' and D 20 give A 2000 and Ixx 66666.67, followed by the self-weight. For a T slab, flange
    ''' thickness is capped at the new depth and the web height becomes D - Tf, so D 15 with Tf 20
    ''' gives Tf 15 and Tw 0.
    ''' </summary>
    Private Sub TXT_D_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_D.Validated
        ErrorProvider1.SetError(sender, "")
        Dim msg As String
        Dim k As Integer

        msg = sender.text

        k = LST_Slabs.SelectedIndex
        MySL1(k).D = sender.Text

        If MySL1(k).IsRect = True Then
            MySL1(k).Tf = MySL1(k).D
            MySL1(k).Tw = 0.0#
            MySL1(k).A = Math.Round((MySL1(k).Bf * MySL1(k).D), 2)
            MySL1(k).Ixx = Math.Round((MySL1(k).Bf * MySL1(k).D ^ 3 / 12), 2)

            TXT_Afix.Text = MySL1(k).A

            MySL1(k).W = MySL1(k).A * GeneralInfo.ConvDX ^ 2 * Concrete(MySL1(k).ConcMatIndex).g
            MySL1(k).W = Math.Round(MySL1(k).W, 3)
            TXT_Wload.Text = MySL1(k).W
        End If

        If MySL1(k).IsTbeam = True Then
            If MySL1(k).D < MySL1(k).Tf Then
                MySL1(k).Tf = MySL1(k).D
                MySL1(k).Tw = 0.0#
            End If
            MySL1(k).Tw = MySL1(k).D - MySL1(k).Tf
        End If
        ' These are refreshed for every shape; for the custom shape they show the stored values
        ' unchanged.
        TXT_tf.Text = MySL1(k).Tf
        TXT_Ixx.Text = MySL1(k).Ixx
        TXT_Afix.Text = MySL1(k).A

        Try
            Calc_SlabCapacities(MySL1(k), k)
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Applies the same checks as for the area: the depth must be present, numeric and not
    ''' negative.
    ''' </summary>
    Private Sub TXT_D_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_D.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
End Class
