' Edits either one wall of a design section or one of its wall elements: the constructor fills the
' controls, shows the form modally, and writes data back only when Getvalues is set after the
' dialog closes. UpdateMyWallForm loads a Wall into the controls, and UpdateWallList fills
' CBX_Wall from the plain or the RT section library to match CHK_UseRT. GetWall reads the controls
' back into a Wall and, on request, updates the section's index arrays. In wall mode, edits are
' first applied to the working copy Wtemp and examined. Only if Getvalues is still set are they
' applied to the real wall, the opposite wall and the links. The members share nDS, MyWindex,
' Wtemp and Getvalues.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Partial Public Class FRM_QuickWall
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The whole edit runs inside the constructor; the caller gets results only through
    ''' ItemsChangedB and the shared ModMain.DesignSections data, since nDSinput is copied and never
    ''' written back.
    ''' </summary>
    Public Sub New(ByRef nDSinput As Integer, ByRef nW1 As Integer, ByRef ItemsChangedB As Boolean, ByRef OptionEditWallElementB1 As Boolean)
        InitializeComponent()
        InitFormLocale()

        Dim iDS As Integer = nDSinput
        ' Everything below works on the parent design section, so an edit through a child section
        ' changes the parent's walls.
        iDS = MOD_DesignSections.GetMyDSparent(ModMain.DesignSections, iDS)
        Dim iWall As Integer
        ' nST is the last stage index; it is passed to CopyWall through GetWall and the
        ' opposite-wall refresh.
        Dim nST As Integer = ModMain.DesignSections(iDS).Stages.GetUpperBound(0)

        OptionEditWallElementB = OptionEditWallElementB1

        LAB_L2.Text = ModMain.DesignSections(iDS).ProjectInfo.UnitL
        LAB_L3.Text = ModMain.DesignSections(iDS).ProjectInfo.UnitL
        LAB_L7.Text = ModMain.DesignSections(iDS).ProjectInfo.UnitL
        LAB_L9.Text = ModMain.DesignSections(iDS).ProjectInfo.UnitL
        LAB_L10.Text = ModMain.DesignSections(iDS).ProjectInfo.UnitL
        LAB_L11.Text = ModMain.DesignSections(iDS).ProjectInfo.UnitL
        LAB_L16.Text = ModMain.DesignSections(iDS).ProjectInfo.UnitL
        LAB_L18.Text = ModMain.DesignSections(iDS).ProjectInfo.UnitL
        LAB_L19.Text = ModMain.DesignSections(iDS).ProjectInfo.UnitL
        Label11.Text = ModMain.DesignSections(iDS).ProjectInfo.UnitL

        If ModMain.LangNumber = 1 Then
            BTN_Slave_MainWall.Text = "Paratia principale (master)"
            BTN_Slave_ElementMaster.Text = "Rivestimento rigido collegato alla paratia principale (master)"
            BTN_Slave_ElementsSlave.Text = "Rivestimento rigido collegato come slave alla paratia master"
        End If

        If MOD_SlurryTrench.EnableOnlyTrench Then
            LAB_EQT.Visible = False
            Label2.Visible = False
            LAB_L16.Visible = False
        End If

        ' nDS must be set before UpdateMyWallForm and BTNOk_Click run, because both index
        ' DesignSections with it.
        nDS = iDS

        If Not OptionEditWallElementB1 Then
            ' nSec is the combo position of the current section, taken from the RT index array
            ' when this wall uses an RT wall and from the plain index array otherwise.
            If Not ModMain.DesignSections(iDS).UseRT_Wall(nW1) Then
                nSec = ModMain.DesignSections(iDS).MyWallIndex(nW1)
            Else
                nSec = ModMain.DesignSections(iDS).MyRT_WallIndex(nW1)
            End If
            ' The starting X is kept so ExamineWallItems can compare the edited position against
            ' it.
            XwallInitial = ModMain.DesignSections(iDS).MyWall(nW1).X
            ' MyWindex must be set before UpdateMyWallForm, which reads RT_Wal(MyWindex) for type
            ' 7 walls.
            MyWindex = nW1
            UpdateMyWallForm(ModMain.DesignSections(iDS).MyWall(nW1), ModMain.DesignSections(iDS).MyWallIndex(MyWindex), ModMain.DesignSections(iDS).MyRT_WallIndex(MyWindex), MyWindex)
            ' Wtemp is a working copy; the real wall stays unchanged until the copy has passed
            ' examination after the dialog.
            ModMain.CopyWall(ModMain.DesignSections(iDS).MyWall(nW1), Wtemp, 0, False, False, False, False, False, ModMain.DesignSections(iDS), False, ModMain.DesignSections(iDS).MyRT_WallIndex(MyWindex), True, True, True, nW1, False)
            ' CHK_UseRT was just set by UpdateMyWallForm, so the list is filled from the matching
            ' library before nSec selects an item in it.
            UpdateWallList(CHK_UseRT.Checked)
            RB_WallType_CheckedChanged(Wtemp)

            ' When stage 0 uses springs, the RT option is locked.
            EfgGroupBox7.Enabled = ModMain.DesignSections(iDS).Stages(0).UseSprings
            If ModMain.DesignSections(iDS).Stages(0).UseSprings Then
                CHK_UseRT.Enabled = False
            Else
                CHK_UseRT.Enabled = True
            End If
            GRB_UndrainedSu.Visible = ModMain.DesignSections(iDS).Stages(0).UseConventional
            CHK_UseRT.Visible = ModMain.Enable_RT_Wall
            TXT_Wnd.Enabled = ModMain.DesignSections(iDS).Stages(0).UseConventional

            CBX_Wall.SelectedIndex = nSec
            Me.Height = BTNok.Top + BTNok.Height + 30

            Try
                ' For type 6 walls the label shows the first user beam's thickness to 3 decimals;
                ' any failure leaves the label as it is.
                If Wtemp.WallType = 6 Then LAB_EQT.Text = Math.Round(Wtemp.UserBeams(0).t, 3)
            Catch ex As Exception

            End Try

            If MOD_SlurryTrench.EnableOnlyTrench Then
                BTN_SectionData.Visible = False
                CHK_UseRT.Visible = False
                CHK_UsePassiveEL.Visible = False
                EfgGroupBox4.Visible = False
                EfgGroupBox7.Visible = False
                EfgGroupBox8.Visible = False
                GroupBox1.Visible = False
                BTNok.Top = TabControl1.Bottom + 20
                BTNcancel.Top = TabControl1.Bottom + 20
                Me.Height = BTNcancel.Bottom + 30
                CBX_Wall.Enabled = False
            End If

            ' ShowDialog blocks until OK or Cancel hides the form; only BTNOk_Click sets
            ' Getvalues.
            ShowDialog()
            ' The change flag is reported even when the dialog is cancelled.
            ItemsChangedB = UserChangedVals

            If Getvalues Then
                ItemsChangedB = True
                ' First pass: with GetDSdata False, the controls are read into Wtemp and the
                ' design section's index arrays are left alone.
                GetWall(Wtemp, Rtemp, nW1, nST, ModMain.DesignSections(iDS), False)
                MOD_DesignSections.ExamineWallItems(Wtemp, nW1, iDS, XwallInitial, True, Getvalues)

                ' Getvalues is tested again after the working copy was examined; the real wall is
                ' overwritten only if it is still set.
                If Getvalues Then
                    MOD_DesignSections.UpdateBitmapsNow(ModMain.DesignSections, False, iDS)

                    ' The second wall (index 1) needs RT_Wal(1); if the array has at most one
                    ' element, it is grown to two and seeded from element 0, and a failed copy is
                    ' ignored.
                    If nW1 = 1 And ModMain.DesignSections(iDS).RT_Wal.GetUpperBound(0) <= 0 Then
                        ReDim Preserve ModMain.DesignSections(iDS).RT_Wal(1)
                        Try
                            MOD_RT_WALL.Copy_RT_Wall(ModMain.DesignSections(iDS).RT_Wal(0), ModMain.DesignSections(iDS).RT_Wal(1))
                        Catch ex As Exception

                        End Try
                    End If

                    ' Second pass: GetDSdata True writes into the real wall and RT data and also
                    ' sets UseRT_Wall, MyWallIndex and MyRT_WallIndex.
                    GetWall(ModMain.DesignSections(iDS).MyWall(nW1), ModMain.DesignSections(iDS).RT_Wal(nW1), nW1, nST, ModMain.DesignSections(iDS), True)
                    MOD_DesignSections.ExamineWallItems(ModMain.DesignSections(iDS).MyWall(nW1), nW1, iDS, XwallInitial, False, True)

                    ' With a right wall present, nW1 is flipped to the other side (0 becomes 1, 1
                    ' becomes 0). That wall is recopied from its library section unless it uses an
                    ' RT wall, and is then examined at its own current X.
                    If ModMain.DesignSections(iDS).UseRightWall Then
                        Dim OtherSec As Integer
                        If nW1 = 0 Then
                            nW1 = 1
                        Else
                            nW1 = 0
                        End If
                        OtherSec = ModMain.DesignSections(iDS).MyWallIndex(nW1)
                        If Not ModMain.DesignSections(iDS).UseRT_Wall(nW1) Then ModMain.CopyWall(ModMain.WallSections(OtherSec), ModMain.DesignSections(iDS).MyWall(nW1), nST, False, False, False, False, False, ModMain.DesignSections(iDS), False, -1, False, False, False, nW1, False)
                        MOD_DesignSections.ExamineWallItems(ModMain.DesignSections(iDS).MyWall(nW1), nW1, iDS, ModMain.DesignSections(iDS).MyWall(nW1).X, False, True)
                    End If

                    ' Links are re-examined last, after both walls have their final positions.
                    MOD_DesignSections.ExamineAllLinks(iDS, ModMain.DesignSections)
                End If
            End If
        Else
            ' Element mode rearranges the layout: it hides the wall groups, gives GRB_WallElements
            ' a height of 180, places EfgGroupBox3 below it and the position group below that.
            EfgGroupBox4.Visible = False
            EfgGroupBox5.Visible = False
            EfgGroupBox2.Visible = False
            GRB_WallElements.Top = EfgGroupBox2.Top
            GRB_WE_POS.Visible = True
            GRB_WE_POS.Left = EfgGroupBox2.Left
            GRB_WE_POS.Top = EfgGroupBox7.Top - 15
            GRB_WallElements.Visible = False
            GRB_WallElements.Top = EfgGroupBox1.Top + EfgGroupBox1.Height + 5
            GRB_WallElements.Height = 180
            EfgGroupBox3.Height = EfgGroupBox3.Height - 20
            EfgGroupBox3.Top = GRB_WallElements.Top + GRB_WallElements.Height + 5
            EfgGroupBox3.Visible = True
            EfgGroupBox8.Visible = False
            GRB_WE_POS.Top = EfgGroupBox3.Top + 5 + EfgGroupBox3.Height
            Me.Height = BTNok.Top + BTNok.Height + 30
            Dim ElemHeight As Integer = GRB_WallElements.Height
            GRB_WallElements.Visible = True

            ' The section list is filled before the element's values are shown.
            UpdateWallSectionCOL()
            UpdateMyWallElementForm(ModMain.DesignSections(iDS).WallElements(nW1))
            ' Length and group 8 are locked in element mode.
            TXT_Lwall.Enabled = False
            EfgGroupBox8.Enabled = False

            ShowDialog()

            If Getvalues Then
                ' After reading the element back, its position is checked against the wall named
                ' by its own WallIndex.
                GetWallElement(ModMain.DesignSections(iDS).WallElements(nW1))
                iWall = ModMain.DesignSections(iDS).WallElements(nW1).WallIndex
                ModMain.DesignSections(iDS).WallElements(nW1).ExaminePosition(ModMain.DesignSections(iDS).MyWall(iWall), ModMain.WallSections)
                MOD_DesignSections.ExamineAllLinks(iDS, ModMain.DesignSections)
            End If
        End If

        ' The form disposes of itself once editing is done; errors during disposal are ignored.
        Try
            MyBase.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies the wall's values into the controls. The bottom level and the RT length are derived
    ''' here, not stored in a control of their own.
    ''' </summary>
    Friend Sub UpdateMyWallForm(ByVal W1 As Wall, ByRef WallSecN As Integer, ByRef RT_wallSecN As Integer, ByRef Windex As Integer)
        Dim Msg As String

        Dim QSact = W1.Sact
        Dim QSpass = W1.Spass
        Dim QS = W1.S

        TXT_Name.Text = W1.Name
        TXT_Top.Text = W1.Top
        TXT_Y.Text = W1.Y
        TXT_Xwall.Text = W1.X


        ' The bottom is shown read-only as Top minus L, e.g. Top 0 and L 12 give -12.
        TXT_Bottom.Text = W1.Top - W1.L
        TXT_Bottom.Enabled = False

        CHK_IsSlave.Checked = W1.IsSlave

        CHK_BotROT.Checked = W1.FIX_ROT_bot
        CHK_TopROT.Checked = W1.FIX_ROT_top
        CHK_BotTR.Checked = W1.FIX_TR_bot
        CHK_TopTR.Checked = W1.FIX_TR_top

        TXT_AdhesionSu.Text = W1.adhesionPerSu


        GRB_UndrainedSu.Enabled = True
        GRB_UndrainedSu.Visible = True

        ' Type 7 marks an RT wall: its length comes from RT_Wal of the form's MyWindex, not from
        ' the Windex argument, and the RT box is checked.
        If W1.WallType <> 7 Then
            TXT_Lwall.Text = W1.L

            CHK_UseRT.Checked = False


        Else
            TXT_Lwall.Text = DesignSections(nDS).RT_Wal(MyWindex).H
            CHK_UseRT.Checked = True

        End If

        GroupBox14.Visible = CHK_UseRT.Checked
        ' If the passive elevation fields cannot be read, the elevation defaults to the wall
        ' bottom.
        Try
            CHK_UsePassiveEL.Checked = W1.UseElPass
            TXT_PassElev.Text = W1.ELpass

        Catch ex As Exception
            TXT_PassElev.Text = W1.Top - W1.L

        End Try



        TXT_Delta.Text = W1.DELTA

        TXT_Wnd.Text = W1.Nd

        ' The values 0, 1 and 2 map to the three radio buttons; any other value leaves the buttons
        ' as they were.
        Select Case W1.DFrictionType
            Case 0
                RB_IgnoreDFR.Checked = True
            Case 1
                RB_UseDpercentage.Checked = True
            Case 2
                RB_UseSetD.Checked = True

        End Select
        TXT_DFRpercent.Text = W1.DFRP
        TXT_DFR.Text = W1.DFR
        TXT_AdhesionPER.Text = W1.adhesionPer
        Dim Ref1 As Double
        Dim EqT, MatCoeff As Double
        Dim msg1, msg2 As String


        ' The default material is set first, because the equivalent thickness is computed from its
        ' reference value; any error leaves the label unchanged.
        Try
            WINPARA_SetDefaultWallMaterial(W1, Windex, msg1, Ref1, ModMain.Concrete, ModMain.Steel)
            EqT = PAR_GEN_WALL_TH(W1, Ref1, MODprojectInfo.GeneralInfo.UnitSystem, MODprojectInfo.GeneralInfo, msg2, " ")

            LAB_EQT.Text = Math.Round(EqT, 3)

        Catch ex As Exception

        End Try
        Try


            ' Type 6 overrides the computed thickness with the first user beam's thickness.
            If W1.WallType = 6 Then LAB_EQT.Text = Math.Round(W1.UserBeams(0).t, 3)


        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Items are added in array order, so a combo index equals the array index that GetWall uses to
    ''' pick a section.
    ''' </summary>
    Private Sub UpdateWallList(UseRT As Boolean)
        Dim i As Integer
        Dim itemVAlue As String
        Try
            CBX_Wall.Items.Clear()
        Catch ex As Exception

        End Try
        If UseRT = False Then

            Try


                For i = 0 To ModMain.WallSections.GetUpperBound(0)

                    itemVAlue = ModMain.WallSections(i).Name
                    CBX_Wall.Items.Add(itemVAlue)

                Next
            Catch ex As Exception

            End Try
        Else
            Try


                For i = 0 To ModMain.RT_WallSections.GetUpperBound(0)

                    itemVAlue = ModMain.RT_WallSections(i).Name
                    ' Blank RT names are replaced in the shared library itself, e.g. index 2
                    ' becomes "Retaining wall 2", so the new name persists.
                    If itemVAlue = "" Then
                        ModMain.RT_WallSections(i).Name = "Retaining wall " & i
                        itemVAlue = ModMain.RT_WallSections(i).Name
                    End If
                    CBX_Wall.Items.Add(itemVAlue)

                Next
            Catch ex As Exception

            End Try
        End If

    End Sub

    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles BTNok.Click
        Dim stname As String

        Dim ANS2 As Integer

        If Not OptionEditWallElementB Then
            ' In wall mode a selection, or typed text that matches an item, is required, and the
            ' listed fields must be numeric; otherwise the form beeps and stays open.
            If CBX_Wall.SelectedIndex < 0 AndAlso Not CBX_Wall.Items.Contains(CBX_Wall.Text) Then Beep() : Exit Sub
            If Not (IsNumeric(TXT_Lwall.Text) And IsNumeric(TXT_Wnd.Text) And IsNumeric(TXT_Top.Text) And IsNumeric(TXT_Y.Text) And IsNumeric(TXT_Xwall.Text) And IsNumeric(TXT_Delta.Text)) Then Beep() : Exit Sub
        End If

        ' If results exist, the user must confirm that they will be discarded; MsgBox returns 1
        ' for OK.
        If ModMain.IsCalculated = True Then
            If LangNumber = 1 Then
                stname = "Questa azione cancellerà i risultati dell' analisi precedente." & vbCrLf
                stname = stname & "Si desidera procedere?"
                Beep()
                ANS2 = CType(MsgBox(stname, MsgBoxStyle.OkCancel, "ParatiePlus: Avviso"), Int32)
            Else
                stname = "This action will reset project results." & vbCrLf
                stname = stname & "Do you want to proceed?"
                Beep()
                ANS2 = CType(MsgBox(stname, MsgBoxStyle.OkCancel, "DEEP: WARNING"), Int32)
            End If

            ' Cancelling this prompt still closes the dialog, but without setting Getvalues, so
            ' the constructor writes nothing back.
            If ANS2 <> 1 Then GoTo EXITNow
            Getvalues = True


            ' The global flag and every stage flag of this section are cleared.
            ModMain.IsCalculated = False
            Dim i As Integer
            For i = 0 To DesignSections(nDS).Stages.GetUpperBound(0)
                ModMain.DesignSections(nDS).Stages(i).IsCalculated = False
            Next
        Else
            Getvalues = True

        End If
EXITNow:
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        ' Hide, not Close, keeps the controls readable after ShowDialog returns, because GetWall
        ' and GetWallElement read them then.
        Me.Hide()

    End Sub

    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles BTNcancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Runs when focus leaves the group that holds the RT box. It refills the list from the other
    ''' library, so the meaning of combo indices changes.
    ''' </summary>
    Private Sub CHK_UseRT_Validated(sender As Object, e As EventArgs) Handles EfgGroupBox2.Validated
        GroupBox14.Visible = CHK_UseRT.Checked
        Try
            UpdateWallList(CHK_UseRT.Checked)
        Catch ex As Exception

        End Try
        Try


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Builds W1 from the library section chosen in CBX_Wall and then overlays the values the user
    ''' typed. GetDSdata decides whether the section's index arrays are updated too.
    ''' </summary>
    Private Sub GetWall(ByRef W1 As Wall, ByRef RT1 As RT_Wall, ByVal nW As Integer, ByVal nST As Integer, ByRef DS As DesignSection, ByVal GetDSdata As Boolean)
        Dim Count1 As Integer = 0
        Dim Count2 As Integer = 0
        Dim SecIndex As Integer
        Dim ConvL As Double = 12
        If Not (MODprojectInfo.GeneralInfo.UnitSystem < 2) Then ConvL = MODprojectInfo.GeneralInfo.ConvLD

        ' With no selection, the typed text is matched against the items; if nothing matches,
        ' SecIndex stays -1.
        SecIndex = CBX_Wall.SelectedIndex
        Dim i As Integer
        If SecIndex < 0 Then
            For i = 0 To CBX_Wall.Items.Count - 1
                If CBX_Wall.Text = CBX_Wall.Items(i).ToString() Then
                    SecIndex = i
                    Exit For
                End If
            Next
        End If

        If Not CHK_UseRT.Checked Then
            ModMain.CopyWall(ModMain.WallSections(SecIndex), W1, nST, False, False, False, False, False, DS, False, -1, False, False, False, nW, False)
            If GetDSdata Then DS.UseRT_Wall(nW) = False
        Else
            ' An RT wall starts from plain section 0, takes the RT section's data, and is then
            ' marked as type 7.
            ModMain.CopyWall(ModMain.WallSections(0), W1, nST, False, False, False, False, False, DS, False, -1, False, False, False, nW, False)
            MOD_RT_WALL.Copy_RT_Wall(ModMain.RT_WallSections(SecIndex), RT1)
            MOD_RT_WALL.Set_RT_WallPath(RT1, DS.MyWall(nW), DS.ProjectInfo)
            If GetDSdata Then DS.UseRT_Wall(nW) = True
            W1.WallType = 7
        End If

        W1.FIX_ROT_bot = CHK_BotROT.Checked
        W1.FIX_ROT_top = CHK_TopROT.Checked
        W1.FIX_TR_bot = CHK_BotTR.Checked
        W1.FIX_TR_top = CHK_TopTR.Checked
        W1.IsSlave = CHK_IsSlave.Checked

        W1.Name = TXT_Name.Text
        ' The text boxes are assigned to numeric fields through implicit conversion.
        W1.L = TXT_Lwall.Text
        W1.Nd = TXT_Wnd.Text
        W1.Top = TXT_Top.Text
        W1.Y = TXT_Y.Text
        W1.X = TXT_Xwall.Text
        W1.DELTA = TXT_Delta.Text
        ' DELTA is capped at L/40 rounded to 3 decimals: with L 20 the cap is 0.5, so an entry of
        ' 1 becomes 0.5.
        W1.DELTA = Math.Min(W1.DELTA, Math.Round(W1.L / 40, 3))

        W1.UseElPass = CHK_UsePassiveEL.Checked
        ' If the passive elevation text cannot be converted, the wall bottom is used.
        Try
            W1.ELpass = TXT_PassElev.Text
        Catch ex As Exception
            W1.ELpass = W1.Top - W1.L
        End Try

        If RB_IgnoreDFR.Checked Then W1.DFrictionType = 0
        If RB_UseDpercentage.Checked Then W1.DFrictionType = 1
        If RB_UseSetD.Checked Then W1.DFrictionType = 2

        W1.DFR = TXT_DFR.Text
        W1.DFRP = TXT_DFRpercent.Text
        W1.adhesionPer = TXT_AdhesionPER.Text
        W1.adhesionPerSu = TXT_AdhesionSu.Text

        ' The RT path is rebuilt after the geometry is set, so it uses the new Top, L and X.
        If W1.WallType = 7 Then MOD_RT_WALL.Set_RT_WallPath(RT1, W1, DS.ProjectInfo)

        If GetDSdata Then
            DS.UseRT_Wall(nW) = CHK_UseRT.Checked
            ' Only one index array is meaningful for a wall; the other is reset to 0.
            If Not DS.UseRT_Wall(nW) Then
                DS.MyWallIndex(nW) = SecIndex
                DS.MyRT_WallIndex(nW) = 0
            Else
                DS.MyWallIndex(nW) = 0
                DS.MyRT_WallIndex(nW) = SecIndex
            End If
        End If
    End Sub
End Class
