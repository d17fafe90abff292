' Reconfigures the wall-properties form whenever one of the wall-type radio buttons changes. Each
' handler reads the current wall record MyW1(nLST) and the reinforcement check boxes, then picks a
' preview image, adds or removes tab pages such as the lagging tab, and enables the input groups
' for that wall type. Most of the shared work goes through EnableWallTypeParameters, which takes
' flags for soldier-pile, sheet-pile and concrete-reinforcement inputs and rebuilds the matching
' tab pages, leaving the drawing tab last. WinForms raises CheckedChanged both for the button
' being checked and for the one being cleared. Most handlers therefore act only when
' sender.Checked is True, but the soldier-pile and custom handlers also do work when cleared.
Imports VB = Microsoft.VisualBasic
Imports System.math
Partial Public Class FRM_Wall
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Sets up the form for a soldier-pile wall. Unlike the other handlers, only the blocks guarded
    ''' by sender.Checked are skipped when the button is cleared. The image selection, the
    ''' reinforcement override and the shear-reinforcement call further down run on every check
    ''' change.
    ''' </summary>
    Public Sub RB_SoldierPile_CheckChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_SoldierPile.CheckedChanged
        Dim w1 As Integer = MyW1(nLST).WallType

        ' sender is typed as Object, so .Checked is resolved by late binding at run time. This
        ' depends on Option Strict being off for this file.
        If sender.Checked = True Then
            If Not TabControl2.TabPages.Contains(TabPage_Lag) Then
                TabControl2.TabPages.Add(TabPage_Lag)
            End If

            GRB_UserBeams.Enabled = False
            GRB_UserBeams.Visible = False
            GRB_PileOffset.Enabled = True

            'ENABLE PASSIVE SOIL STOOLS
            EnablePassiveStools(CHK_UseReinf.Checked, True, CHK_UseReinf.Checked = False)

        End If


        ' UnitSystem 1 is English and 2 or more is metric. Any other value skips both blocks. Both
        ' blocks enable GRB_KeepSame.
        If DesignSections(nSectionCur).MyInfo.UnitSystem = 1 Then   ' ENGLISH UNITS

            If sender.checked = True Then
                CBX_SoldierPile1.Visible = True
                CBX_SheetPile1.Visible = True
                PBX_WallType.Visible = True
                PBX_WallType.Show()
                CBX_SoldierPile1.Enabled = True
                GRB_KeepSame.Enabled = True
                CBX_SheetPile1.Enabled = False
                ' This call sets CBX_SoldierPile1.Enabled from its first flag and adds TabPageSP.
                ' It also removes the sheet-pile and concrete tabs, because each call resets every
                ' group it controls.
                If Not CHK_UseReinf.Checked Then : CBX_SoldierPile1.Enabled = True
                End If
                Me.EnableWallTypeParameters(True, False, False, MyW1(nLST).UseMultipleSlabs)
                TXT_Lb.Enabled = True
                BTN_Edit_RT_Wall.Enabled = False
                BTN_Edit_RT_Wall.Visible = False
                CHK_UseReinf.Enabled = True
            End If

        End If

        If DesignSections(nSectionCur).MyInfo.UnitSystem >= 2 Then  ' METRIC UNITS

            If sender.checked = True Then
                CBX_SoldierPile1.Visible = True
                CBX_SheetPile1.Visible = True
                PBX_WallType.Visible = True
                PBX_WallType.Show()
                CBX_SoldierPile1.Enabled = True
                GRB_KeepSame.Enabled = True
                CBX_SheetPile1.Enabled = False
                If Not CHK_UseReinf.Checked Then : CBX_SoldierPile1.Enabled = True
                End If
                Me.EnableWallTypeParameters(True, False, False, MyW1(nLST).UseMultipleSlabs)
                TXT_Lb.Enabled = True
                BTN_Edit_RT_Wall.Enabled = False
                BTN_Edit_RT_Wall.Visible = False
                CHK_UseReinf.Enabled = True
            End If

        End If


        'IMAGE SELECTION
        If CHK_UseReinf.Checked = False Then
            ' Index 0 is only a default when reinforcement is off. The pipe-beam branch below can
            ' replace it.
            PBX_WallType.Image = Me.ImageList1.Images(0)
        End If

        ' Worked example: reinforcement off, pipe beam and FillWConcrete True first set index 0,
        ' then replace it with 14. With reinforcement on, the plain-concrete flag alone chooses
        ' between 9 and 10, and the pipe flags are not read.
        If CHK_UseReinf.Checked = True Then
            If MyW1(nLST).UsePlainConcrete = False Then
                PBX_WallType.Image = Me.ImageList1.Images(9)
            Else
                PBX_WallType.Image = Me.ImageList1.Images(10)
            End If
        Else
            If MyW1(nLST).Beam.IsPipe Then
                If MyW1(nLST).FillWConcrete = False Then
                    PBX_WallType.Image = Me.ImageList1.Images(13)
                Else
                    PBX_WallType.Image = Me.ImageList1.Images(14)
                End If
            End If

        End If

        ' Repeats the soldier-pile parameter setup, here keyed on the button's own state rather
        ' than on sender.
        If RB_SoldierPile.Checked Then

            CHK_UseReinf.Enabled = True
            EnableWallTypeParameters(True, False, False, MyW1(nLST).UseMultipleSlabs)

        Else

        End If

        ' When the record itself carries reinforcement, this second call wins over the
        ' soldier-pile setup above. It disables the soldier-pile groups and shows the concrete tab
        ' instead, and it runs even when the button has just been cleared.
        If MyW1(nLST).UseReinforcement Then
            EnableWallTypeParameters(False, False, True, MyW1(nLST).UseMultipleSlabs)

        End If

        SHEAR_REINF_ENABLE(MyW1(nLST).UseReinforcement)

        'Reinforcement
        If sender.Checked = True Then
            ' The plain-concrete option is only offered while reinforcement is checked. TXT_Bf is
            ' disabled for reinforced soldier piles.
            If CHK_UseReinf.Checked Then
                TXT_Bf.Enabled = False
                CHK_Plain.Enabled = True
            Else
                CHK_Plain.Enabled = False
            End If

            ' Uses non-short-circuit And, so both conditions are always evaluated.
            ' CHK_UseReinf.Enabled was set True above for unit systems 1 and higher, so in
            ' practice this depends on the check state.
            If CHK_UseReinf.Checked = True And CHK_UseReinf.Enabled Then
                CHK_Plain.Enabled = True

                Dim DISREBAR As Boolean
                Dim REBAR As Boolean
                ' Plain concrete calls EnableRebars(False, False). Reinforced concrete calls it
                ' with (True, False) and refreshes shear reinforcement from the record.
                If CHK_Plain.Checked = True Then
                    REBAR = False
                    DISREBAR = False
                    EnableRebars(REBAR, DISREBAR)
                    TXT_Bf.Enabled = False
                Else
                    DISREBAR = True
                    REBAR = False
                    EnableRebars(DISREBAR, REBAR)
                    TXT_Bf.Enabled = False
                    SHEAR_REINF_ENABLE(MyW1(nLST).UseReinforcement)
                End If
            End If
        End If

        ' Forces a repaint of the form so the new image and control states are drawn.
        Me.Invalidate()

    End Sub

    ''' <summary>
    ''' Sets up the form for a sheet-pile wall. Only the sheet-pile inputs and tab stay active, and
    ''' reinforcement, plain concrete and shear reinforcement are turned off. GRB_PileOffset is not
    ''' changed here, so it keeps the state left by the previous wall type.
    ''' </summary>
    Private Sub RB_SheetPile_CheckChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_SheetPile.CheckedChanged
        If sender.Checked = True Then
            PictureBox3.Image = Me.ImageList2.Images(1)

            If TabControl2.TabPages.Contains(TabPage_Lag) Then
                TabControl2.TabPages.Remove(TabPage_Lag)
            End If


            GRB_UserBeams.Enabled = False
            GRB_UserBeams.Visible = False

            'DISABLE PASSIVE SOIL STOOLS
            EnablePassiveStools(False, True, False)
        End If

        If sender.checked = True Then

            ' Any exception inside this block is swallowed, so a failure part-way leaves the
            ' remaining controls in their earlier state.
            Try
                PBX_WallType.Show()
                CBX_SoldierPile1.Enabled = False
                GRB_KeepSame.Enabled = False
                CBX_SheetPile1.Enabled = True
                PBX_WallType.Image = Me.ImageList1.Images(1)

                EnableWallTypeParameters(False, True, False, MyW1(nLST).UseMultipleSlabs)
                BTN_Edit_RT_Wall.Enabled = False
                BTN_Edit_RT_Wall.Visible = False
                CHK_UseReinf.Enabled = False
                CHK_Plain.Enabled = False
                SHEAR_REINF_ENABLE(False)

            Catch ex As Exception

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Sets up the form for a secant-pile wall. MYF is True when reinforcement is unchecked and
    ''' selects the steel-section path. When MYF is False, the concrete-reinforcement path is used
    ''' instead.
    ''' </summary>
    Private Sub RB_SecantPile_CheckChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_SecantPile.CheckedChanged

        Dim MYF As Boolean = True
        Dim w1 As Integer = MyW1(nLST).WallType

        If sender.Checked = True Then
            PictureBox3.Image = Me.ImageList2.Images(1)
            If TabControl2.TabPages.Contains(TabPage_Lag) Then
                TabControl2.TabPages.Remove(TabPage_Lag)
            End If


            GRB_UserBeams.Enabled = False
            GRB_UserBeams.Visible = False
            GRB_PileOffset.Enabled = False

            'DISABLE PASSIVE SOIL STOOLS
            EnablePassiveStools(False, True, False)
        End If

        If sender.checked = True Then

            Try
                PBX_WallType.Show()
                If CHK_UseReinf.Checked Then : MYF = False
                End If
                ' These steel-section choices are enabled only when reinforcement is unchecked.
                CBX_SoldierPile1.Enabled = MYF
                CBX_SteelSection.Enabled = MYF
                GRB_KeepSame.Enabled = MYF
                CBX_SheetPile1.Enabled = False
                If MYF = True Then : PBX_WallType.Image = Me.ImageList1.Images(2)
                End If


                ' Worked example: reinforcement checked and UsePlainConcrete True make MYF False,
                ' so image 2 is skipped and index 11 is shown. With UsePlainConcrete False, index
                ' 7 is shown.
                If CHK_UseReinf.Checked Then
                    If MyW1(nLST).UsePlainConcrete = False Then
                        PBX_WallType.Image = Me.ImageList1.Images(7)
                    Else
                        PBX_WallType.Image = Me.ImageList1.Images(11)
                    End If
                End If

                ' The steel path passes False for HasMultipleR. With MyR False the
                ' multiple-reinforcement tab is removed regardless of that flag.
                If MYF Then : EnableWallTypeParameters(True, False, False, False)
                End If
                If Not MYF Then : EnableWallTypeParameters(False, False, True, MyW1(nLST).UseMultipleSlabs)
                End If
                BTN_Edit_RT_Wall.Enabled = False
                BTN_Edit_RT_Wall.Visible = False
                CHK_UseReinf.Enabled = True
                SHEAR_REINF_ENABLE(MyW1(nLST).UseReinforcement)

                If sender.Checked = True Then
                    If CHK_UseReinf.Checked Then
                        TXT_Bf.Enabled = False
                        CHK_Plain.Enabled = True
                    Else
                        CHK_Plain.Enabled = False
                    End If


                    ' Same rebar logic as the soldier-pile handler: plain concrete calls
                    ' EnableRebars(False, False), and otherwise it is called with (True, False).
                    ' TXT_Bf is disabled in both cases.
                    If CHK_UseReinf.Checked = True And CHK_UseReinf.Enabled Then
                        CHK_Plain.Enabled = True

                        Dim REBAR As Boolean

                        Dim DISREBAR As Boolean
                        If CHK_Plain.Checked = True Then
                            REBAR = False
                            DISREBAR = False
                            EnableRebars(REBAR, DISREBAR)

                        Else
                            DISREBAR = True
                            REBAR = False
                            EnableRebars(DISREBAR, REBAR)
                            SHEAR_REINF_ENABLE(MyW1(nLST).UseReinforcement)

                        End If
                        TXT_Bf.Enabled = False
                    Else

                    End If
                Else

                End If


            Catch ex As Exception

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Sets up the form for a tangent-pile wall. It follows the secant-pile logic, with image 3 for
    ''' steel and 8 or 12 for concrete. It also keeps GRB_PileOffset enabled and passes True as the
    ''' first passive-stool flag.
    ''' </summary>
    Private Sub RB_TangentPile_CheckChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_TangentPile.CheckedChanged
        Dim MYF As Boolean = True
        Dim w1 As Integer = MyW1(nLST).WallType
        If sender.Checked = True Then
            PictureBox3.Image = Me.ImageList2.Images(1)
            If TabControl2.TabPages.Contains(TabPage_Lag) Then
                TabControl2.TabPages.Remove(TabPage_Lag)
            End If


            GRB_UserBeams.Enabled = False
            GRB_UserBeams.Visible = False
            GRB_PileOffset.Enabled = True

            'ENABLE PASSIVE SOIL STOOLS
            EnablePassiveStools(True, True, False)
        End If

        If sender.checked = True Then
            CBX_SoldierPile1.Visible = True
            CBX_SheetPile1.Visible = True
            PBX_WallType.Visible = True
            Try
                PBX_WallType.Show()
                If CHK_UseReinf.Checked Then : MYF = False
                End If
                CBX_SoldierPile1.Enabled = MYF
                CBX_SteelSection.Enabled = MYF
                GRB_KeepSame.Enabled = MYF
                CBX_SheetPile1.Enabled = False
                If MYF = True Then : PBX_WallType.Image = Me.ImageList1.Images(3)
                End If
                ' MYF is False only when reinforcement is checked. The plain-concrete flag then
                ' chooses image 12 over 8.
                If MYF = False Then


                    If MyW1(nLST).UsePlainConcrete = False Then
                        PBX_WallType.Image = Me.ImageList1.Images(8)
                    Else
                        PBX_WallType.Image = Me.ImageList1.Images(12)
                    End If
                End If


                ' Exactly one of these two calls runs. It decides whether the soldier-pile tab or
                ' the concrete tab is shown.
                If MYF Then : EnableWallTypeParameters(True, False, False, MyW1(nLST).UseMultipleSlabs)
                End If
                If MYF = False Then : EnableWallTypeParameters(False, False, True, MyW1(nLST).UseMultipleSlabs)
                End If
                BTN_Edit_RT_Wall.Enabled = False
                BTN_Edit_RT_Wall.Visible = False
                CHK_UseReinf.Enabled = True
                SHEAR_REINF_ENABLE(MyW1(nLST).UseReinforcement)

                If sender.Checked = True Then
                    If CHK_UseReinf.Checked Then
                        TXT_Bf.Enabled = False
                        CHK_Plain.Enabled = True
                    Else
                        CHK_Plain.Enabled = False
                    End If


                    If CHK_UseReinf.Checked = True And CHK_UseReinf.Enabled Then
                        CHK_Plain.Enabled = True

                        Dim REBAR As Boolean

                        Dim DISREBAR As Boolean
                        If CHK_Plain.Checked = True Then
                            REBAR = False
                            DISREBAR = False
                            EnableRebars(REBAR, DISREBAR)

                        Else
                            DISREBAR = True
                            REBAR = False
                            EnableRebars(DISREBAR, REBAR)
                            SHEAR_REINF_ENABLE(MyW1(nLST).UseReinforcement)

                        End If
                        TXT_Bf.Enabled = False
                    Else

                    End If
                Else

                End If


            Catch ex As Exception

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Sets up the form for a diaphragm wall. It is always treated as concrete: the concrete tab is
    ''' shown, the reinforcement check box is locked, and the rebar fields are opened directly.
    ''' </summary>
    Private Sub RB_DiaphragmWall_CheckChanged(sender As System.Object, e As System.EventArgs) Handles RB_DiaphragmWall.CheckedChanged
        If sender.Checked = True Then

            If TabControl2.TabPages.Contains(TabPage_Lag) Then
                TabControl2.TabPages.Remove(TabPage_Lag)
            End If

            GRB_UserBeams.Enabled = False
            GRB_UserBeams.Visible = False
            GRB_PileOffset.Enabled = False
            PictureBox3.Image = Me.ImageList2.Images(0)

            'DISABLE PASSIVE SOIL STOOLS
            EnablePassiveStools(False, True, False)
        End If

        If sender.checked = True Then
            CBX_SoldierPile1.Visible = True
            CBX_SheetPile1.Visible = True
            PBX_WallType.Visible = True


            Try
                PBX_WallType.Show()
                CBX_SoldierPile1.Enabled = False
                GRB_KeepSame.Enabled = False
                CBX_SheetPile1.Enabled = False
                PBX_WallType.Image = Me.ImageList1.Images(4)

                ' Diaphragm walls are passed MyR True. EnableWallTypeParameters treats WallType 4
                ' as able to show multiple reinforcement even when plain concrete is set.
                EnableWallTypeParameters(False, False, True, MyW1(nLST).UseMultipleSlabs)

                SHEAR_REINF_ENABLE(False)
            Catch ex As Exception
            End Try
            ' These steps sit outside the Try, so they still run if a step inside it throws.
            TXT_Lb.Enabled = False
            BTN_Edit_RT_Wall.Enabled = False
            BTN_Edit_RT_Wall.Visible = False
            CHK_UseReinf.Enabled = False


            ' The rebar fields are enabled directly here rather than through EnableRebars.
            ' CHK_Plain is disabled, so plain concrete cannot be chosen for this type.
            CBX_Rbot.Enabled = True
            TXT_NRbot.Enabled = True
            TXT_AsBot.Enabled = True
            TXT_Cbot.Enabled = True
            CBX_Rv.Enabled = True
            TXT_RV_As.Enabled = True
            TXT_RV_sH.Enabled = True
            TXT_RV_sV.Enabled = True
            TXT_Bf.Enabled = True
            CHK_Plain.Enabled = False
        End If

    End Sub


    ''' <summary>
    ''' Sets up the form for an SPTC wall. It uses the soldier-pile input path with image 5, and
    ''' reinforcement and plain concrete are both locked off.
    ''' </summary>
    Private Sub RB_SPTCWall_CheckChanged(sender As System.Object, e As System.EventArgs) Handles RB_SPTCWall.CheckedChanged

        If sender.checked = True Then
            PictureBox3.Image = Me.ImageList2.Images(1)
            GRB_UserBeams.Enabled = False
            GRB_UserBeams.Visible = False
            If TabControl2.TabPages.Contains(TabPage_Lag) Then
                TabControl2.TabPages.Remove(TabPage_Lag)
            End If

            PBX_WallType.Visible = True
            CBX_SoldierPile1.Visible = True
            CBX_SheetPile1.Visible = True
            GRB_PileOffset.Enabled = False

            'DISABLE PASSIVE SOIL STOOLS
            EnablePassiveStools(False, True, False)

            Try
                CBX_SoldierPile1.Enabled = True
                CBX_SheetPile1.Enabled = False
                GRB_KeepSame.Enabled = True
                PBX_WallType.Show()
                PBX_WallType.Image = Me.ImageList1.Images(5)
                EnableWallTypeParameters(True, False, False, MyW1(nLST).UseMultipleSlabs)
                SHEAR_REINF_ENABLE(False)
                BTN_Edit_RT_Wall.Enabled = False
                BTN_Edit_RT_Wall.Visible = False
                CHK_UseReinf.Enabled = False
                CHK_Plain.Enabled = False
            Catch ex As Exception
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Sets up the form for a custom wall. The preview is hidden, every wall-type parameter group
    ''' is turned off, and the user-beam group is opened instead.
    ''' </summary>
    Private Sub RB_Custom_CheckChanged(sender As System.Object, e As System.EventArgs) Handles RB_Custom.CheckedChanged
        If sender.checked = True Then
            If TabControl2.TabPages.Contains(TabPage_Lag) Then
                TabControl2.TabPages.Remove(TabPage_Lag)
            End If

            PictureBox3.Image = Me.ImageList2.Images(0)
            Try
                PBX_WallType.Hide()
                CBX_SoldierPile1.Enabled = False
                CBX_SheetPile1.Enabled = False
                GRB_PileOffset.Enabled = False
                ' Passing all False removes the soldier-pile, sheet-pile, concrete and
                ' multiple-reinforcement tabs, leaving the drawing tab re-added at the end.
                EnableWallTypeParameters(False, False, False, False)
                SHEAR_REINF_ENABLE(False)

                EnablePassiveStools(True, True, False)
            Catch ex As Exception
            End Try
            BTN_Edit_RT_Wall.Enabled = False
            BTN_Edit_RT_Wall.Visible = False
            CHK_UseReinf.Enabled = False

            'ENABLE USER'S BEAM SELECTION
            GRB_UserBeams.Visible = True
            GRB_UserBeams.Enabled = True
        Else
            'DISABLE USER'S BEAM SELECTION
            GRB_UserBeams.Enabled = False
            ' This is the only handler that undoes its own changes when its button is cleared: it
            ' hides the user-beam group again.
            GRB_UserBeams.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Enables input groups and rebuilds tab pages from four flags. MySP controls the soldier-pile
    ''' inputs, MySH the sheet-pile inputs, and MyR the concrete and rebar inputs. HasMultipleR can
    ''' additionally show the multiple-reinforcement tab. Each call sets every group it controls, so
    ''' the last call made by a handler decides the final state.
    ''' </summary>
    Private Sub EnableWallTypeParameters(ByVal MySP As Boolean, ByVal MySH As Boolean, ByVal MyR As Boolean, ByVal HasMultipleR As Boolean)
        Dim bolShowMR As Boolean = False

        GRB_SoldierPiles2.Enabled = MySP
        GRB_SoldierPiles.Enabled = MySP
        CBX_SoldierPile1.Enabled = MySP

        ' Net effect: GRB_SoldierPiles ends enabled only when MySP is True and manual edit is
        ' checked. Without manual edit it is always disabled.
        If CHK_ManualEdit.Checked = True Then


            If MySP Then
                GRB_SoldierPiles.Enabled = True
            End If

        Else
            GRB_SoldierPiles.Enabled = False

        End If


        GRB_Rebar1.Enabled = MyR
        GRB_Rebar2.Enabled = MyR
        EfgGroupBox7.Enabled = MyR
        EfgGroupBox8.Enabled = MyR
        GRB_SheetPiles1.Enabled = MySH
        GRB_SheetPiles.Enabled = MySH

        Try
            ' The drawing tab is taken out first so that the Add at the end places it after any
            ' tabs added below. Exceptions from the removal are ignored.
            TabControl2.TabPages.Remove(TabPageDraw)
            TabControl2.TabPages.Remove(TabPageDraw)
        Catch ex As Exception

        End Try

        If MySP Then
            If Not TabControl2.TabPages.Contains(TabPageSP) Then
                TabControl2.TabPages.Add(TabPageSP)
            End If

        Else
            If TabControl2.TabPages.Contains(TabPageSP) Then
                TabControl2.TabPages.Remove(TabPageSP)
            End If
        End If

        If MySH Then
            If Not TabControl2.TabPages.Contains(TabPageSheet) Then
                TabControl2.TabPages.Add(TabPageSheet)
            End If

        Else
            If TabControl2.TabPages.Contains(TabPageSheet) Then
                TabControl2.TabPages.Remove(TabPageSheet)
            End If
        End If

        If MyR Then
            If Not TabControl2.TabPages.Contains(TabPageConc) Then
                TabControl2.TabPages.Add(TabPageConc)
            End If

        Else
            If TabControl2.TabPages.Contains(TabPageConc) Then
                TabControl2.TabPages.Remove(TabPageConc)
            End If

        End If

        ' With MyR False, bolShowMR stays False and the multiple-reinforcement tab is removed.
        If Not MyR Then
            If TabControl2.TabPages.Contains(TabPageMultipleReinforcement) Then
                TabControl2.TabPages.Remove(TabPageMultipleReinforcement)
            End If
        Else
            ' Resets the shared index nLST from the list selection. Later reads of MyW1(nLST) in
            ' the calling handler therefore use this value.
            nLST = LST.SelectedIndex


            ' Worked example: WallType 2, MyR True, UsePlainConcrete True and HasMultipleR True
            ' give False, so the tab is hidden. The same values with WallType 4 give True, because
            ' plain concrete is not checked for that type.
            If MyW1(nLST).WallType <> 4 Then
                If MyR = True And MyW1(nLST).UsePlainConcrete = False Then
                    If HasMultipleR Then
                        bolShowMR = True

                    Else

                    End If
                Else
                    bolShowMR = False
                End If
            Else    ' DIAPHRAGM WALL
                If HasMultipleR Then
                    bolShowMR = True
                Else
                End If
            End If

        End If

        If bolShowMR = True Then
            If Not TabControl2.TabPages.Contains(TabPageMultipleReinforcement) Then
                TabControl2.TabPages.Add(TabPageMultipleReinforcement)
            End If
        Else
            If TabControl2.TabPages.Contains(TabPageMultipleReinforcement) Then
                TabControl2.TabPages.Remove(TabPageMultipleReinforcement)
            End If
        End If

        ' Re-appends the drawing tab so it is always the last tab after any call.
        TabControl2.TabPages.Add(TabPageDraw)

    End Sub

End Class
