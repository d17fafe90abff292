' GetWall copies the values the user has entered on the wall form into the Wall structure W1,
' which is passed by reference and is changed in place. It reads materials, geometry, the steel or
' sheet-pile section, concrete slab reinforcement, wall friction, the wall type and the user beam
' grid DGR1, in that order. The stored wall MyW1(nR) is read to copy multi-slab reinforcement and
' to find the bottom elevation of the last user beam. When InitVals is set, all of this reading is
' skipped, and only the lagging indices are stored before Enable_Materials runs and the form
' repaints.
Partial Public Class FRM_Wall
    Inherits System.Windows.Forms.Form

    Private Sub GetWall(ByRef W1 As ModMain.Wall, ByVal nW As Integer)
        Dim j As Integer = 0
        Dim i As Integer = 0
        Dim k As Integer
        ' RV converts a slab width Bf into the units of the wall spacing S. It stays 12 unless
        ' UnitSystem is 2 or higher, in which case ConvLD is used; for example, with Bf 24 and RV
        ' 12, Bf/RV is 2.000.
        Dim RV As Double = 12
        Dim matText As String
        Dim UserGages As Integer
        Dim mm2ft2 As Double
        ' nR is the selected list index, which picks the stored wall MyW1(nR) used for copying
        ' slabs and for the bottom of the user beams.
        Dim nR As Integer = LST.SelectedIndex
        Dim UU As ModMain.UserBeam
        Dim m As Integer
        Dim proceed As Integer
        Dim istart As Integer
        Dim iend As Integer
        Dim Nrows As Integer




        If MODprojectInfo.GeneralInfo.UnitSystem >= 2 Then RV = MODprojectInfo.GeneralInfo.ConvLD

        ' In initialisation mode every field read is bypassed, and control jumps to label 201.
        If InitVals Then GoTo 201

        W1.UseReinforcement = CHK_UseReinf.Checked
        W1.UsePlainConcrete = CHK_Plain.Checked

        ' These CDbl calls have no Try around them, so a text box that cannot be parsed raises
        ' InvalidCastException out of GetWall.
        W1.Econc = CDbl(TXT_Econc.Text)
        W1.Esteel = CDbl(TXT_Esteel.Text)
        W1.Fc = CDbl(CBX_Fc.Text)
        W1.FyRebar = CDbl(CBX_fyRebar.Text)
        W1.FySteel = Steel(CBX_SteelMat.SelectedIndex).Ft(0)
        W1.FcTP = CDbl(TXT_FcTP.Text)
        W1.UsePipeThread = CHK_ThreadPipeRed.Checked
        W1.ThreadReduce = CDbl(TXT_ThreadReduce.Text)
        W1.ConcreteEffectI = CDbl(TXT_ConcIeffect.Text)

        W1.Name = TXT_Name.Text
        W1.W = CDbl(TXT_Dwall.Text)
        W1.S = CDbl(TXT_Swall.Text)
        W1.Sact = CDbl(TXT_Sact.Text)
        W1.Spass = CDbl(TXT_Spas.Text)
        W1.Swater = CDbl(TXT_Swater.Text)
        W1.L = CDbl(TXT_Lwall.Text)
        W1.Nd = CInt(TXT_Wnd.Text)


        W1.Top = CDbl(TXT_Top.Text)
        W1.Y = CDbl(TXT_Y.Text)
        W1.X = CDbl(TXT_Xwall.Text)
        W1.DELTA = CDbl(TXT_Delta.Text)

        ' DELTA is limited to L/40, rounded to 3 decimals; for example, with L = 30 an entry of
        ' 1.0 becomes 0.75.
        W1.DELTA = Math.Min(W1.DELTA, Math.Round(W1.L / 40, 3))
        W1.UseElPass = CHK_UsePassiveEL.Checked
        ' If the passive elevation text does not parse, the wall bottom is used instead; for
        ' example, Top 100 and L 30 give 70.
        Try
            W1.ELpass = CDbl(TXT_PassElev.Text)
        Catch
            W1.ELpass = W1.Top - W1.L
        End Try

        W1.PileOffset = CDbl(TXT_PileOffset.Text)
        W1.UsePileOffset = CHK_UsePileOffset.Checked
        W1.PileOffsetRigidBehavior = CHK_PileOffsetRigidBehavior.Checked
        W1.PileOffsetStiffnessFactor = CDbl(TXT_PileOffsetFactor.Text)

        W1.Beam.DES = CBX_SteelSection.Text
        W1.Beam.Section = CBX_SteelSection.Text
        W1.Beam.A = CDbl(TXT_Asp.Text)
        W1.Beam.bf = CDbl(TXT_Bfsp.Text)
        W1.Beam.D = CDbl(TXT_Dsp.Text)
        W1.Beam.Ixx = CDbl(TXT_IxxSP.Text)
        W1.Beam.Iyy = CDbl(TXT_IyySP.Text)
        W1.Beam.k = CDbl(TXT_kSP.Text)
        W1.Beam.Sxx = CDbl(TXT_SxxSP.Text)
        W1.Beam.Syy = CDbl(TXT_SyySP.Text)
        W1.Beam.tw = CDbl(TXT_TwSP.Text)
        W1.Beam.tf = CDbl(TXT_tfSP.Text)
        W1.Beam.rX = CDbl(TXT_rXSP.Text)
        W1.Beam.rY = CDbl(TXT_rYSP.Text)
        W1.Beam.rT = CDbl(TXT_rYSP.Text)
        W1.Beam.J = CDbl(TXT_JSP.Text)
        W1.Beam.Zxx = CDbl(TXT_ZxxSP.Text)
        W1.Beam.Zyy = CDbl(TXT_ZyySP.Text)
        W1.Beam.Cw = CDbl(TXT_CwSP.Text)
        W1.Beam.Fy = Steel(CBX_SteelMat.SelectedIndex).Ft(0)
        W1.Beam.E = CDbl(TXT_Esteel.Text)
        W1.Beam.IsBeam = True
        W1.Beam.IsComposite = False
        W1.Beam.W = CDbl(TXT_WSP.Text)
        ' The section flags start as a plain beam. Pipe replaces beam, and because the channel
        ' check comes last, it wins when both boxes are ticked.
        If CHK_IsPipe.Checked = True Then
            W1.Beam.IsPipe = True
            W1.Beam.IsBeam = False
            W1.Beam.tP = CDbl(TXT_Pipe_Tp.Text)
        End If
        If CHK_IsChannel.Checked = True Then
            W1.Beam.IsChannel = True
            W1.Beam.IsPipe = False
            W1.Beam.IsBeam = False
        End If

        W1.UseDoubleChannel = CHK_UseDoubleChannel.Checked
        W1.ChannelOffset = CDbl(TXT_Channels_s.Text)

        W1.FillWConcrete = CHK_FillConc.Checked
        W1.UseCover = CHK_UseCover.Checked
        W1.LxUnbraced_Subgrade = CDbl(TXT_LxUnbrace1.Text)
        W1.Sheet.Designation = CBX_SheetPile.Text
        W1.Sheet.h = CDbl(TXT_hSheet.Text)
        W1.Sheet.b = CDbl(TXT_bSheet.Text)
        W1.Sheet.Tw = CDbl(TXT_TwSheet.Text)
        W1.Sheet.Tf = CDbl(TXT_TfSheet.Text)
        W1.Sheet.Ixx = CDbl(TXT_IxxSheet.Text)
        W1.Sheet.Sxx = CDbl(TXT_SxxSheet.Text)
        W1.Sheet.A = CDbl(TXT_Asheet.Text)
        W1.Sheet.Alpha = CDbl(TXT_AlphaSheet.Text)
        ' With multiple reinforcements the single-slab reset is skipped, so W1 keeps its existing
        ' Diaphragm arrays until they are filled from MyW1(nR) further down.
        If CHK_UseMultipleReinforcements.Checked = True Then GoTo 100

        W1.UseMultipleSlabs = False
        ' ReDim Preserve to 0 cuts W1 down to one slab with one bar layer on each face, keeping
        ' the first element of each array.
        ReDim Preserve W1.Diaphragm(0)
        ReDim Preserve W1.Lslabsection(0)
        ReDim Preserve W1.Diaphragm(0).AsBot(0)
        ReDim Preserve W1.Diaphragm(0).AsTop(0)
        ReDim Preserve W1.Diaphragm(0).Cbot(0)
        ReDim Preserve W1.Diaphragm(0).Ctop(0)
        ReDim Preserve W1.Diaphragm(0).RBot(0)
        ReDim Preserve W1.Diaphragm(0).RTop(0)
        ReDim Preserve W1.Diaphragm(0).NRbot(0)
        ReDim Preserve W1.Diaphragm(0).NRtop(0)

        j = 0
        ' If parsing fails, the fields from the failing one onward keep their previous values,
        ' because the empty Catch ignores the error.
        Try
            W1.Diaphragm(j).AsBot(0) = CDbl(TXT_AsBot.Text)
            W1.Diaphragm(j).AsTop(0) = CDbl(TXT_AsTop.Text)
            W1.Diaphragm(j).Cbot(0) = CDbl(TXT_Cbot.Text)
            W1.Diaphragm(j).Ctop(0) = CDbl(TXT_Ctop.Text)

        Catch ex As Exception
        End Try


