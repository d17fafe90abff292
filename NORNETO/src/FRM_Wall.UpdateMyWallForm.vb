' Loads a Wall object into the wall-editing form, filling its text boxes, combo boxes, check
' boxes, radio buttons, panel visibility, shear pictures and the multiple-reinforcement tab page.
' Values come mostly from W1, but also from the current design section
' (DesignSections(nSectionCur)), MyW1(nLST), the wall-class table Wtypes1 and the material arrays.
' A few steps write back to W1: they default DELTA, clamp the material indexes, and restore the
' spacings and width that were saved at the start. Helper routines for lagging, materials, slabs,
' pile offset and cover run after the fields are filled, and the wall-class panel show/hide runs
' last.
Imports Elegant
Imports NORNETO.ModConstants
Imports System.Math

Partial Public Class FRM_Wall
    Inherits Form

    ''' <summary>
    ''' Only some steps are wrapped in Try, so W1.Beam, W1.Sheet, W1.Diaphragm(0) and
    ''' DesignSections(nSectionCur).DEEP_RED(0) must exist, or the exception leaves this method with
    ''' the form half-filled.
    ''' </summary>
    Private Sub UpdateMyWallForm(ByVal W1 As Wall)
        Dim ST As String

        ' Both sets hold the same values, read before any radio button or helper runs. The first
        ' set is written back to the text boxes at the end of the loading. The second set,
        ' together with VN, which equals SwallT, is written to W1 and then to the text boxes
        ' again. Any change made to these four values in between is overwritten.
        Dim SactT As Double
        Dim SpasT As Double
        Dim SwallT As Double
        Dim DwallT As Double
        Dim VN As Double
        Dim SactT2 As Double
        Dim SpasT2 As Double
        Dim DwallT2 As Double

        Dim ShowMultiSlabOptions As Boolean

        Try
            ' An error here, for example an out-of-range class index, is swallowed and leaves the
            ' previous text in place.
            TXT_WallType.Text = Wtypes1(W1.WallTypeClassIndex).Describe
        Catch ex As Exception

        End Try


        '....RADIO BUTTONS
        RB_DiaphragmWall.Checked = False
        RB_SheetPile.Checked = False
        RB_SecantPile.Checked = False
        RB_TangentPile.Checked = False
        RB_Custom.Checked = False
        RB_SoldierPile.Checked = False


        'SAVE SOME DISTANCES IN CASE OF PROBLEM
        SactT = W1.Sact : SpasT = W1.Spass : SwallT = W1.S : DwallT = W1.W

        VN = W1.S
        SactT2 = W1.Sact : SpasT2 = W1.Spass : DwallT2 = W1.W

        '....INSERT SOME VALUES
        TXT_Name.Text = W1.Name
        TXT_Top.Text = W1.Top
        TXT_Sact.Text = W1.Sact

        TXT_Spas.Text = W1.Spass

        TXT_Swater.Text = W1.Swater
        TXT_Dwall.Text = W1.W
        TXT_Y.Text = W1.Y
        TXT_Xwall.Text = W1.X
        TXT_LxUnbrace1.Text = W1.LxUnbraced_Subgrade
        TXT_LxUnbrace2.Text = W1.LxUnbraced_Subgrade

        ' An arbitrary wall has no own length here, so the box shows H of the section's RT_Wal
        ' entry at MyWindex.
        If Not (W1.WallType = WallTypes.ArbitaryWall) Then
            TXT_Lwall.Text = W1.L
        Else 'IF IT IS ARBITARY
            TXT_Lwall.Text = DesignSections(nSectionCur).RT_Wal(MyWindex).H
        End If

        TXT_Swall.Text = W1.S

        TXT_Lb.Text = W1.Lb
        TXT_Wnd.Text = W1.Nd

        ' Zero means unset, so DELTA is defaulted to length per division and saved into W1, e.g. L
        ' = 20, Nd = 30 gives 0.667.
        If W1.DELTA = 0.0R Then
            W1.DELTA = Math.Round(W1.L / W1.Nd, 3)
        End If
        TXT_Delta.Text = W1.DELTA

        '....PANEL BASIC REQUIREMENTS
        Try
            ' If this read fails, the line after it is skipped and the passive elevation falls
            ' back to the wall tip, e.g. Top = 0, L = 15 gives -15.
            CHK_UsePassiveEL.Checked = MyW1(nLST).UseElPass
            TXT_PassElev.Text = W1.ELpass
        Catch ex As Exception
            TXT_PassElev.Text = W1.Top - W1.L
        End Try
        CBX_Fc.Text = W1.Fc
        CBX_fyRebar.Text = W1.FyRebar

        TXT_Econc.Text = W1.Econc
        CBX_FySteel.Text = W1.FySteel

        TXT_Esteel.Text = W1.Esteel
        '....THREADED PIPE BOLTS REDUCTION
        CHK_ThreadPipeRed.Checked = W1.UsePipeThread


        TXT_ThreadReduce.Text = W1.ThreadReduce
        '....CONCRETE INERTIA REDUCTION
        TXT_ConcIeffect.Text = W1.ConcreteEffectI
        CHK_PipesIncludeConcreteCap.Checked = W1.PipesIncludeConcreteCap


        '....PANEL STEEL SECTION
        CBX_SoldierPile1.Text = W1.Beam.DES
        CBX_SteelSection.Text = W1.Beam.DES
        '....PANEL IBEAM SECTION
        TXT_Asp.Text = W1.Beam.A
        TXT_Bfsp.Text = W1.Beam.bf
        TXT_Dsp.Text = W1.Beam.D

        TXT_IxxSP.Text = W1.Beam.Ixx
        TXT_IyySP.Text = W1.Beam.Iyy
        TXT_kSP.Text = W1.Beam.k

        TXT_SxxSP.Text = W1.Beam.Sxx
        TXT_SyySP.Text = W1.Beam.Syy
        TXT_TwSP.Text = W1.Beam.tw

        TXT_tfSP.Text = W1.Beam.tf
        TXT_CwSP.Text = W1.Beam.Cw

        TXT_rTSP.Text = W1.Beam.rT
        TXT_rXSP.Text = W1.Beam.rX

        TXT_rYSP.Text = W1.Beam.rY
        TXT_JSP.Text = W1.Beam.J

        TXT_ZxxSP.Text = W1.Beam.Zxx
        TXT_ZyySP.Text = W1.Beam.Zyy

        TXT_WSP.Text = W1.Beam.W

        ' For a pipe, the web-thickness box is reused for the pipe wall thickness tP and both
        ' I-beam panels are hidden. The OD and tP boxes below are filled for every beam type.
        CHK_IsPipe.SuspendLayout()
        CHK_IsPipe.Checked = W1.Beam.IsPipe
        If W1.Beam.IsPipe Then
            TXT_TwSP.Text = W1.Beam.tP
            PAN_Ibeam1.Visible = False

            CBX_Pipe.Text = W1.Beam.DES
        Else
            PAN_Ibeam1.Visible = True
        End If

        Pan_Ibeam2.Visible = PAN_Ibeam1.Visible

        TXT_Pipe_OD.Text = W1.Beam.D
        TXT_Pipe_Tp.Text = W1.Beam.tP

        CHK_IsPipe.ResumeLayout()


        CHK_FillConc.Checked = W1.FillWConcrete
        CHK_UseCover.Checked = W1.UseCover
        CHK_IsChannel.Checked = W1.Beam.IsChannel
        CHK_UseDoubleChannel.Checked = W1.UseDoubleChannel
        TXT_Channels_s.Text = W1.ChannelOffset


        '....PANEL SHEET PILE SECTION
        CBX_SheetPile1.Text = W1.Sheet.Designation
        CBX_SheetPile.Text = W1.Sheet.Designation

        TXT_Asheet.Text = W1.Sheet.A
        TXT_hSheet.Text = W1.Sheet.h

        TXT_IxxSheet.Text = W1.Sheet.Ixx
        TXT_SxxSheet.Text = W1.Sheet.Sxx
        TXT_bSheet.Text = W1.Sheet.b

        TXT_TfSheet.Text = W1.Sheet.Tf
        TXT_TwSheet.Text = W1.Sheet.Tw
        TXT_AlphaSheet.Text = W1.Sheet.Alpha

        ' Builds a two-line read-only description of the sheet pile from its catalogue fields.
        ST = "MANUFACTURER: " & W1.Sheet.Manufacturer & ", " & W1.Sheet.Country & ", SHAPE: " & W1.Sheet.Shape & vbNewLine
        ST = ST & "HOT/COLD ROLLED: " & W1.Sheet.HotRolled & ", INTERLOCK: " & W1.Sheet.Interlock
        TXT_SheetInfo.Text = ST
        '....PANEL DIAPHRAGM
        TXT_Afix.Text = W1.Diaphragm(0).A
        TXT_AsBot.Text = W1.Diaphragm(0).AsBot(0)
        TXT_AsTop.Text = W1.Diaphragm(0).AsTop(0)

        TXT_Bf.Text = W1.Diaphragm(0).Bf
        TXT_Bw.Text = W1.Diaphragm(0).Bw
        TXT_Ctop.Text = W1.Diaphragm(0).Ctop(0)

        TXT_Cbot.Text = W1.Diaphragm(0).Cbot(0)
        TXT_D.Text = W1.Diaphragm(0).D
        TXT_Ixx.Text = W1.Diaphragm(0).Ixx

        TXT_NRbot.Text = W1.Diaphragm(0).NRbot(0)
        TXT_NRtop.Text = W1.Diaphragm(0).NRtop(0)
        CBX_Rbot.Text = W1.Diaphragm(0).RBot(0).Name
        CBX_Rtop.Text = W1.Diaphragm(0).RTop(0).Name
        TXT_tf.Text = W1.Diaphragm(0).Tf

        TXT_FcTP.Text = W1.FcTP

        CHK_TreatAsSlab.Checked = W1.Diaphragm(0).TreatAsSlab
        CHK_UseMultipleReinforcements.Checked = W1.UseMultipleSlabs

        ' The shape flags are tested one after another, so if more than one is true, the last
        ' matching block decides. Flange width and thickness are editable only for a T-section.
        If W1.Diaphragm(0).IsRect Then
            RB_IsRect.Checked = True
            TXT_Bw.Enabled = False
            TXT_tf.Enabled = False
        End If
        If W1.Diaphragm(0).IsTbeam Then
            RB_IsTslab.Checked = True
            TXT_Bw.Enabled = True
            TXT_tf.Enabled = True
        End If
        If W1.Diaphragm(0).IsCustom Then
            RB_IsCustom.Checked = True
            TXT_Bw.Enabled = False
            TXT_tf.Enabled = False
        End If

        '....D FRICTION
        Select Case W1.DFrictionType

            Case 0 : RB_IgnoreDFR.Checked = True
            Case 1 : RB_UseDpercentage.Checked = True
            Case 2 : RB_UseSetD.Checked = True
        End Select

        TXT_DFRpercent.Text = W1.DFRP
        TXT_DFR.Text = W1.DFR


        '....DEEP EXCAVATION OPTIONS
        'REDUCTIONS.....
        If DesignSections(nSectionCur).DEEP_RED(0).WL_SH_KeepSameMan Then CHK_Sheet_KeepSameMan.Checked = True Else CHK_Sheet_KeepSameMan.Checked = False


        If DesignSections(nSectionCur).DEEP_RED(0).WL_SP_KeepWithinLimits Then CHK_RED_KeepSame.Checked = True Else CHK_RED_KeepSame.Checked = False

        TXT_RED_Dplus.Text = DesignSections(nSectionCur).DEEP_RED(0).WL_SP_Dplus
        TXT_RED_Dminus.Text = DesignSections(nSectionCur).DEEP_RED(0).WL_SP_Dminus

        If DesignSections(nSectionCur).DEEP_RED(0).WL_SLW_Increase Then CHK_RED_IncreaseSlab.Checked = True Else CHK_RED_IncreaseSlab.Checked = False
        TXT_RED_DSslab.Text = DesignSections(nSectionCur).DEEP_RED(0).WL_SLW_DT
        TXT_RED_Dmax.Text = DesignSections(nSectionCur).DEEP_RED(0).WL_SLW_Dmax

        '....TAB PANEL REINFORCEMENT
        CHK_UseReinf.Checked = W1.UseReinforcement
        CHK_Plain.Checked = W1.UsePlainConcrete

        '...NORMAL REINFORCEMENTS..............................................
        CBX_Rv.Text = W1.Diaphragm(0).Rv.Name
        TXT_RV_As.Text = W1.Diaphragm(0).Rv.Ast
        TXT_RV_sV.Text = W1.Diaphragm(0).Sv
        TXT_RV_sH.Text = W1.Diaphragm(0).Sh

        CHK_IsSpiral.Checked = W1.Diaphragm(0).IsSpiral

        Try
            Create_TableCols(W1)

        Catch ex As Exception

        End Try


        TXT_SP_Clays_M.Text = W1.SP_ClaysM
        CHK_SP_ClaysIgnore.Checked = W1.SP_ClaysIgnore


        TXT_gConc.Text = W1.gConc
        TXT_gSteel.Text = W1.gSteel
        TXT_AdhesionPER.Text = W1.adhesionPer


        ' Each stored index is capped at the last valid entry before it is used as SelectedIndex,
        ' and the capped value is kept in W1, e.g. 5 rebar materials (upper bound 4) and a stored
        ' 7 gives 4.
        W1.ConcSteelIndex = Min(RebarSteel.GetUpperBound(0), W1.ConcSteelIndex)
        W1.ConcMatIndex = Min(Concrete.GetUpperBound(0), W1.ConcMatIndex)
        W1.SteelMatIndex = Min(Steel.GetUpperBound(0), W1.SteelMatIndex)

        CBX_RebarMat.SelectedIndex = W1.ConcSteelIndex
        CBX_ConcMat.SelectedIndex = W1.ConcMatIndex
        CBX_SteelMat.SelectedIndex = W1.SteelMatIndex

        ' The multiple-reinforcement tab is offered for diaphragm walls whenever UseMultipleSlabs
        ' is set. For soldier, secant and tangent piles it also needs reinforcement on and plain
        ' concrete off. It is never offered for other types.
        ShowMultiSlabOptions = False
        Select Case W1.WallType
            Case WallTypes.SoldierPileWall : RB_SoldierPile.Checked = True
                If W1.UseReinforcement And W1.UsePlainConcrete = False Then ShowMultiSlabOptions = W1.UseMultipleSlabs
            Case WallTypes.SheetPileWall : RB_SheetPile.Checked = True
            Case WallTypes.SecantPileWall : RB_SecantPile.Checked = True
                If W1.UseReinforcement And W1.UsePlainConcrete = False Then ShowMultiSlabOptions = W1.UseMultipleSlabs
            Case WallTypes.TangentPileWall : RB_TangentPile.Checked = True
                If W1.UseReinforcement And W1.UsePlainConcrete = False Then ShowMultiSlabOptions = W1.UseMultipleSlabs
            Case WallTypes.DiaphragmWall : RB_DiaphragmWall.Checked = True : ShowMultiSlabOptions = W1.UseMultipleSlabs
            Case WallTypes.SPTCWall : RB_SPTCWall.Checked = True
            Case WallTypes.CustomWall : RB_Custom.Checked = True
            Case WallTypes.ArbitaryWall : RB_RT_Wall.Checked = True
        End Select

        TXT_Swall.Text = SwallT
        TXT_Sact.Text = SactT
        TXT_Spas.Text = SpasT
        TXT_Dwall.Text = DwallT


        UpdateLaggingPanel(W1)

        Enable_Materials(W1)

        ' The page is removed or added rather than hidden. The Contains checks stop a second copy
        ' from being added. A re-added page goes to the end of the tab order.
        If ShowMultiSlabOptions = False Then
            If TabControl2.TabPages.Contains(TabPageMultipleReinforcement) Then
                TabControl2.TabPages.Remove(TabPageMultipleReinforcement)
            End If
        Else
            If Not TabControl2.TabPages.Contains(TabPageMultipleReinforcement) Then
                TabControl2.TabPages.Add(TabPageMultipleReinforcement)
            End If
        End If
        Try
            ' The grid is filled even when its tab is not shown, so it is current if the tab is
            ' later added.
            UpdateMultipleSlabsGrid(DGV_MultipleReinforcement, W1.Diaphragm, W1.Lslabsection, True)
        Catch ex As Exception

        End Try


        ' Puts back the spacings and width read at the start, undoing any change the radio buttons
        ' or helpers made to W1 meanwhile.
        W1.Sact = SactT2
        W1.Spass = SpasT2
        W1.S = VN
        W1.W = DwallT2

        UpdatePileOffsetBox(W1)

        CBX_SheetPile1.Text = W1.Sheet.Designation

        TXT_Sact.Text = SactT2
        TXT_Spas.Text = SpasT2
        TXT_Dwall.Text = DwallT2
        TXT_Swall.Text = VN

        If W1.PipeIsCustom Then
            RB_PipeType_0.Checked = True
        Else
            RB_PipeType1.Checked = True
        End If

        ' The shear panel is shown only for diaphragm walls, or for other walls with reinforcement
        ' on and plain concrete off. Diaphragm walls use image 0 in both views. Reinforced piles
        ' use top image 1 and elevation image 1 for spirals, otherwise 0.
        Dim SloadsNeeded As Boolean = False
        Try
            If W1.WallType = WallTypes.DiaphragmWall Then
                PIC_Shear_ViewElev.Image = IMGL_ShearElev.Images(0)
                PIC_Shear_ViewTop.Image = IMGL_ShearTop.Images(0)
                SloadsNeeded = True
            Else
                If W1.UseReinforcement And W1.UsePlainConcrete = False Then
                    PIC_Shear_ViewTop.Image = IMGL_ShearTop.Images(1)
                    If W1.Diaphragm(0).IsSpiral Then
                        PIC_Shear_ViewElev.Image = IMGL_ShearElev.Images(1)
                    Else
                        PIC_Shear_ViewElev.Image = IMGL_ShearElev.Images(0)
                    End If
                    SloadsNeeded = True
                End If
            End If

            PAN_ShearPics.Visible = SloadsNeeded

        Catch ex As Exception

        End Try

        UpdateConcreteCoverSoldierPile(W1)

        ' Runs after all values are loaded, so the panel layout for the wall class is applied to a
        ' fully filled form.
        ShowHidePanelsAndItemsFromWallClass(Wtypes1(W1.WallTypeClassIndex))

        ' Requests a repaint so the form draws the new state.
        Me.Invalidate()
    End Sub


End Class
