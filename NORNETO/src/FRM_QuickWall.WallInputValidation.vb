' Validates and applies the quick wall form's inputs. Each text box has a Validating handler that
' checks the entry; a failure sets e.Cancel and shows the message through ErrorProvider1. The
' matching Validated handler clears the error and copies the text into the shared Wtemp wall
' record. Changing or leaving the wall combo reloads Wtemp and Rtemp through GetWall, updates the
' wall-type picture, and recomputes the equivalent thickness label when needed. The section data
' button opens an editor and rebuilds the list. Most steps sit in their own empty Try blocks, so a
' failing step is skipped silently and the later ones still run.
Imports DEEPEX.Windows.APIs
Imports NORNETO.MOD_parameters
Imports NORNETO.ModMain
Imports Elegant.Ui
Imports System.io

Partial Public Class FRM_QuickWall
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Runs the same reload sequence as CBX_WALL_SelectedValueChanged when focus leaves the combo.
    ''' Wtemp is read by every later step, so GetWall must run first.
    ''' </summary>
    Private Sub CBX_WALL_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBX_Wall.Validated
        Try
            ' An exception from GetWall is swallowed, and the picture and thickness steps then
            ' work on whatever Wtemp already held.
            Call GetWall(Wtemp, Rtemp, 0, 0, DesignSections(nDS), False)
        Catch ex As Exception
        End Try
        Try
            Call RB_WallType_CheckedChanged(Wtemp)
        Catch ex As Exception
        End Try

        Try
            ' The equivalent thickness is computed only for non-RT walls whose type is not 7.
            ' RB_WallType_CheckedChanged has already run, so for a type 6 wall this result
            ' overwrites the UserBeams(0).t value it may have put in LAB_EQT.
            If CHK_UseRT.Checked = False And Wtemp.WallType <> 7 Then
                Dim EQT As Double
                Dim Emat As Double
                Dim MatName As String
                Dim msg1 As String
                Try
                    ' MatName and Emat are declared unset here. They receive their values from
                    ' WINPARA_SetDefaultWallMaterial, and Emat is then passed to PAR_GEN_WALL_TH.
                    Call WINPARA_SetDefaultWallMaterial(Wtemp, MyWindex, MatName, Emat, Concrete, Steel)
                    EQT = PAR_GEN_WALL_TH(Wtemp, Emat, GeneralInfo.UnitSystem, GeneralInfo, msg1, " ")
                    ' The thickness is rounded to three decimals before implicit conversion to
                    ' text, for example 0.45678 shows as 0.457.
                    LAB_EQT.Text = Math.Round(EQT, 3)
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception

        End Try
        Dim myG As Graphics
        ' CreateGraphics returns a new Graphics object on each call, so it is disposed right after
        ' clearing. The clear blanks the old drawing at once, and Invalidate then schedules a
        ' repaint of the form.
        myG = Me.PIC_Draw1.CreateGraphics()
        myG.Clear(Me.PIC_Draw1.BackColor)
        myG.Dispose()
        Me.CBX_Wall.SelectedIndex = Me.CBX_Wall.SelectedIndex
        Invalidate()

    End Sub

    Private Sub CBX_WALL_SelectedIndex(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBX_Wall.SelectedIndexChanged

    End Sub


    ''' <summary>
    ''' Repeats the reload steps of CBX_WALL_Validated, then writes the selected item's text back to
    ''' the combo.
    ''' </summary>
    Private Sub CBX_WALL_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBX_Wall.SelectedValueChanged
        ' SelectedIndex must be 0 or more here. Items(-1) would throw outside any Try, and the
        ' exception would leave the handler.
        Dim index As Integer = Me.CBX_Wall.SelectedIndex
        Dim sel_item As String = Me.CBX_Wall.Items(index).ToString
        Try
            Call GetWall(Wtemp, Rtemp, 0, 0, DesignSections(nDS), False)
        Catch ex As Exception
        End Try
        Try
            Call RB_WallType_CheckedChanged(Wtemp)
        Catch ex As Exception
        End Try

        Try
            If CHK_UseRT.Checked = False And Wtemp.WallType <> 7 Then
                Dim EQT As Double
                Dim Emat As Double
                Dim MatName As String
                Dim msg1 As String
                Try
                    Call WINPARA_SetDefaultWallMaterial(Wtemp, MyWindex, MatName, Emat, Concrete, Steel)
                    EQT = PAR_GEN_WALL_TH(Wtemp, Emat, GeneralInfo.UnitSystem, GeneralInfo, msg1, " ")
                    LAB_EQT.Text = Math.Round(EQT, 3)
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception

        End Try


        Dim myG As Graphics
        myG = Me.PIC_Draw1.CreateGraphics()
        myG.Clear(Me.PIC_Draw1.BackColor)
        myG.Dispose()
        ' sel_item was captured before the reload, so the combo text shows the item that raised
        ' the event even if the reload changed the list state.
        Me.CBX_Wall.ValueMember = sel_item
        Me.CBX_Wall.Text = sel_item
        Invalidate()
    End Sub
    ''' <summary>
    ''' Chooses the PBX_WallType image from ImageList1 by WallType and the reinforcement flags. For
    ''' type 6 it hides the picture and sets LAB_EQT and EfgGroupBox7 instead. For type 5 the
    ''' current image is left unchanged.
    ''' </summary>
    Private Sub RB_WallType_CheckedChanged(ByRef MyW1 As Wall)

        If MyW1.WallType = 0 Then
            If MyW1.UseReinforcement = 0 Then
                PBX_WallType.Image = ImageList1.Images.Item(0)
            End If

            ' Nonzero flags count as True. For example, UseReinforcement = 1 with UsePlainConcrete
            ' = 0 selects image 9, and with UsePlainConcrete = 1 it selects image 10.
            If MyW1.UseReinforcement Then
                If MyW1.UsePlainConcrete = 0 Then
                    PBX_WallType.Image = ImageList1.Images.Item(9)
                Else
                    PBX_WallType.Image = ImageList1.Images.Item(10)
                End If
            Else
                ' The pipe images apply only to unreinforced type 0 walls, replacing the image 0
                ' set above: 13 when FillWConcrete is 0, 14 otherwise.
                If MyW1.Beam.IsPipe Then
                    If MyW1.FillWConcrete = 0 Then
                        PBX_WallType.Image = ImageList1.Images.Item(13)
                    Else
                        PBX_WallType.Image = ImageList1.Images.Item(14)
                    End If
                End If
            End If

        End If

        If MyW1.WallType = 1 Then
            PBX_WallType.Image = Me.ImageList1.Images.Item(1)
        End If

        If MyW1.WallType = 2 Then
            PBX_WallType.Image = Me.ImageList1.Images.Item(2)

            ' For type 2, image 2 is the unreinforced default. Reinforcement replaces it with 7
            ' (UsePlainConcrete = 0) or 11.
            If MyW1.UseReinforcement Then
                If MyW1.UsePlainConcrete = 0 Then
                    PBX_WallType.Image = Me.ImageList1.Images.Item(7)
                Else
                    PBX_WallType.Image = Me.ImageList1.Images.Item(11)
                End If
            End If
        End If

        If MyW1.WallType = 3 Then
            PBX_WallType.Image = Me.ImageList1.Images.Item(3)

            ' Type 3 follows the same pattern as type 2, using images 8 or 12 in place of 3.
            If MyW1.UseReinforcement Then
                If MyW1.UsePlainConcrete = 0 Then
                    PBX_WallType.Image = Me.ImageList1.Images.Item(8)
                Else
                    PBX_WallType.Image = Me.ImageList1.Images.Item(12)
                End If
            End If
        End If

        If MyW1.WallType = 4 Then
            PBX_WallType.Image = Me.ImageList1.Images.Item(4)
        End If

        If MyW1.WallType = 5 Then
            MyW1.WallType = 5
        End If

        If MyW1.WallType = 6 Then
            Me.PBX_WallType.Hide()

            ' When OptionEditWallElementB is False, the thickness of the first user beam is shown
            ' and the group box is locked. Otherwise the group box stays editable.
            If Not OptionEditWallElementB Then
                LAB_EQT.Text = Math.Round(MyW1.UserBeams(0).t, 3)
                EfgGroupBox7.Enabled = False
            Else
                EfgGroupBox7.Enabled = True
            End If

        Else

            ' Every type other than 6 reaches this branch. It restores the picture box and group
            ' box that an earlier type 6 selection may have hidden or disabled.
            Me.PBX_WallType.Visible = True
            EfgGroupBox7.Enabled = True
        End If

        If MyW1.WallType = 7 Then
            PBX_WallType.Image = Me.ImageList1.Images.Item(6)
        End If
        Invalidate()
    End Sub


    Private Sub TXT_Wnd_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Wnd.Validated
        ErrorProvider1.SetError(sender, "")
        Dim mytxt As String = sender.text
        ' Int truncates toward negative infinity, so an entry of 120.7 stores 120 nodes.
        Wtemp.Nd = Int(sender.Text)
    End Sub
    ''' <summary>
    ''' MyMax here is the minimum node count rather than a maximum. It is 100 by default and 60 when
    ''' stage 0 uses springs. It drops to 50 when springs are used, a right wall is enabled and
    ''' MyWall has at least two elements (upper bound above 0).
    ''' </summary>
    Private Sub TXT_Wnd_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Wnd.Validating
        Dim MyV As Integer
        Dim pwarning As String

        Dim MyMax As Integer = 100
        Try
            Call ValidatePositiveNumber(sender)
            ' The text is converted implicitly to Integer. Any conversion failure lands in the
            ' Catch and cancels validation.
            MyV = sender.text
            If DesignSections(nDS).Stages(0).UseSprings = True Then MyMax = 60
            If DesignSections(nDS).MyWall.GetUpperBound(0) > 0 And DesignSections(nDS).UseRightWall = True Then
                If DesignSections(nDS).Stages(0).UseSprings = True Then
                    MyMax = 50
                    Try
                        If DesignSections(nDS).Surcharges.GetUpperBound(0) > 0 Then MyMax = 50
                    Catch ex As Exception
                    End Try
                End If
            End If
            ' A low entry is replaced rather than rejected, because e.Cancel stays False. For
            ' example, with springs and a single wall, an entry of 40 warns and becomes 60, which
            ' Validated then stores.
            If MyV < MyMax Then
                pwarning = "Minimum value of wall nodes is " & MyMax
                MsgBox(pwarning, , "DEEP: WARNING")
                TXT_Wnd.Text = MyMax
            End If
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)

        End Try
    End Sub

    Private Sub TXT_DELTA_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Delta.Validated
        ErrorProvider1.SetError(sender, "")
        Dim mytxt As String = sender.text
        ' DELTA gets the text through implicit conversion, already checked as a positive number by
        ' the Validating handler.
        Wtemp.DELTA = sender.Text
    End Sub
    Private Sub TXT_DELTA_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Delta.Validating
        Dim Myv As Double
        Dim pwarning As String

        Dim MyMax As Integer = 100
        Try
            Call ValidatePositiveNumber(sender)
            ' Reading the text into a Double makes any text that fails conversion cancel
            ' validation as well.
            Myv = sender.text
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)

        End Try
    End Sub
    Private Sub TXT_TOP_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Top.Validated
        ErrorProvider1.SetError(sender, "")
        Dim mytxt As String = sender.text
        ' The new top elevation is stored in Wtemp, and Invalidate triggers a redraw that can show
        ' it.
        Wtemp.Top = sender.Text
        Invalidate()
    End Sub
    Private Sub TXT_TOP_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Top.Validating
        Try
            Call ValidateNumber(sender)

        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)

        End Try
    End Sub
    Private Sub TXT_Y_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Y.Validated
        ErrorProvider1.SetError(sender, "")
        Dim mytxt As String = sender.text
        Wtemp.Y = sender.Text
        Invalidate()
    End Sub

    Private Sub TXT_Y_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Y.Validating
        Try
            Call ValidateNumber(sender)

        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)

        End Try
    End Sub

    Private Sub TXT_Xwall_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Xwall.Validated
        ErrorProvider1.SetError(sender, "")
        Dim mytxt As String = sender.text
        Wtemp.X = sender.Text
        Invalidate()
    End Sub

    ''' <summary>
    ''' The wall x must stay a margin inside the project limits: 10 when UnitSystem is 1, 3 when it
    ''' is 2 or more. For example, with Left 0 and Right 200 in unit system 2, the accepted range is
    ''' 3 to 197. If UnitSystem is below 1, both limits stay 0 and only 0 passes.
    ''' </summary>
    Private Sub TXT_Xwall_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Xwall.Validating
        Try
            Dim x1 As Double
            Call ValidateNumber(sender)
            x1 = sender.text
            Dim xmax As Double
            Dim xmin As Double
            Dim mu As String
            Dim msg1 As String

            If GeneralInfo.UnitSystem = 1 Then
                xmax = DesignSections(nDS).ProjectInfo.Right - 10
                xmin = DesignSections(nDS).ProjectInfo.Left + 10
                mu = "10 ft"
            End If
            If GeneralInfo.UnitSystem >= 2 Then
                xmax = DesignSections(nDS).ProjectInfo.Right - 3
                xmin = DesignSections(nDS).ProjectInfo.Left + 3
                mu = "3 m"
            End If

            If x1 > xmax Or x1 < xmin Then
                msg1 = "Wall x must be within " & mu & " from left and right project limits "
                msg1 = msg1 & "You will have to readjust the project coordinates first to use this xWall."
                MsgBox(msg1, , "DEEP: X Coordinate Outside Range")
                ' The message box appears first. The throw then routes the same text to the Catch,
                ' which cancels and marks the field.
                Throw New Exception(msg1)
            Else
            End If

        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_PassEL_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_PassElev.Validated
        ErrorProvider1.SetError(sender, "")
        Dim mytxt As String = sender.text
        Wtemp.ELpass = sender.Text
    End Sub
    ''' <summary>
    ''' The passive cut-off elevation must lie between Top and Top minus wall length, both read from
    ''' their text boxes rather than from Wtemp. For example, Top 10 and length 25 allow -15 to 10,
    ''' with both ends included.
    ''' </summary>
    Private Sub TXT_PassEL_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_PassElev.Validating
        Try
            Call ValidateNumber(sender)
            Dim dEl As Double = sender.text
            Dim Etop As Double = TXT_Top.Text
            Dim lWall As Double = TXT_Lwall.Text
            If dEl > Etop Or dEl < Etop - lWall Then
                Dim ms As String = "Cut-off passive elevation must be betweeb top and bottom of wall."
                Throw New Exception(ms)
            End If
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Nothing is written to Wtemp here. The friction value stays in the text box, and only a
    ''' redraw is requested.
    ''' </summary>
    Private Sub TXT_DFR_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_DFR.Validated
        ErrorProvider1.SetError(sender, "")
        Dim mytxt As String = sender.text
        Invalidate()
    End Sub

    ''' <summary>
    ''' Accepts 0 to 90 degrees, with both ends allowed. Above 30 the user is asked to confirm.
    ''' Cancel resets the text to 20, and validation still succeeds with that value.
    ''' </summary>
    Private Sub TXT_DFR_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_DFR.Validating
        Try
            Call ValidateNumber(sender)
            Dim DF As Double = sender.Text
            If DF < 0 Then Throw New Exception("Enter a positive value")
            If DF > 90 Then Throw New Exception("Must be less than 90 degrees")
            If DF > 30 Then
                Dim msg As String
                Dim ans As Integer
                msg = "Typical wall friction values are smaller than 30 degrees." & Chr(13) & Chr(10)
                msg = msg & "Do you want to keep this value?"
                ans = MsgBox(msg, MsgBoxStyle.OkCancel, "Unreasonable wall friction angle")
                If ans = vbOK Then
                Else
                    sender.text = 20
                End If

            End If

        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' One handler serves the wall friction percent and both adhesion boxes. Each only clears its
    ''' error and redraws.
    ''' </summary>
    Private Sub TXT_DFRP_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_DFRpercent.Validated, TXT_AdhesionPER.Validated, TXT_AdhesionSu.Validated
        ErrorProvider1.SetError(sender, "")
        Dim mytxt As String = sender.text
        Invalidate()
    End Sub

    ''' <summary>
    ''' All three boxes take a percentage from 0 to 100, both ends included.
    ''' </summary>
    Private Sub TXT_DFRP_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_DFRpercent.Validating, TXT_AdhesionPER.Validating, TXT_AdhesionSu.Validating
        Try
            Call ValidateNumber(sender)
            Dim DF As Double = sender.Text
            If DF < 0 Then Throw New Exception("Enter a positive value")
            If DF > 100 Then Throw New Exception("Must be smaller or equal than 100%")

        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The wall length is computed from the two elevations, but only a redraw follows. TXT_Lwall is
    ''' not updated from here.
    ''' </summary>
    Private Sub TXT_BOT_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Bottom.Validated
        ErrorProvider1.SetError(sender, "")
        Dim mytxt As String = sender.text
        Dim Etop As Double = TXT_Top.Text
        Dim Ebot As Double = TXT_Bottom.Text

        Dim L1 As Double = Etop - Ebot

        Invalidate()
    End Sub
    Private Sub TXT_BOT_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Bottom.Validating
        Try
            Call ValidateNumber(sender)
            Dim ElB As Double = sender.Text
            Dim Etop As Double = TXT_Top.Text
            ' Bottom must be strictly below top, so equal elevations are rejected too. The message
            ' reports the top value with its length unit.
            If ElB >= Etop Then Throw New Exception("Bottom elevation < Top = " & Etop & " " & GeneralInfo.UnitL)

        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Lwall_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Lwall.Validated
        ErrorProvider1.SetError(sender, "")
        Dim mytxt As String = sender.text
        Dim lwall As Double = TXT_Lwall.Text
        Dim Etop As Double = TXT_Top.Text
        ' Bottom elevation is derived as top minus length, for example top 10 and length 25 gives
        ' -15. Setting TXT_Bottom.Text this way does not run its Validating check.
        Dim ElBot As Double = Etop - lwall
        TXT_Bottom.Text = ElBot
        Invalidate()
    End Sub
    Private Sub TXT_Lwall_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Lwall.Validating
        Try
            Call ValidatePositiveNumber(sender)

        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the wall editor (FRM_Wall) or the RT wall editor (FRM_RT_Wall), depending on
    ''' CHK_UseRT. It then rebuilds the wall list, restores the selection and reloads Wtemp and the
    ''' picture.
    ''' </summary>
    Private Sub BTN_SectionData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_SectionData.Click
        Dim i0 As Integer
        Dim Changed As Boolean = False
        Dim myG As Graphics
        Try
            ' A missing selection (-1) is raised to 0 for the standard wall editor.
            i0 = Math.Max(0, CBX_Wall.SelectedIndex)
            If CHK_UseRT.Checked = False Then
                Dim frmTemp23 As New FRM_Wall(False, i0, Changed)
                ' Getvalues takes the value held in Changed once the FRM_Wall constructor returns.
                Me.Getvalues = Changed
            Else

                ' The RT path uses the raw index. With no selection, RT_WallSections(-1) throws,
                ' and the swallowed exception skips the copy and the path update.
                Dim MyI As Integer = CBX_Wall.SelectedIndex
                Dim FRMT As New FRM_RT_Wall(True, True, MyI, MyWindex)
                Call MOD_RT_WALL.Copy_RT_Wall(RT_WallSections(MyI), Rtemp)
                ' Rtemp is first copied from the selected RT section. The RT wall path is then set
                ' from Rtemp, Wtemp and the project info, which ties the RT geometry to the
                ' current wall.
                Call MOD_RT_WALL.Set_RT_WallPath(Rtemp, Wtemp, DesignSections(nDS).ProjectInfo)

            End If
        Catch ex As Exception

        End Try

        myG = Me.PIC_Draw1.CreateGraphics()
        myG.Clear(Me.PIC_Draw1.BackColor)
        myG.Dispose()
        Try
            UpdateWallList(CHK_UseRT.Checked)
        Catch ex As Exception
        End Try

        Try
            ' The previous index is clamped to the rebuilt list. For example, index 3 with two
            ' items left becomes 1, and an empty list gives -1, which clears the selection.
            i0 = Math.Min(i0, CBX_Wall.Items.Count - 1)
            Me.CBX_Wall.SelectedIndex = i0
            Call GetWall(Wtemp, Rtemp, 0, 0, DesignSections(nDS), False)
        Catch ex As Exception
        End Try

        Try
            Call RB_WallType_CheckedChanged(Wtemp)
        Catch ex As Exception
        End Try
        Invalidate()


    End Sub

End Class