100:
        j = 0
        ' UserGages and m hold the upper bounds of the top and bottom bar-count arrays. The As, C
        ' and R arrays of each face are resized to these bounds so that all arrays for a face stay
        ' the same length.
        UserGages = W1.Diaphragm(j).NRtop.GetUpperBound(0)
        m = W1.Diaphragm(j).NRbot.GetUpperBound(0)

        ' A parse failure in this block leaves the remaining section properties of slab 0
        ' unchanged.
        Try
            ReDim Preserve W1.Diaphragm(j).AsBot(m)
            ReDim Preserve W1.Diaphragm(j).AsTop(UserGages)
            ReDim Preserve W1.Diaphragm(j).Cbot(m)
            ReDim Preserve W1.Diaphragm(j).Ctop(UserGages)
            ReDim Preserve W1.Diaphragm(j).RBot(m)
            ReDim Preserve W1.Diaphragm(j).RTop(UserGages)


            ReDim Preserve W1.Diaphragm(j).NRbot(m)
            ReDim Preserve W1.Diaphragm(j).NRtop(UserGages)

            W1.Diaphragm(j).Name = TXT_Name.Text
            W1.Diaphragm(j).A = CDbl(TXT_Afix.Text)
            W1.Diaphragm(j).Bf = CDbl(TXT_Bf.Text)
            W1.Diaphragm(j).D = CDbl(TXT_D.Text)
            W1.Diaphragm(j).E = CDbl(TXT_Econc.Text)
            W1.Diaphragm(j).Fall = 0
            W1.Diaphragm(j).Fmax = 0
            W1.Diaphragm(j).ConcMatIndex = CBX_ConcMat.SelectedIndex
            W1.Diaphragm(j).RebarMatIndex = CBX_RebarMat.SelectedIndex
            W1.Diaphragm(j).Fy = RebarSteel(W1.Diaphragm(j).RebarMatIndex).Ft(0)
            W1.Diaphragm(j).Ixx = CDbl(TXT_Ixx.Text)
            W1.Diaphragm(j).Tf = CDbl(TXT_tf.Text)
            ' The web depth is D minus Tf and never drops below zero; for example, D 36 and Tf 8
            ' give 28.
            W1.Diaphragm(j).Tw = Math.Max(W1.Diaphragm(j).D - W1.Diaphragm(j).Tf, 0)
            W1.Diaphragm(j).TreatAsSlab = CHK_TreatAsSlab.Checked
        Catch ex As Exception

        End Try
        Try
            ' If none of the three shape buttons is checked, the shape flags keep their earlier
            ' values.
            If RB_IsRect.Checked = True Then
                W1.Diaphragm(j).IsRect = True
                W1.Diaphragm(j).IsTbeam = False
                W1.Diaphragm(j).IsCustom = False
            End If
            If RB_IsTslab.Checked = True Then
                W1.Diaphragm(j).IsRect = False
                W1.Diaphragm(j).IsTbeam = True
                W1.Diaphragm(j).IsCustom = False
            End If
            If RB_IsCustom.Checked = True Then
                W1.Diaphragm(j).IsRect = False
                W1.Diaphragm(j).IsTbeam = False
                W1.Diaphragm(j).IsCustom = True
            End If
            W1.Diaphragm(j).MyColor = Color.LightGray
        Catch ex As Exception

        End Try

        Try
            ' An empty bar selection is stored as a single space rather than an empty name.
            If CBX_Rv.Text = "" Then
                W1.Diaphragm(0).Rv.Name = " "
            Else
                W1.Diaphragm(0).Rv.Name = CBX_Rv.Text
            End If

        Catch ex As Exception
            W1.Diaphragm(0).Rv.Name = " "
        End Try
        ' These four reads are outside any Try, so bad text here propagates to the caller.
        W1.Diaphragm(0).Rv.Ast = CDbl(TXT_RV_As.Text)
        W1.Diaphragm(0).Sv = CDbl(TXT_RV_sV.Text)
        W1.Diaphragm(0).Sh = CDbl(TXT_RV_sH.Text)
        W1.Diaphragm(0).IsSpiral = CHK_IsSpiral.Checked
        ' Each slab and its section length are copied from the stored wall, and then the material
        ' indices and Fy are taken from the current combo boxes. Only Lslabsection is resized
        ' here, so W1.Diaphragm must already have at least k+1 entries.
        If CHK_UseMultipleReinforcements.Checked = True Then
            W1.UseMultipleSlabs = True
            k = MyW1(nR).Diaphragm.GetUpperBound(0)
            ReDim Preserve W1.Lslabsection(k)
            For i = 0 To k
                W1.Lslabsection(i) = MyW1(nR).Lslabsection(i)
                CopySlab(MyW1(nR).Diaphragm(i), W1.Diaphragm(i))
                W1.Diaphragm(i).ConcMatIndex = CBX_ConcMat.SelectedIndex
                W1.Diaphragm(i).RebarMatIndex = CBX_RebarMat.SelectedIndex
                W1.Diaphragm(i).Fy = RebarSteel(W1.Diaphragm(i).RebarMatIndex).Ft(0)
            Next
        End If
        ' If no friction option is checked, DFrictionType keeps its prior value.
        If RB_IgnoreDFR.Checked Then
            W1.DFrictionType = 0
        End If
        If RB_UseDpercentage.Checked Then
            W1.DFrictionType = 1
        End If
        If RB_UseSetD.Checked Then
            W1.DFrictionType = 2
        End If
        W1.DFR = CDbl(TXT_DFR.Text)
        W1.DFRP = CDbl(TXT_DFRpercent.Text)
        W1.adhesionPer = CDbl(TXT_AdhesionPER.Text)
        ' The checks run in order, and a later checked button overrides an earlier one; the
        ' buttons checked further down can also override the type again.
        If RB_SoldierPile.Checked = True Then W1.WallType = MOD_Wall.E_WallType.SoldierPile
        If RB_SheetPile.Checked = True Then W1.WallType = MOD_Wall.E_WallType.SheetPile
        If RB_SecantPile.Checked = True Then W1.WallType = MOD_Wall.E_WallType.SecantPile
        If RB_TangentPile.Checked = True Then W1.WallType = MOD_Wall.E_WallType.TangentPile
        If RB_DiaphragmWall.Checked = True Then
            W1.WallType = MOD_Wall.E_WallType.DiaphragmWall
            ' This compares S with slab 0 width converted by RV, using 3 decimals; for example, S
            ' 2.5 against Bf 24 and RV 12 gives 2.000, so the prompt appears.
            If W1.S <> Math.Round(W1.Diaphragm(0).Bf / RV, 3) Then
                Dim SS As String
                SS = "The wall spacing S is different from the structural beam size bf in " & vbCrLf
                SS &= "in the Reinforcement tab." & vbCrLf
                SS &= "It is recommended to change bf equal to the wall spacing." & vbCrLf
                SS &= "Would you like to this now and prorate other properties (recommended)?"
                ' j is reused here to hold the message box result.
                j = MsgBox(SS, MsgBoxStyle.YesNo, "DEEP: Diaphragm Wall, Warning")
                If j = vbYes Then
                    ' The scale ratio is S*RV/Bf; in the example it is 2.5*12/24 = 1.25. It
                    ' multiplies A, the first bar layer on each face, Ixx and Iyy of every slab.
                    ' Bw then takes slab 0's Bf, which was already rewritten at k = 0.
                    mm2ft2 = W1.S * RV / W1.Diaphragm(0).Bf
                    For k = 0 To W1.Diaphragm.GetUpperBound(0)
                        W1.Diaphragm(k).Bf = W1.S / RV
                        W1.Diaphragm(k).A *= mm2ft2
                        W1.Diaphragm(k).AsBot(0) *= mm2ft2
                        W1.Diaphragm(k).AsTop(0) *= mm2ft2
                        W1.Diaphragm(k).NRtop(0) *= mm2ft2
                        W1.Diaphragm(k).NRbot(0) *= mm2ft2
                        W1.Diaphragm(k).Bw = W1.Diaphragm(0).Bf
                        W1.Diaphragm(k).Ixx *= mm2ft2
                        W1.Diaphragm(k).Iyy *= mm2ft2
                    Next
                End If
            End If
        End If
        ' Slabs after the first take their geometry and shape flags from slab 0, so they differ
        ' only in reinforcement and length.
        If W1.Diaphragm.GetUpperBound(0) > 0 Then
            For k = 1 To W1.Diaphragm.GetUpperBound(0)
                W1.Diaphragm(k).Bf = W1.Diaphragm(0).Bf
                W1.Diaphragm(k).A = W1.Diaphragm(0).A
                W1.Diaphragm(k).Bw = W1.Diaphragm(0).Bw
                W1.Diaphragm(k).Ixx = W1.Diaphragm(0).Ixx
                W1.Diaphragm(k).Iyy = W1.Diaphragm(0).Iyy
                W1.Diaphragm(k).IsRect = W1.Diaphragm(0).IsRect
                W1.Diaphragm(k).IsTbeam = W1.Diaphragm(0).IsTbeam
                W1.Diaphragm(k).IsCustom = W1.Diaphragm(0).IsCustom
                W1.Diaphragm(k).TreatAsSlab = W1.Diaphragm(0).TreatAsSlab
                W1.Diaphragm(k).IsSpiral = W1.Diaphragm(0).IsSpiral
            Next
        End If

        If RB_SPTCWall.Checked = True Then W1.WallType = MOD_Wall.E_WallType.SPTcorrectedWall
        If RB_Custom.Checked = True Then W1.WallType = MOD_Wall.E_WallType.CustomWall
        ' An RT wall is set only when nW is 0 or more. The wall length is written as the RT wall
        ' height before Set_RT_WallPath receives both the RT wall and W1.
        If RB_RT_Wall.Checked = True And nW >= 0 Then
            W1.WallType = MOD_Wall.E_WallType.RT_Wall
            DesignSections(nSectionCur).RT_Wal(nW).H = CDbl(TXT_Lwall.Text)
            MOD_RT_WALL.Set_RT_WallPath(DesignSections(nSectionCur).RT_Wal(nW), W1, DesignSections(nSectionCur).ProjectInfo)
        End If
        ' The TreatAsSlab checkbox is applied to all slabs last, which overrides any value copied
        ' from the stored wall.
        W1.Diaphragm(0).TreatAsSlab = CHK_TreatAsSlab.Checked
        For j = 0 To W1.Diaphragm.GetUpperBound(0)
            W1.Diaphragm(j).TreatAsSlab = W1.Diaphragm(0).TreatAsSlab
        Next

        Try
            ' If the grid has no rows, j becomes -1, and a single default beam covering the whole
            ' wall from Top to Top-L is built.
            j = DGR1.Rows.Count - 1
            If j >= 0 Then
                ReDim W1.UserBeams(j)
                For i = 0 To j
                    W1.UserBeams(i).Ztop = DGR1.Item(0, i).Value
                    Try
                        matText = DGR1.Item(1, i).Value.ToString
                        ' The number before the colon in column 1 is the user material index; for
                        ' example, "3:..." gives 3. Text that fails to parse gives 0. The index is
                        ' then clamped to UserMat's upper bound, so 3 becomes 2 if that bound is
                        ' 2.
                        k = matText.IndexOf(":")
                        matText = matText.Substring(0, k)
                        k = CInt(matText)
                    Catch ex As Exception
                        k = 0
                    End Try

                    W1.UserBeams(i).UserMatIndex = Math.Min(k, UserMat.GetUpperBound(0))
                    W1.UserBeams(i).E = UserMat(W1.UserBeams(i).UserMatIndex).E
                    W1.UserBeams(i).I = DGR1.Item(2, i).Value
                    k = 0
                    ' The end condition text maps to None 0, Shear 1, Moment 2 and All 3, and any
                    ' other value gives 0; the same mapping is used for the second end.
                    Select Case DGR1.Item(3, i).Value
                        Case Is = "None"
                            k = 0
                        Case Is = "Shear"
                            k = 1
                        Case Is = "Moment"
                            k = 2
                        Case Is = "All"
                            k = 3

                    End Select
                    W1.UserBeams(i).ERC1 = k
                    k = 0
                    Select Case DGR1.Item(4, i).Value
                        Case Is = "None"
                            k = 0
                        Case Is = "Shear"
                            k = 1
                        Case Is = "Moment"
                            k = 2
                        Case Is = "All"
                            k = 3

                    End Select
                    W1.UserBeams(i).ERC2 = k
                    W1.UserBeams(i).t = DGR1.Item(5, i).Value
                Next
            Else
                ReDim W1.UserBeams(0)
                W1.UserBeams(0).Ztop = W1.Top
                W1.UserBeams(0).Zbot = W1.Top - W1.L
                W1.UserBeams(0).E = 1.0
                W1.UserBeams(0).I = 1.0
                W1.UserBeams(0).ERC1 = 0
                W1.UserBeams(0).ERC2 = 0

            End If
        Catch ex As Exception
            ' Any failure while reading the grid throws away the rows already read and falls back
            ' to the single default beam.
            ReDim W1.UserBeams(0)
            W1.UserBeams(0).Ztop = W1.Top
            W1.UserBeams(0).Zbot = W1.Top - W1.L
            W1.UserBeams(0).E = 1.0
            W1.UserBeams(0).I = 1.0
            W1.UserBeams(0).ERC1 = 0
            W1.UserBeams(0).ERC2 = 0

        End Try

        ' The beams are sorted by descending Ztop through pairwise swaps. Each Zbot is then set to
        ' the next beam's Ztop so that the segments stack without gaps.
        If W1.UserBeams.GetUpperBound(0) > 0 Then
            For j = 0 To W1.UserBeams.GetUpperBound(0) - 1
                For i = j + 1 To W1.UserBeams.GetUpperBound(0)
                    If W1.UserBeams(j).Ztop < W1.UserBeams(i).Ztop Then
                        UU = W1.UserBeams(j)
                        W1.UserBeams(j) = W1.UserBeams(i)
                        W1.UserBeams(i) = UU
                    End If
                Next i
            Next j

            For j = 0 To W1.UserBeams.GetUpperBound(0) - 1
                W1.UserBeams(j).Zbot = W1.UserBeams(j + 1).Ztop
            Next
            ' The last beam ends at the lower of its own Ztop and the stored wall's bottom, and
            ' the first beam starts no lower than W1.Top. For example, tops 90 and 100 with Top
            ' 105 and a bottom at 70 give 105–100, then 100–90, then 90–70, since the last Zbot is
            ' min(90, 70) = 70.
            W1.UserBeams(W1.UserBeams.GetUpperBound(0)).Zbot = Math.Min(W1.UserBeams(W1.UserBeams.GetUpperBound(0)).Ztop, MyW1(nR).Top - MyW1(nR).L)
            W1.UserBeams(0).Ztop = Math.Max(W1.UserBeams(0).Ztop, W1.Top)
        End If

        W1.SP_ClaysIgnore = CHK_SP_ClaysIgnore.Checked
        W1.SP_ClaysM = CDbl(TXT_SP_Clays_M.Text)

        W1.gConc = CDbl(TXT_gConc.Text)
        W1.gSteel = CDbl(TXT_gSteel.Text)

        W1.ConcMatIndex = CBX_ConcMat.SelectedIndex
        W1.ConcSteelIndex = CBX_RebarMat.SelectedIndex

        W1.SteelMatIndex = CBX_SteelMat.SelectedIndex
201:

        ' Label 201 arrives here directly during initialisation, so the lagging indices are stored
        ' on every call.
        W1.LagIndex_Conc = CBX_ConcLag.SelectedIndex
        W1.LagIndex_Timber = CBX_TimberLag.SelectedIndex


        ' Enable_Materials receives the updated W1, and then Invalidate asks the form to repaint.
        Enable_Materials(W1)

        Invalidate()

    End Sub


End Class
