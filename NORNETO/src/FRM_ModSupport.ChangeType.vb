' Shows or hides the support-type controls on this form and decides which of them can be used.
' Ticking CHK_ChangeType enables and shows the six support radio buttons and four panels. Each
' selected type's own option controls are shown whether or not the box is ticked. RB_PrestFromTo
' enables or disables the two text boxes TXT_Pr1 and TXT_Pr2.
Partial Public Class FRM_ModSupport
    Inherits System.Windows.Forms.Form

    Private Sub CHK_ChangeType_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CHK_ChangeType.CheckedChanged
        RB_Fixed.Enabled = CHK_ChangeType.Checked
        RB_Slab.Enabled = CHK_ChangeType.Checked
        RB_Spring.Enabled = CHK_ChangeType.Checked
        RB_Strut.Enabled = CHK_ChangeType.Checked
        RB_Tieback.Enabled = CHK_ChangeType.Checked
        RB_Raker.Enabled = CHK_ChangeType.Checked

        Dim Recheck As Boolean = False
        RB_Fixed.Visible = CHK_ChangeType.Checked
        RB_Slab.Visible = CHK_ChangeType.Checked
        RB_Spring.Visible = CHK_ChangeType.Checked
        RB_Strut.Visible = CHK_ChangeType.Checked
        RB_Tieback.Visible = CHK_ChangeType.Checked
        RB_Raker.Visible = CHK_ChangeType.Checked

        ' This runs after all six buttons were hidden, so the checked type's button is shown
        ' again. That type stays visible even when CHK_ChangeType is unticked.
        If RB_Fixed.Checked Then
            RB_Fixed.Visible = True
        End If
        ' Each type's extra controls depend only on that type's button, not on CHK_ChangeType. For
        ' example, SLAB_EffectI and DRP_MomentConnect appear only while RB_Slab is checked.
        If RB_Slab.Checked Then
            RB_Slab.Visible = True
            SLAB_EffectI.Visible = True
            DRP_MomentConnect.Visible = True
        Else
            SLAB_EffectI.Visible = False
            DRP_MomentConnect.Visible = False
        End If
        If RB_Spring.Checked Then
            RB_Spring.Visible = True
            CHK_NonLinear.Visible = True
        Else
            CHK_NonLinear.Visible = False
        End If
        If RB_Strut.Checked Then
            RB_Strut.Visible = True
            CHK_AllowTension.Visible = True
        Else
            CHK_AllowTension.Visible = False
        End If
        If RB_Tieback.Checked Then
            RB_Tieback.Visible = True
            CHK_IsHelical.Visible = True
        Else
            CHK_IsHelical.Visible = False
        End If
        If RB_Raker.Checked Then
            RB_Raker.Visible = True
        End If

        Panel2.Visible = CHK_ChangeType.Checked
        Panel3.Visible = CHK_ChangeType.Checked
        Panel4.Visible = CHK_ChangeType.Checked
        Panel5.Visible = CHK_ChangeType.Checked

        ' This overrides the enabling above. When MySP.WallIndexEnd is 1, MySP.WallIndex is 0 and
        ' slab, strut or tieback is selected, the raker, fixed and spring buttons stay disabled.
        If MySP.WallIndexEnd = 1 And MySP.WallIndex = 0 Then
            If RB_Slab.Checked Then Recheck = True
            If RB_Strut.Checked Then Recheck = True
            If RB_Tieback.Checked Then Recheck = True

            If Recheck Then
                RB_Raker.Enabled = False
                RB_Fixed.Enabled = False
                RB_Spring.Enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' The two text boxes accept input only while RB_PrestFromTo is selected.
    ''' </summary>
    Private Sub RB_PrestFromTo_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RB_PrestFromTo.CheckedChanged
        TXT_Pr1.Enabled = RB_PrestFromTo.Checked
        TXT_Pr2.Enabled = RB_PrestFromTo.Checked
    End Sub

    Private Sub FRM_ModSupport_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub BTN_wl_ApplyToAll_Click(sender As System.Object, e As System.EventArgs)
    End Sub

End Class
