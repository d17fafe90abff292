' Event handlers for the wall form's pile-offset group, the channel and double-channel controls,
' the menus that set passive, active and water widths, and the wall-type gallery. Most handlers
' read or write the wall at MyW1(nLST), so nLST must already point at the wall chosen in LST. Each
' numeric text box has a pair of handlers: Validating checks the number and cancels with an
' ErrorProvider message, and Validated then clears the mark and stores the value on the wall. The
' width menus share one set of handlers, and each item's Tag carries a multiplier or a negative
' code. Picking a gallery item copies that type's settings from Wtypes1 into the wall and
' refreshes the form while InitVals is True.
Imports CBIOS4NET

Imports NORNETO.TextFileReaderModule
Imports NORNETO.CGS4
Imports NORNETO.MODmain
Imports NORNETO.MODprojectInfo
Imports NORNETO.CRS4
Imports NORNETO.MOD_DesignSections
Imports NORNETO.MODstrutNodes
Imports NORNETO.MOD_ExpLateralDistribution
Imports NORNETO.ModSupports
Partial Public Class FRM_Wall


    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stores the rigid-behavior flag on the selected wall and redraws the group, so the
    ''' stiffness-factor box is enabled only while the flag is on.
    ''' </summary>
    Private Sub CHK_PileOffsetRigidBehavior_Clicked(sender As Object, e As EventArgs) Handles CHK_PileOffsetRigidBehavior.Click
        Dim ii As Integer


        Try
            ii = LST.SelectedIndex
        Catch ex As Exception
        End Try
        ' With no selection, SelectedIndex is -1 and this turns it into 0, so the first wall gets
        ' the change.
        ii = Math.Max(ii, 0)
        MyW1(ii).PileOffsetRigidBehavior = CHK_PileOffsetRigidBehavior.Checked

        UpdatePileOffsetBox(MyW1(ii))
    End Sub
    ''' <summary>
    ''' Copies the wall's offset, its two flags and its stiffness factor into the controls, then
    ''' sets which of them can be edited. The handler for the rigid-behavior box listens to Click,
    ''' which setting Checked in code does not raise, so this refresh does not call it again.
    ''' </summary>
    Private Sub UpdatePileOffsetBox(ByRef W1 As Wall)
        TXT_PileOffset.Text = W1.PileOffset
        CHK_UsePileOffset.Checked = W1.UsePileOffset
        CHK_PileOffsetRigidBehavior.Checked = W1.PileOffsetRigidBehavior
        TXT_PileOffsetFactor.Text = W1.PileOffsetStiffnessFactor

        ' Wall types 0 and 3 are the only ones that enable the group. Inside it, the offset box
        ' follows UsePileOffset, and the factor box needs both UsePileOffset and
        ' PileOffsetRigidBehavior.
        If (W1.WallType = 0) Or (W1.WallType = 3) Then
            GRB_PileOffset.Enabled = True
            If W1.UsePileOffset Then
                TXT_PileOffset.Enabled = True
                CHK_PileOffsetRigidBehavior.Enabled = True
                TXT_PileOffsetFactor.Enabled = W1.PileOffsetRigidBehavior
            Else
                TXT_PileOffset.Enabled = False
                CHK_PileOffsetRigidBehavior.Enabled = False
                TXT_PileOffsetFactor.Enabled = False
            End If

            ' The early return keeps the group-wide disable at the end from applying to types 0
            ' and 3.
            Return
        End If
        'offset and rigid correction factor
        If W1.UsePileOffset Then
            TXT_PileOffset.Enabled = True
            CHK_PileOffsetRigidBehavior.Enabled = True
            TXT_PileOffsetFactor.Enabled = W1.PileOffsetRigidBehavior
        Else
            TXT_PileOffset.Enabled = False
            CHK_PileOffsetRigidBehavior.Enabled = False
            TXT_PileOffsetFactor.Enabled = False
        End If
        GRB_PileOffset.Enabled = False
    End Sub

    ''' <summary>
    ''' Runs only when Validating did not cancel, and clears any error mark left by an earlier
    ''' failed entry.
    ''' </summary>
    Private Sub TXT_PileOffsetFactor_Validated(sender As Object, e As System.EventArgs) _
        Handles TXT_PileOffsetFactor.Validated
        ErrorProvider1.SetError(CType(sender, Control), "")
        Dim NewString As String, ii As Integer
        NewString = sender.text
    End Sub
    ''' <summary>
    ''' The factor is a percentage from 0 to 100 inclusive. For example, 100 passes, while 100.5 or
    ''' -1 is rejected with its message, and text that is not a number fails in ValidateNumber or
    ''' CDbl.
    ''' </summary>
    Private Sub TXT_PileOffsetFactor_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) _
        Handles TXT_PileOffsetFactor.Validating
        Try


            ValidateNumber(sender)  'validate again
            Dim tempNval As Double = CDbl(sender.Text)
            If tempNval < 0 Then Throw New Exception("Enter a positive value")
            If tempNval > 100 Then Throw New Exception("Must be smaller or equal than 100%")
        Catch ex As Exception
            ' Cancelling keeps the focus in the box and stops Validated from running, so a
            ' rejected value never reaches the wall.
            e.Cancel = True
            ErrorProvider1.SetError(CType(sender, Control), ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Writes the offset to the wall at nLST, not at LST.SelectedIndex, and repaints the form so
    ''' the drawing shows the new value.
    ''' </summary>
    Private Sub TXT_PileOffset_Validated(sender As Object, e As System.EventArgs) _
       Handles TXT_PileOffset.Validated
        ErrorProvider1.SetError(CType(sender, Control), "")
        Dim NewString As String, ii As Integer
        NewString = sender.text
        Dim tempN As Double = CDbl(sender.Text)
        Dim oldN As Double = MyW1(nLST).PileOffset
        If Not (tempN = MyW1(nLST).PileOffset) Then
            MyW1(nLST).PileOffset = tempN
        End If
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Zero is accepted here, unlike a negative offset, so an offset of 0 is a valid entry.
    ''' </summary>
    Private Sub TXT_PileOffset_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) _
      Handles TXT_PileOffset.Validating
        Try
            ValidateNumber(sender)  'validate again
            Dim tempN As Double = CDbl(sender.Text)

            If tempN < 0 Then Throw New Exception("Value must be zero or positive")

            Dim v1 As Double = 0

            v1 = CDbl(TXT_PileOffset.Text)

        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(CType(sender, Control), ex.Message)
        End Try

    End Sub

    Private Sub CHK_TreatAsSlab_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_TreatAsSlab.CheckedChanged

    End Sub


    ''' <summary>
    ''' The value becomes ChannelOffset, the gap added between the two channels in the
    ''' double-channel width 2*bf + ChannelOffset used by the width menus below.
    ''' </summary>
    Private Sub TXT_Channel_s_Validated(sender As Object, e As System.EventArgs) _
         Handles TXT_Channels_s.Validated
        ErrorProvider1.SetError(CType(sender, Control), "")
        Dim NewString As String, ii As Integer
        NewString = sender.text
        Dim tempN As Double = CDbl(sender.Text)
        Dim oldN As Double = MyW1(nLST).ChannelOffset
        If Not (tempN = MyW1(nLST).ChannelOffset) Then
            MyW1(nLST).ChannelOffset = tempN
        End If
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Same rule as the pile offset: zero or positive, with anything else cancelled and marked.
    ''' </summary>
    Private Sub TXT_Channel_S_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) _
     Handles TXT_Channels_s.Validating
        Try
            ValidateNumber(sender)  'validate again
            Dim tempN As Double = CDbl(sender.Text)

            If tempN < 0 Then Throw New Exception("Value must be zero or positive")

            Dim v1 As Double = 0

            v1 = CDbl(TXT_Channels_s.Text)

        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(CType(sender, Control), ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Checking the box makes the beam a channel and clears the pipe and beam flags, while
    ''' unchecking it makes the beam a plain beam again and hides every channel control. With
    ''' AutoCheck, CheckedChanged runs before Click, so a check first shows all channel controls and
    ''' the call below then narrows the spacing row to the double-channel setting.
    ''' </summary>
    Private Sub CHK_IsChannel_Click(sender As Object, e As EventArgs) Handles CHK_IsChannel.Click
        MyW1(nLST).Beam.IsChannel = CHK_IsChannel.Checked
        If CHK_IsChannel.Checked Then
            MyW1(nLST).Beam.IsPipe = False
            MyW1(nLST).Beam.IsBeam = False
            EnableDoubleChannelItems(MyW1(nLST).UseDoubleChannel)
        Else
            MyW1(nLST).Beam.IsBeam = True
            EnableChannelItems(False)

        End If
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Only stores the flag, because CheckedChanged already shows or hides the spacing row.
    ''' </summary>
    Private Sub CHK_UseDoubleChannel_Click(sender As Object, e As EventArgs) Handles CHK_UseDoubleChannel.Click
        MyW1(nLST).UseDoubleChannel = CHK_UseDoubleChannel.Checked
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' After the channel controls are shown or hidden, both section combo boxes are reloaded from
    ''' the metric steel database and filtered by the channel flag. The reload is skipped when the
    ''' selected wall's beam is a pipe.
    ''' </summary>
    Private Sub CHK_IsChannel_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_IsChannel.CheckedChanged
        EnableChannelItems(CHK_IsChannel.Checked)
        Try
            Dim CHKval As Boolean = False
            Dim CHK_IsBeam1 As Boolean = False
            ' CHK_IsBeam1 is False in both branches, so only CHKval depends on the box.
            If CHK_IsChannel.Checked Then
                CHKval = True
                CHK_IsBeam1 = False
            Else
                CHKval = CHKval
            End If
            If MyW1(LST.SelectedIndex).Beam.IsPipe Then Return
            UpdateBeamListFromDataBase(CBX_SoldierPile1, DesignSections(nDesignSection).SizeStandard, ReadMetricSteelMemberDatabase, CHKval, CHK_IsBeam1)

            UpdateBeamListFromDataBase(CBX_SteelSection, DesignSections(nDesignSection).SizeStandard, ReadMetricSteelMemberDatabase, CHKval, CHK_IsBeam1)
        Catch ex As Exception
        End Try

    End Sub

    Private Sub CHK_UseDoubleChannel_CheckedChanged(sender As Object, e As EventArgs) _
     Handles CHK_UseDoubleChannel.CheckedChanged

        EnableDoubleChannelItems(CHK_UseDoubleChannel.Checked)

    End Sub
    ''' <summary>
    ''' Shows or hides the double-channel checkbox together with the spacing box and its two labels.
    ''' </summary>
    Sub EnableChannelItems(ByRef tempB As Boolean)
        CHK_UseDoubleChannel.Visible = tempB
        TXT_Channels_s.Visible = tempB
        LAB_DX50.Visible = tempB
        Label78.Visible = tempB

    End Sub
    ''' <summary>
    ''' Toggles only the spacing box and its labels, leaving the double-channel checkbox as it is.
    ''' </summary>
    Sub EnableDoubleChannelItems(ByRef tempB As Boolean)
        TXT_Channels_s.Visible = tempB
        LAB_DX50.Visible = tempB
        Label78.Visible = tempB

    End Sub


    Private Sub CHK_SP_ClaysIgnore_Click(sender As Object, e As EventArgs) Handles CHK_SP_ClaysIgnore.Click
        Try

            ' nLST is updated from the list first, so this handler and later ones that use nLST
            ' all act on this wall.
            nLST = LST.SelectedIndex
            MyW1(nLST).SP_ClaysIgnore = CHK_SP_ClaysIgnore.Checked
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Each menu item's Tag is a multiple of the wall width W. A negative Tag means the full
    ''' spacing S, and every result is capped at S and rounded to 3 decimals. For example, with
    ''' W=0.6 and S=2.0, Tag 2.5 gives 1.5, while Tag 3.5 gives 2.1, which is capped to 2.0.
    ''' </summary>
    Private Sub SpassiveSWallToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Spassive25DSwallToolStripMenuItem.Click, Spassive20DSwallToolStripMenuItem.Click, Spassive3XDSWallToolStripMenuItem.Click, SpassiveSWallToolStripMenuItem.Click
        Try

            Dim oldValue As Double = MyW1(nLST).Spass
            Dim maxValue As Double = MyW1(nLST).S
            Dim newValue As Double = oldValue
            Dim newValue2 As Double

            newValue2 = CDbl(sender.Tag)
            If newValue2 < 0 Then
                newValue = maxValue
            Else
                newValue = newValue2 * MyW1(nLST).W
                newValue = Math.Min(newValue, maxValue)
            End If
            MyW1(nLST).Spass = Math.Round(newValue, 3)
            TXT_Spas.Text = MyW1(nLST).Spass
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Maps the wall type to three visibility flags: tempBD for the items that are multiples of W,
    ''' tempBF for the items that are multiples of the flange width, and tempB for the item that
    ''' copies the passive width. Type 0 picks W multiples when reinforced and flange multiples
    ''' otherwise. Types 1, 2 and 4 show neither group. Any type not listed keeps all three locals
    ''' at their default False.
    ''' </summary>
    Private Sub EnablePassiveStools(ByRef MyW As Wall)
        Dim Tempb As Boolean
        Dim Tempbd As Boolean
        Dim Tempbf As Boolean
        Select Case MyW.WallType
            Case 0
                Tempbd = MyW.UseReinforcement
                Tempbf = Not (Tempbd)
                Tempb = True
            Case 3, 5, 7
                Tempbd = True
                Tempbf = False
                Tempb = True
            Case 1, 2, 4
                Tempb = True

                Tempbd = False
                Tempbf = False
        End Select
        EnablePassiveStools(Tempbd, Tempb, Tempbf)
    End Sub

    ''' <summary>
    ''' Applies the three flags to the menu items of both context menus, the passive one and the
    ''' active one.
    ''' </summary>
    Private Sub EnablePassiveStools(ByVal tempBD As Boolean, ByVal tempB As Boolean, ByVal tempBF As Boolean)
        Spassive20DSwallToolStripMenuItem.Visible = tempBD
        Spassive25DSwallToolStripMenuItem.Visible = tempBD
        Spassive3XDSWallToolStripMenuItem.Visible = tempBD
        Sact_10Swall.Visible = tempBD
        Sact_15Swall.Visible = tempBD
        Sact_20Swall.Visible = tempBD
        Sact_25Swall.Visible = tempBD
        Sact_30Swall.Visible = tempBD


        Sactive10BfSWallToolStripMenuItem.Visible = tempBF
        Sactive20BfSwallToolStripMenuItem.Visible = tempBF
        Sactive30BfSwallToolStripMenuItem.Visible = tempBF
        Spassive10BfSwallToolStripMenuItem.Visible = tempBF
        Spassive20BfSwallToolStripMenuItem.Visible = tempBF
        Spassive25BfSwallToolStripMenuItem.Visible = tempBF
        Spassive30BfSwallToolStripMenuItem.Visible = tempBF

        Sact_Spass.Visible = tempB
    End Sub


    ''' <summary>
    ''' Sets the active width from the Tag: -1 means the full spacing S, -2 copies the current
    ''' passive width Spass, and any other value is a multiple of W capped at S. For example, Tag -2
    ''' with Spass 1.2 gives Sact 1.2, and Tag 1.5 with W 0.6 gives 0.9.
    ''' </summary>
    Private Sub Sact_Swall_Click(sender As Object, e As EventArgs) _
        Handles Sact_Spass.Click, Sact_30Swall.Click, Sact_25Swall.Click, Sact_20Swall.Click,
        Sact_15Swall.Click, Sact_10Swall.Click, Sact_Swall.Click

        Try


            Dim oldValue As Double = MyW1(nLST).Spass
            Dim oldValue2 As Double = MyW1(nLST).Sact
            Dim maxValue As Double = MyW1(nLST).S
            Dim newValue As Double = oldValue2
            Dim newValue2 As Double

            newValue2 = CDbl(sender.Tag)
            If newValue2 = -1 Then
                newValue = maxValue
            ElseIf newValue2 = -2 Then
                newValue = oldValue
            Else
                newValue = newValue2 * MyW1(nLST).W
                newValue = Math.Min(newValue, maxValue)
            End If
            MyW1(nLST).Sact = Math.Round(newValue, 3)
            TXT_Sact.Text = MyW1(nLST).Sact
        Catch ex As Exception
        End Try
    End Sub

    Private Sub BTN_Spass_Click(sender As Object, e As EventArgs) Handles BTN_Spass.Click

        ' Adds up the Left and Top of each nested container plus 25 pixels. Show(Me, x, y) takes
        ' coordinates relative to the form, so the menu opens near the button.
        Dim Xx As Integer = TabControl2.Left + Panel4.Left + EfgGroupBox5.Left + BTN_Spass.Left + 25
        Dim Yy As Integer = TabControl2.Top + Panel4.Top + EfgGroupBox5.Top + BTN_Spass.Top + 25
        CNTM_Spass.Show(Me, Xx, Yy)

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim Xx As Integer = TabControl2.Left + Panel4.Left + EfgGroupBox5.Left + Button2.Left + 25
        Dim Yy As Integer = TabControl2.Top + Panel4.Top + EfgGroupBox5.Top + Button2.Top + 25
        CNTM_Sact.Show(Me, Xx, Yy)

    End Sub

    ''' <summary>
    ''' The base width is bf converted with ConvDX and rounded to RoundDX decimals. A double channel
    ''' uses 2*bf + ChannelOffset, and a single pipe uses D. The base is multiplied by the Tag,
    ''' capped at S and rounded to 3 decimals. For example, with bf 0.2, offset 0.1, ConvDX 1 and
    ''' double channel, the base is 0.5; Tag 2 gives 1.0, which becomes 0.8 if S is 0.8.
    ''' </summary>
    Private Sub Sactive10BfSWallToolStripMenuItem_Click(sender As Object, e As EventArgs) _
        Handles Sactive10BfSWallToolStripMenuItem.Click, Sactive20BfSwallToolStripMenuItem.Click,
        Sactive30BfSwallToolStripMenuItem.Click

        Try

            Dim oldValue As Double = MyW1(nLST).Spass
            Dim oldValue2 As Double = MyW1(nLST).Sact
            Dim maxValue As Double = MyW1(nLST).S
            Dim newValue As Double = oldValue2
            Dim newValue2 As Double

            newValue2 = CDbl(sender.Tag)
            oldValue2 = Math.Round(MyW1(nLST).Beam.bf * GeneralInfo.ConvDX, GeneralInfo.RoundDX)
            ' The double-channel test comes first, so a pipe's D is used only when the wall is not
            ' a double channel.
            If MyW1(nLST).UseDoubleChannel Then
                oldValue2 = Math.Round((2 * MyW1(nLST).Beam.bf + MyW1(nLST).ChannelOffset) * GeneralInfo.ConvDX, GeneralInfo.RoundDX)
            Else
                If MyW1(nLST).Beam.IsPipe Then
                    oldValue2 = Math.Round(MyW1(nLST).Beam.D * GeneralInfo.ConvDX, GeneralInfo.RoundDX)
                End If
            End If
            newValue = newValue2 * oldValue2
            newValue = Math.Min(newValue, maxValue)
            MyW1(nLST).Sact = Math.Round(newValue, 3)
            TXT_Sact.Text = MyW1(nLST).Sact
        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Works the same way as the active flange menu above, but writes the result to the passive
    ''' width Spass.
    ''' </summary>
    Private Sub Spassive30BfSwallToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles _
            Spassive30BfSwallToolStripMenuItem.Click, Spassive25BfSwallToolStripMenuItem.Click, Spassive20BfSwallToolStripMenuItem.Click, Spassive10BfSwallToolStripMenuItem.Click

        Try

            Dim oldValue As Double = MyW1(nLST).Spass
            Dim oldValue2 As Double = MyW1(nLST).Sact
            Dim maxValue As Double = MyW1(nLST).S
            Dim newValue As Double = oldValue
            Dim newValue2 As Double

            newValue2 = CDbl(sender.Tag)
            oldValue2 = Math.Round(MyW1(nLST).Beam.bf * GeneralInfo.ConvDX, GeneralInfo.RoundDX)
            If MyW1(nLST).UseDoubleChannel Then
                oldValue2 = Math.Round((2 * MyW1(nLST).Beam.bf + MyW1(nLST).ChannelOffset) * GeneralInfo.ConvDX, GeneralInfo.RoundDX)
            Else
                If MyW1(nLST).Beam.IsPipe Then
                    oldValue2 = Math.Round(MyW1(nLST).Beam.D * GeneralInfo.ConvDX, GeneralInfo.RoundDX)
                End If
            End If
            newValue = newValue2 * oldValue2
            newValue = Math.Min(newValue, maxValue)
            MyW1(nLST).Spass = Math.Round(newValue, 3)
            TXT_Spas.Text = MyW1(nLST).Spass
        Catch ex As Exception
        End Try
    End Sub


    Private Sub BTN_WhatIs_Spas_Click(sender As Object, e As EventArgs) Handles BTN_WhatIs_Spas.Click
        Dim MyFRM As New FRM_Wall_HelpPassiveWidths
    End Sub

    ''' <summary>
    ''' Opens the water-width menu at the button, using the same container offsets as the other two
    ''' menus.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim Xx As Integer = TabControl2.Left + Panel4.Left + EfgGroupBox5.Left + Button3.Left + 25
        Dim Yy As Integer = TabControl2.Top + Panel4.Top + EfgGroupBox5.Top + Button3.Top + 25
        CNTM_Swater.Show(Me, Xx, Yy)

    End Sub

    ''' <summary>
    ''' Unreinforced walls take the water width from the section. A pipe uses D, and a channel uses
    ''' bf or, for a double channel, 2*bf + ChannelOffset. The channel check runs after the pipe
    ''' check, so it wins if both flags are set. The result is rounded to 2 decimals, not 3 as for
    ''' Sact and Spass. Reinforced walls use W instead.
    ''' </summary>
    Private Sub FlangeSizeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FlangeSizeToolStripMenuItem.Click
        Dim temp As Double
        Dim tm As Double = MyW1(nLST).W

        If Not MyW1(nLST).UseReinforcement Then
            temp = MyW1(nLST).Beam.bf * GeneralInfo.ConvDX
            If MyW1(nLST).Beam.IsPipe Then temp = MyW1(nLST).Beam.D * GeneralInfo.ConvDX
            If MyW1(nLST).Beam.IsChannel Then
                temp = MyW1(nLST).Beam.bf * GeneralInfo.ConvDX
                If MyW1(nLST).UseDoubleChannel Then temp = (2 * MyW1(nLST).Beam.bf + MyW1(nLST).ChannelOffset) * GeneralInfo.ConvDX

            End If

            MyW1(nLST).Swater = Math.Round(temp, 2)


        Else
            MyW1(nLST).Swater = MyW1(nLST).W
        End If
        TXT_Swater.Text = MyW1(nLST).Swater
    End Sub

    ''' <summary>
    ''' Sets the water width straight to the wall width W.
    ''' </summary>
    Private Sub PileDiameterToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PileDiameterToolStripMenuItem.Click
        MyW1(nLST).Swater = MyW1(nLST).W


        TXT_Swater.Text = MyW1(nLST).Swater
    End Sub

    ''' <summary>
    ''' Sets the water width to the spacing S, for continuous walls.
    ''' </summary>
    Private Sub WallSpacingcontinuousWallsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles WallSpacingcontinuousWallsToolStripMenuItem.Click
        MyW1(nLST).Swater = MyW1(nLST).S


        TXT_Swater.Text = MyW1(nLST).Swater
    End Sub

    ''' <summary>
    ''' Finds the selected item's position by its tooltip text, and the first match wins. That
    ''' position also indexes Wtypes1, so the gallery items and Wtypes1 must be in the same order.
    ''' With no list selection, the change goes to wall 0.
    ''' </summary>
    Private Sub GAL_WallType_SelectedItemChanged(sender As Object, e As Elegant.Ui.GallerySelectedItemChangedEventArgs) Handles GAL_SoldierPiles.SelectedItemChanged
        Dim WallTypeChanged As Boolean
        Try


            Dim tempV1 As String = sender.SelectedItem.TooltipText.ToString
            Dim tempV2 As String = sender.SelectedItem.CategoryName.ToString
            Dim ii As Integer

            For ii = 0 To GAL_SoldierPiles.Items.Count - 1

                If tempV1 = GAL_SoldierPiles.Items(ii).TooltipText.ToString() Then
                    Dim Index1 = ii
                    Dim Index2 = LST.SelectedIndex


                    Index2 = Math.Max(Index2, 0)


                    ' The wall types are compared before PassSettingsToWall receives the wall, and
                    ' AutoDimensionWall runs only when the numeric WallType differs.
                    If Not MyW1(Index2).WallType = Wtypes1(Index1).WallType Then
                        WallTypeChanged = True
                    End If

                    Wtypes1(Index1).PassSettingsToWall(MyW1(Index2))
                    MyW1(Index2).WallTypeClassIndex = Index1
                    ' InitVals stays True while the form is refreshed from the wall. It is reset
                    ' after the Try block, so it returns to False even when an exception is
                    ' caught.
                    InitVals = True
                    If WallTypeChanged Then AutoDimensionWall(Wtypes1(Index1).WallType, MyW1(Index2), False)

                    UpdateMyWallForm(MyW1(Index2))

                    TXT_WallType.Text = Wtypes1(Index1).Describe
                    ' A steel pipe with a wall thickness tP of zero or less switches to custom
                    ' pipe entry and moves the focus to the thickness box on the steel-pipe tab.
                    If Wtypes1(Index1).UsesSteelBeam And Wtypes1(Index1).IsSteelPipe Then
                        If MyW1(Index2).Beam.tP <= 0 Then
                            MyW1(Index2).PipeIsCustom = True
                            RB_PipeType_0.Checked = True
                            TabControl2.SelectTab(TabPageSP)
                            TXT_Pipe_Tp.Focus()
                        End If
                    End If

                    Exit For

                End If


            Next
        Catch ex As Exception
        End Try
        InitVals = False
    End Sub
    Private Sub GAL_WallType_ItemClick(sender As Object, e As Elegant.Ui.GalleryItemClickEventArgs) Handles GAL_SoldierPiles.ItemClick
        Dim tempV1 As String
        Dim tempV2 As String
        Dim ii, III As Integer
        III = LST.SelectedIndex
        Try

            tempV1 = e.Item.TooltipText.ToString
            tempV2 = e.Item.CategoryName.ToString
            For ii = 0 To GAL_SoldierPiles.Items.Count - 1

                If tempV1 = GAL_SoldierPiles.Items(ii).TooltipText.ToString() Then
                    Dim Index1 = ii

                    Exit For

                End If
            Next
        Catch ex As Exception

        End Try

    End Sub

    'Show Panels, Images and Toolstrip Items according to settings
    Private Sub ShowHidePanelsAndItemsFromWallClass(ByRef W As WallTypeClass)
        ' Every visibility setting here comes from the WallTypeClass flags. The whole body is in
        ' one Try, so an exception stops the settings that come after it.
        Try
            PAN_ConcreteMat.Visible = W.UsesConcreteMAT

            PAN_RebarMAT.Visible = W.UsesRebarMAT
            GRB_Steel2.Visible = W.UsesSteelMAT

            ' The concrete group is hidden only when the type uses neither concrete nor rebar
            ' material.
            If Not W.UsesConcreteMAT And Not W.UsesRebarMAT Then
                GRB_Conc2.Visible = False
            Else
                GRB_Conc2.Visible = True
            End If
            If W.IsCustom Then
                EfgGroupBox6.Visible = False
                GRB_UserBeams.Left = 5
                GRB_UserBeams.Top = 5
            Else
                EfgGroupBox6.Visible = True
            End If
            'Rectangular concrete in soldier piles sheet pile cases
            If W.IsReinforcedConcrete And W.ConcreteIsRect Then
                PAN_ConcreteRect.Visible = True
            Else
                PAN_ConcreteRect.Visible = False

            End If
            GRB_PileOffset.Visible = W.EnableOffsetPiles
            GRB_PileOffset.Enabled = W.EnableOffsetPiles
            CHK_UsePileOffset.Enabled = W.EnableOffsetPiles
            CHK_FillConc.Visible = W.ShowFillWithConcrete
            CHK_FillConc.Enabled = W.EnableFillWithConcrete

            GRB_PipeConcreteEffective.Visible = W.ShowConcreteEffective

            ' The cover panel is shown only when the type is a steel pipe and FillWithConcrete is
            ' set.
            PAN_SPcover.Visible = W.IsSteelPipe
            If Not W.FillWithConcrete Then PAN_SPcover.Visible = False
            PAN_SheetPile.Visible = W.IsSheetPile
            PAN_SteelBeam.Visible = W.UsesSteelBeam

            ' ImageIndex points into the gallery items, so it must be a valid gallery position.
            PBX_WallType.Image = GAL_SoldierPiles.Items(W.ImageIndex).Image


            GRB_PipeConcreteEffective.Visible = W.ShowConcreteEffective

            'steel beam section panel
            If W.UsesSteelBeam Then
                PICB_Steel_Ibeam.Visible = W.IsSteelBeam
                PICB_Steel_Channel.Visible = W.IsSteelChannel
                PICB_Steel_Pipe.Visible = W.IsSteelPipe
                CHK_PipesIncludeConcreteCap.Visible = False
                If W.IsSteelPipe Then
                    GRB_PipeOptions.Visible = True
                    GRB_SteelBeamSec.Visible = False
                    CHK_PipesIncludeConcreteCap.Visible = W.ShowConcreteEffective
                    If Not W.ShowFillWithConcrete Then CHK_PipesIncludeConcreteCap.Visible = False
                Else
                    GRB_SteelBeamSec.Visible = True
                    GRB_PipeOptions.Visible = False
                End If
                If W.IsSteelChannel Then
                    ' The double-channel options group appears only for channel types that are
                    ' also double channels.
                    GRB_DoubleChannelOptions.Visible = W.IsDoubleSteelChannel
                Else
                    GRB_DoubleChannelOptions.Visible = False
                End If
            Else
                GRB_PipeOptions.Visible = False
                GRB_DoubleChannelOptions.Visible = False
            End If
            EfgGroupBox9.Visible = W.EnableSoldierPileEffects
            ' The rebar groups change only for reinforced-concrete types, where plain concrete
            ' hides them. For other types they keep their previous visibility.
            If W.IsReinforcedConcrete Then
                If W.IsPlainConcrete Then
                    GRB_Rebar1.Visible = False
                    EfgGroupBox7.Visible = False
                    EfgGroupBox8.Visible = False
                Else
                    GRB_Rebar1.Visible = True
                    EfgGroupBox7.Visible = True
                    EfgGroupBox8.Visible = True
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub
End Class
