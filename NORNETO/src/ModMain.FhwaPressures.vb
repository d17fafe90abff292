' Builds the FHWA apparent earth-pressure envelope on the higher side of a wall for one stage. It
' writes the result into the wall's pressure arrays and logs each step to the scratch output.
' FHWA_PRESSURES measures the excavation height and finds which side is higher. It counts the
' supports between the two surfaces, tests whether the soil above the excavation is uniform, and
' derives a basal stability index. It then picks a peak pressure from friction, clay or Henkel
' rules. Node by node it scales that peak by a depth factor from FHWA_PER_SINGLE or FHWA_PER_MULT,
' or for stratified frictional soil hands the shape to Drive_Ka_Trap.
Imports DevExpress.XtraPrinting.Native
Imports DEEPEX.MOD_BasicOperations
Imports DEEPEX.MOD_StringWork
Partial Module ModMain


    ''' <summary>
    ''' Returns the share (0 to 1) of the peak pressure at depth Hc below the top, for a trapezoid
    ''' with several supports. The shape ramps up linearly over the top 2·H1/3, holds full value in
    ''' the middle and falls linearly to zero over the bottom 2·Hn/3. Example with H=10, H1=3, Hn=3:
    ''' Hc=1 gives 0.5, Hc=5 gives 1 and Hc=9 gives 0.5. The ByRef arguments are only read.
    ''' </summary>
    Function FHWA_PER_MULT(ByRef H1 As Double, ByRef H As Double, ByRef Hn As Double, ByRef Hc As Double, ByRef Use50PercentLimit As Boolean) As Double
        Dim per As Double = 1
        Dim Hn0 As Double = Hn
        Dim Hpart As Double
        Dim temp As Double
        Try
            ' A depth of zero or less is the top surface itself, so the factor is zero there; Exit
            ' Try skips the branches and goes straight to the final clamp.
            If Hc <= 0 Then
                per = 0
                Exit Try
            End If
            ' Depths below the excavation get nothing. Branch order matters here: a depth exactly
            ' at H - 2·Hn/3 takes the bottom branch, where the formula gives exactly 1, so the
            ' zones join without a step.
            If Hc > H Then
                per = 0
            ElseIf Hc >= (H - 2 * Hn0 / 3) Then
                per = (H - Hc) / (2 * Hn0 / 3)
                ' With the limit on, the lower half of the bottom zone (below H - Hn/2) turns back
                ' up. At Hpart the value is 0.75, because (Hn/2)/(2Hn/3) = 0.75, and it climbs
                ' linearly to 1 at H. For H=10 and Hn=3, Hpart=8.5, and Hc=9 gives 0.75 +
                ' 0.25·0.5/1.5 ≈ 0.833 instead of 0.5.
                If Use50PercentLimit Then
                    Hpart = H - 0.5 * Hn0
                    If Hc >= Hpart Then
                        temp = (H - Hpart) / (2 * Hn0 / 3)
                        per = temp + (1 - temp) * (Hc - Hpart) / (H - Hpart)
                    End If
                End If

            ElseIf (Hc >= (2 * H1 / 3) And Hc <= (H - 2 * Hn0 / 3)) Then
                per = 1
            ElseIf Hc < (2 * H1 / 3) Then
                ' Top ramp: with H1=3 the ramp spans 2, so Hc=1 gives 0.5.
                per = Hc / (2 * H1 / 3)
            End If
        Catch ex As Exception

        End Try

        ' An error swallowed by the empty Catch leaves per as it was last set (1 if nothing ran);
        ' the result is never below zero.
        per = Math.Max(per, 0)
        Return per

    End Function

    ''' <summary>
    ''' Computes and stores the FHWA pressures for stage MyN on the higher side of wall Windex.
    ''' Results go into R(MyN) of the SpLI/SpLJ (left) or SpRI/SpRJ (right) entries, for nodes Nde
    ''' through Nds. Wall nodes are taken as ordered from top down, since the node searches take the
    ''' first elevation at or below a level.
    ''' </summary>
    Sub FHWA_PRESSURES(ByRef MyN As Integer, ByRef DS As MOD_DesignSections.DesignSection, ByRef MyI As ProjectInformation, ByRef MyW As Wall, ByRef ST As Stage, ByRef GWT As GroundWater, ByRef SP() As Support, MyB As Boring, ByRef SL() As Soil, ByRef tempUserCode As General_SoilCode, ByRef Windex As Integer, SkipKaCalcs As Boolean, ByRef UseCustomLineMode As Boolean)

        Dim j, SurfaceBelowExcav, NELstart, NELend As Integer
        Dim Hp, HP1, HPn, Wp, FrNOW, csum1, FrSum1, QMAX, HPH1, HPHn As Double
        Dim TextForStage As String
        Dim UseAVEfr, UseAVEc As Boolean
        Dim Nds, Nde As Integer
        Dim Kactive As Double
        Dim basalindex, x, sutempBase, sutemp1, sutempL1, svbot As Double
        Dim icompute As Integer
        Dim FbImax, Fbimin, Scratchdepth, SH_AnchorLockOff As Double
        Dim DepthExcav_ELmin, DepthExcav_ELmax, DepthExcav_H As Double
        Dim DepstInThisZone As Integer
        Dim FirstSupportEL, LastSupportEL As Double
        Dim sveBOTIntens As Double

        Dim compute As String

        Dim ThisScratch As ScratchWriter
        ThisScratch = MOD_ScratchWriter.MyScratch
        Dim TextForError As String = ""
        Dim Netload As Double
        Dim SynLoad As Double
        Dim TEMPSTRING As String = " "
        ' A blank line separates this stage's log from earlier output.
        ThisScratch.WriteMSG(TEMPSTRING)


        DepstInThisZone = -1
        Nds = 0
        Nde = 0
        icompute = 0
        compute = vbTab & vbTab
        ' The last left-surface point and the first right-surface point are the two ground levels
        ' compared. The higher one is the retained top (ELmax) and the lower one is the excavation
        ' (ELmin).
        SurfaceBelowExcav = ST.SurfaceL.GetUpperBound(0)
        DepthExcav_ELmin = Math.Min(ST.SurfaceL(SurfaceBelowExcav).Y, ST.SurfaceR(0).Y)
        DepthExcav_ELmax = Math.Max(ST.SurfaceL(SurfaceBelowExcav).Y, ST.SurfaceR(0).Y)
        DepthExcav_H = DepthExcav_ELmax - DepthExcav_ELmin
        ' icompute picks the driving side: -1 when the left is higher, 1 when the right is higher
        ' and 0 when both are level. Most branches below treat 0 like the left side.
        If ST.SurfaceL(SurfaceBelowExcav).Y > ST.SurfaceR(0).Y Then
            icompute = -1
        ElseIf ST.SurfaceL(SurfaceBelowExcav).Y < ST.SurfaceR(0).Y Then
            icompute = 1
        End If
        ' Nds becomes the first node at or below the excavation; if no node qualifies it stays 0.
        For j = 0 To MyW.Nd
            If MyW.EL(j) <= DepthExcav_ELmin Then
                Nds = j
                Exit For
            End If
        Next j ' at excavation
        ' Nde is the first node at or below the top surface, searched only up to Nds, so Nde never
        ' exceeds Nds; if no node qualifies it stays 0.
        For j = 0 To Nds
            If MyW.EL(j) <= DepthExcav_ELmax Then
                Nde = j
                Exit For
            End If
        Next j 'at surface



        'sveBOTIntens
        If icompute <= 0 Then
            ' sveBOTIntens is the effective vertical stress at the excavation node on the driving
            ' side, and svbot below is the total vertical stress there. Both feed the kA formulas
            ' and the logged values.
            sveBOTIntens = MyW.SvL(Nds, MyN)
        Else
            sveBOTIntens = MyW.SvR(Nds, MyN)
        End If

        'svtBOTIntens
        Select Case icompute
            Case Is <= 0
                svbot = MyW.SvTL(Nds, MyN)
            Case Is > 0
                svbot = MyW.SvTR(Nds, MyN)
        End Select


        TextForStage = compute & "FHWA (Federal Highway Administration) selected for driving earth pressures" & vbCrLf
        TextForStage = TextForStage & compute & "Excavation height H= " & DepthExcav_H & ", Surface ELtop: = " & DepthExcav_ELmax & ", Excavation ELexc: " & Math.Round(DepthExcav_ELmin, 3) & vbCrLf
        TextForStage = TextForStage & compute & "Total vertical stress at excavation svtBOT = " & Math.Round(svbot, 3) & MyI.UnitS & vbCrLf
        TextForStage = TextForStage & compute & "Effective vertical stress at excavation sveBOT = " & Math.Round(sveBOTIntens, 3) & MyI.UnitS
        MyScratch.WriteMSG(TextForStage)


        ' DepstInThisZone ends as the number of supports strictly between the two surface levels,
        ' minus one: -1 means none, 0 means one, and above 0 means several. FirstSupportEL keeps the
        ' highest support elevation and LastSupportEL the lowest.
        FirstSupportEL = DepthExcav_ELmin
        LastSupportEL = DepthExcav_ELmin
        Try
            '           find the top and bottom support elevations
            For j = 0 To SP.GetUpperBound(0)
                If SP(j).IsActive(MyN) Then
                    If SP(j).WallIndex = Windex Or SP(j).WallIndexEnd = Windex Then
                        ' The comparisons are strict, so a support lying exactly at either surface
                        ' level is not counted.
                        If SP(j).Z < DepthExcav_ELmax And SP(j).Z > DepthExcav_ELmin Then
                            DepstInThisZone += 1
                            If DepstInThisZone = 0 Then
                                FirstSupportEL = SP(j).Z
                                LastSupportEL = SP(j).Z
                            Else
                                FirstSupportEL = Math.Max(FirstSupportEL, SP(j).Z)
                                LastSupportEL = Math.Min(LastSupportEL, SP(j).Z)
                            End If
                        End If
                    End If
                End If
            Next j
        Catch ex As Exception

        End Try


        ' UseAVEfr stays True for zero or one support in the zone and is cleared for several; it
        ' is passed on to FHWA_TotalMaxPressure.
        UseAVEfr = True
        Try
            'H1 is length from the top to top support, Hn is distance from bottom support to excavation
            HP1 = DepthExcav_ELmax - FirstSupportEL
            HPn = LastSupportEL - DepthExcav_ELmin

            ' These percentages of H feed Drive_Ka_Trap. Example: ELtop=100, ELexc=90 and supports
            ' at 97 and 93 give H=10, H1=3, Hn=3, so both are 30.
            HPH1 = HP1 / DepthExcav_H * 100
            HPHn = HPn / DepthExcav_H * 100
        Catch ex As Exception

        End Try

        If DepstInThisZone > 0 Then
            UseAVEfr = False
            TextForStage = compute & "FHWA Trapezoidal earth pressure distribution for multiple supports is applied." & vbCrLf

            TextForStage = TextForStage & compute & "Top support elevation ELsp1: " & FirstSupportEL & ", bottom support elevation ELspn= " & LastSupportEL & vbCrLf
        Else
            TextForStage = compute & "FHWA Trapezoidal earth pressure distribution for one support is applied." & vbCrLf
            TextForStage = TextForStage & compute & "Support elevation ELsp1: " & FirstSupportEL & vbCrLf

        End If
        TextForStage = TextForStage & compute & "H1= ELtop - ELsp1= " & HP1 & ", Hn= ELspn - ELexc = " & HPn & vbCrLf
        TextForStage = TextForStage & compute & "HPtr(%)= H1/H = " & Math.Round(HPH1, 3) & ", HptrB (%)= Hn/H = " & Math.Round(HPHn, 3) & vbCrLf
        MyScratch.WriteMSG(TextForStage)
        ' UseAVEc ends True only if the friction and cohesion of every element from Nde to Nds-1
        ' equal those at Nde. FrSum1 and sutemp1 keep those top values for the single-layer rules
        ' below. If Nde equals Nds the loop is empty and the soil counts as uniform.
        UseAVEc = True
        If icompute <= 0 Then
            FrNOW = MyW.SpLJ(Nde).Fr(MyN)
            csum1 = MyW.SpLJ(Nde).c(MyN)
            FrSum1 = FrNOW
            sutemp1 = csum1
            For j = Nde To Nds - 1
                If MyW.SpLJ(j).Fr(MyN) <> FrNOW Then
                    UseAVEc = False
                    Exit For
                End If
                If MyW.SpLJ(j).c(MyN) <> csum1 Then
                    UseAVEc = False
                    Exit For
                End If
            Next j
        Else
            FrNOW = MyW.SpRJ(Nde).Fr(MyN)
            csum1 = MyW.SpRJ(Nde).c(MyN)
            FrSum1 = FrNOW
            sutemp1 = csum1
            For j = Nde To Nds - 1
                If MyW.SpRJ(j).Fr(MyN) <> FrNOW Then
                    UseAVEc = False
                    Exit For

                End If
                If MyW.SpRJ(j).c(MyN) <> csum1 Then
                    UseAVEc = False
                    Exit For
                End If
            Next j
        End If
        If UseAVEc Then
            TextForStage = compute & "FHWA solution will be applied for one layer above excavation"
        Else
            TextForStage = compute & "FHWA solution will be applied with recommendations for stratified soil layers (multiple layers"
        End If
        MyScratch.WriteMSG(TextForStage)

        basalindex = -1
        Try
            ' Hp receives the basal factor of safety, and x is read afterwards as the depth to the
            ' firm base (dBase). Back-calculating SuBase = FS·svtBOT/5.7 makes NsIndex =
            ' svtBOT/SuBase equal to 5.7/FS. So FS=1.5 gives 3.8, FS=1 gives 5.7 and FS=0.8 gives
            ' about 7.1.
            Hp = MOD_BasalFS.Calculate_BasalFSIndex(MyN, MyW, MyB, ST, ST, GWT, MyI, SL, tempUserCode, DS, x, UseCustomLineMode, TextForStage, compute)
            TextForStage = compute & "Depth to base rock layer (or other firm layer ot bottom of model) dBase = " & Math.Round(x, 3) & MyI.UnitL & vbCrLf
            sutempBase = Hp * svbot / 5.7
            basalindex = svbot / sutempBase
            TextForStage = TextForStage & compute & "FS basal = " & Math.Round(Hp, 3) & ", SuBase(average)= FS Basal x svtBot/ 5.7 = " & Math.Round(sutempBase, 3) & MyI.UnitS & vbCrLf
            TextForStage = TextForStage & compute & "NsIndex = svtBOT / SuBase = " & Math.Round(basalindex)
        Catch ex As Exception
            ' Any failure falls back to NsIndex = 5. That selects the 4-to-6 cohesive rule and
            ' leaves both Henkel branches unused.
            TextForStage = compute & "Error in FSbasal or FSbasal not applicable, use NsIndex = 5 "
            basalindex = 5
        End Try
        MyScratch.WriteMSG(TextForStage)
        Kactive = 1

        ' Active pressures on the driving side are recomputed before they are read below (Sa at
        ' Nds here, and within Drive_Ka_Trap), unless SkipKaCalcs is set.
        If SkipKaCalcs = False Then
            TextForStage = compute & "FHWA: Recalculate active earth pressures"
            Drive_Ka(MyN, MyW, icompute)
            If ST.UseWallFRA Then
                TextForStage = TextForStage & ", with active wall friction"
                Drive_ReCALC_WallFriction(MyN, icompute, MyW, ST, TextForError, compute)
            End If
            MyScratch.WriteMSG(TextForStage)
        End If
        ' Uniform soil: pick a peak SynLoad, then spread it over the nodes. With friction, the
        ' triangular active load qMax·H/2 is turned into a trapezoid peak by
        ' FHWA_TotalMaxPressure; for pure clay, mClay·sveBOT is used directly. The Ns rules later
        ' overwrite SynLoad, so with c > 0 the last rule that applies wins. If c and friction are
        ' both zero no rule fires and SynLoad stays 0.
        If UseAVEc Then
            If sutemp1 = 0 And FrSum1 > 0 Then
                If icompute <= 0 Then
                    SynLoad = ST.Drive_Ka_Mult * MyW.SpLI(Nds).Sa(MyN)
                Else
                    SynLoad = ST.Drive_Ka_Mult * MyW.SpRI(Nds).Sa(MyN)
                End If
                TextForStage = compute & "Active pressure at excavation (one layer with only friction) sh.active1= " & Math.Round(SynLoad / ST.Drive_Ka_Mult, 3) & MyI.UnitS & vbCrLf
                TextForStage = TextForStage & compute & "    qMax1 = sh.active1 x Pressure multiplier= " & Math.Round(SynLoad / ST.Drive_Ka_Mult, 3) & " x " & ST.Drive_Ka_Mult & ", qMax = " & Math.Round(SynLoad, 3) & MyI.UnitS & vbCrLf
                ' This is the area of the active triangle: qMax=12 over H=10 gives 60.
                Netload = SynLoad * DepthExcav_H / 2
                TextForStage = TextForStage & compute & "    Total horizontal load= qMax1 x H / 2= " & Math.Round(Netload, 3)

                MyScratch.WriteMSG(TextForStage)
                ' The returned value replaces SynLoad and becomes the peak ordinate that the node
                ' loops scale. The call also rewrites TextForStage, which is then prefixed and
                ' logged.
                SynLoad = FHWA_TotalMaxPressure(Netload, UseAVEfr, DepthExcav_H, HP1, HPn, TextForStage)
                TextForStage = compute & TextForStage
                MyScratch.WriteMSG(TextForStage)
            Else
                If FrSum1 > 0 And sutemp1 > 0 Then

                    If icompute <= 0 Then
                        SynLoad = ST.Drive_Ka_Mult * MyW.SpLI(Nds).Sa(MyN)
                    Else
                        SynLoad = ST.Drive_Ka_Mult * MyW.SpRI(Nds).Sa(MyN)
                    End If
                    TextForStage = compute & "Active pressure at excavation (one layer with friction and c') sh.active1= " & Math.Round(SynLoad / ST.Drive_Ka_Mult, 3) & MyI.UnitS & vbCrLf
                    TextForStage = TextForStage & compute & "    qMax1 = sh.active1 x Pressure multiplier= " & Math.Round(SynLoad / ST.Drive_Ka_Mult, 3) & " x " & ST.Drive_Ka_Mult & ", qMax = " & Math.Round(SynLoad, 3) & MyI.UnitS & vbCrLf
                    Netload = SynLoad * DepthExcav_H / 2
                    TextForStage = TextForStage & compute & "    Total horizontal load= qMax1 x H / 2= " & Math.Round(Netload, 3)
                    SynLoad = FHWA_TotalMaxPressure(Netload, UseAVEfr, DepthExcav_H, HP1, HPn, TextForStage)
                    TextForStage = compute & TextForStage
                    MyScratch.WriteMSG(TextForStage)
                End If
                If FrSum1 = 0 And sutemp1 > 0 Then
                    TextForStage = compute & "Active pressure at excavation (cohesive only, likely clay layer) " & vbCrLf

                    If icompute <= 0 Then
                        ' Pure clay takes mClay times the effective vertical stress at the
                        ' excavation as the peak, with no load-to-peak conversion.
                        SynLoad = ST.mClay * MyW.SvL(Nds, MyN)

                        TextForStage = TextForStage & compute & "    qMax1 = mClay x sveBOT (left side)= " & ST.mClay & " x " & Math.Round(MyW.SvL(Nds, MyN), 3) & ", qMax = " & Math.Round(SynLoad, 3) & MyI.UnitS & vbCrLf
                    Else
                        SynLoad = ST.mClay * MyW.SvR(Nds, MyN)
                        TextForStage = TextForStage & compute & "    qMax1 = mClay x sveBOT (right side)= " & ST.mClay & " x " & Math.Round(MyW.SvR(Nds, MyN), 3) & ", qMax = " & Math.Round(SynLoad, 3) & MyI.UnitS & vbCrLf
                    End If
                    TextForStage = TextForStage & compute & "Note: qMax may be later modified if NsIndex>4 and NsIndex <=6"
                    MyScratch.WriteMSG(TextForStage)
                End If
                ' For 4 < Ns <= 6 the cohesive kA1 = 1 - 4·Su/svtBOT replaces any SynLoad set
                ' above. Example: Su=20 and svtBOT=200 give kA1=0.6; with sveBOT=120 and H=10 the
                ' load is 0.5·0.6·120·10 = 360.
                If basalindex > 4 And basalindex <= 6 And sutemp1 > 0 Then
                    Kactive = 1
                    sutempL1 = 1 - 4 * sutemp1 / svbot
                    TextForStage = compute & "FHWA: NsIndex = " & Math.Round(basalindex, 3) & " between 4 and 6, typically indicates that basal stability is not an issue" & vbCrLf
                    TextForStage = TextForStage & compute & "kA1 = 1 - 4 x Su / svtBOT = 1 - 4 x " & Math.Round(sutemp1, 3) & "/" & Math.Round(sveBOTIntens, 3) & " = " & Math.Round(sutempL1, 3) & vbCrLf
                    Try
                        Netload = 0.5 * sutempL1 * sveBOTIntens * DepthExcav_H
                        TextForStage = TextForStage & compute & "    Total horizontal load= kA1 x sveBOT x  H / 2= " & Math.Round(Netload, 3) & vbCrLf
                        SynLoad = FHWA_TotalMaxPressure(Netload, UseAVEfr, DepthExcav_H, HP1, HPn, TextForStage)
                        TextForStage = compute & TextForStage
                        MyScratch.WriteMSG(TextForStage)
                    Catch ex As Exception

                    End Try
                End If
                ' For Ns > 6 the Henkel form adds a base term. Example: Su=20, svtBOT=200, x=5,
                ' H=10 and SuBase=30 give kA1 = 0.6 + 2·1.414·0.5·(1 - 0.771) ≈ 0.924.
                If basalindex > 6 And sutemp1 > 0 Then

                    TextForStage = compute & "FHWA: NsIndex = " & Math.Round(basalindex, 3) & " > 6, typically indicates that basal stability can be issue. Use Henkel equation for kA (Eq. 12, pg 58 FHWA)." & vbCrLf
                    Try
                        TextForStage = TextForStage & compute & "kA1 = 1 - 4 x Su / svtBOT + 2 x (2)^0.5 x (Dbase/H) x (1-5.14 x SuBase /svtBOT) " & vbCrLf
                        sutempL1 = 1 - 4 * sutemp1 / svbot + 2 * Math.Sqrt(2) * (x / DepthExcav_H) * (1 - 5.14 * sutempBase / svbot)
                        TextForStage = TextForStage & compute & "Ka1 = 1 - 4 x " & Math.Round(sutemp1, 3) & " / " & Math.Round(svbot, 3) & " + 2 x 2^0.5 x (" & Math.Round(x, 3) & "/" & Math.Round(DepthExcav_H, 3) & ") x "
                        TextForStage = TextForStage & "(1 - 5.14 x " & Math.Round(sutempBase, 3) & "/" & Math.Round(svbot, 3) & ")"
                        TextForStage = TextForStage & " = " & Math.Round(sutempL1, 3) & vbCrLf
                    Catch ex As Exception
                        ' If the Henkel expression throws, kA1 falls back to 1 and the load is
                        ' still computed.
                        sutempL1 = 1
                        TextForStage = TextForStage & compute & "Likely error with zero total stress at excavation level, use Ka1= 1"

                    End Try

                    MyScratch.WriteMSG(TextForStage)
                    Try
                        Netload = 0.5 * sutempL1 * sveBOTIntens * DepthExcav_H
                        TextForStage = compute & "    Total horizontal load= kA1 x sveBOT x  H / 2= " & Math.Round(Netload, 3) & vbCrLf
                        MyScratch.WriteMSG(TextForStage)
                        SynLoad = FHWA_TotalMaxPressure(Netload, UseAVEfr, DepthExcav_H, HP1, HPn, TextForStage)
                        TextForStage = compute & TextForStage
                        MyScratch.WriteMSG(TextForStage)
                    Catch ex As Exception

                    End Try
                End If
            End If

            ' Spread the peak: each node from the top node Nde to the excavation node Nds gets R =
            ' factor × SynLoad. The factor comes from the one-support shape when DepstInThisZone
            ' is 0 and from FHWA_PER_MULT when it is above 0. With no support in the zone neither
            ' loop runs, and R is not written here.
            If DepstInThisZone = 0 Then
                If icompute <= 0 Then
                    For j = Nde To Nds
                        ' csum1 is reused as the depth of node j below the top node; for example
                        ' EL(Nde)=100 and EL(j)=95 give 5.
                        csum1 = MyW.EL(Nde) - MyW.EL(j)
                        FrNOW = FHWA_PER_SINGLE(HP1, DepthExcav_H, csum1, ST.Use50PerCentLimitStiffProfiles)
                        MyW.SpLI(j).R(MyN) = FrNOW * SynLoad
                        If j < Nds Then MyW.SpLJ(j).R(MyN) = MyW.SpLI(j).R(MyN)
                    Next j
                Else
                    For j = Nde To Nds
                        csum1 = MyW.EL(Nde) - MyW.EL(j)
                        FrNOW = FHWA_PER_SINGLE(HP1, DepthExcav_H, csum1, ST.Use50PerCentLimitStiffProfiles)
                        MyW.SpRI(j).R(MyN) = FrNOW * SynLoad
                        If j < Nds Then MyW.SpRJ(j).R(MyN) = MyW.SpRI(j).R(MyN)
                    Next j
                End If
            ElseIf DepstInThisZone > 0 Then
                If icompute <= 0 Then
                    For j = Nde To Nds
                        csum1 = MyW.EL(Nde) - MyW.EL(j)
                        FrNOW = FHWA_PER_MULT(HP1, DepthExcav_H, HPn, csum1, ST.Use50PerCentLimitStiffProfiles)
                        MyW.SpLI(j).R(MyN) = FrNOW * SynLoad
                        If j < Nds Then MyW.SpLJ(j).R(MyN) = MyW.SpLI(j).R(MyN)
                    Next j
                Else
                    For j = Nde To Nds
                        csum1 = MyW.EL(Nde) - MyW.EL(j)
                        FrNOW = FHWA_PER_MULT(HP1, DepthExcav_H, HPn, csum1, ST.Use50PerCentLimitStiffProfiles)
                        MyW.SpRI(j).R(MyN) = FrNOW * SynLoad
                        If j < Nds Then MyW.SpRJ(j).R(MyN) = MyW.SpRI(j).R(MyN)
                    Next j
                End If

            End If

        Else
            ' Stratified soil: with one support the bottom triangle spans two thirds of the height
            ' below that support. For H=10 and H1=3 that is 2·7/30 = 46.7% of H. With several
            ' supports, the Hn/H from the support search is kept.
            If DepstInThisZone = 0 Then HPHn = 2 * (DepthExcav_H - HP1) / (3 * DepthExcav_H) * 100
            ' kA starts as the stage pressure multiplier; only the Henkel branch replaces it.
            sutempL1 = ST.Drive_Ka_Mult
            TextForStage = compute & "FHWA: Pressure multiplier for frictional soils kA= " & sutempL1
            ' For Ns > 6, cohesion and friction are merged into one equivalent Su: the average c
            ' plus the average sv·tan(Fr) over nodes Nde to Nds. The Henkel kA1 is then applied as
            ' in the uniform case. Math.Tan reads Fr in radians.
            If basalindex > 6 Then
                Select Case icompute
                    Case Is < 0
                        sutemp1 = 0
                        FrNOW = 0
                        For j = Nde To Nds
                            sutemp1 += MyW.SpLJ(j).c(MyN)
                            FrNOW += MyW.SvL(j, MyN) * Math.Tan(MyW.SpLJ(j).Fr(MyN))
                        Next j
                        ' The averages divide by the node count Nds - Nde + 1; for example, nodes
                        ' 2 to 6 give 5.
                        sutemp1 = sutemp1 / (Nds - Nde + 1)
                        FrNOW = FrNOW / (Nds - Nde + 1)
                    Case Is > 0
                        sutemp1 = 0
                        FrNOW = 0
                        For j = Nde To Nds
                            sutemp1 += MyW.SpRJ(j).c(MyN)
                            FrNOW += MyW.SvR(j, MyN) * Math.Tan(MyW.SpRJ(j).Fr(MyN))
                        Next j
                        sutemp1 = sutemp1 / (Nds - Nde + 1)
                        FrNOW = FrNOW / (Nds - Nde + 1)
                End Select
                TextForStage = compute & "FHWA: NsIndex = " & Math.Round(basalindex, 3) & " > 6, typically indicates that basal stability can be issue. Use Henkel equation for kA (Eq. 12, pg 58 FHWA)." & vbCrLf
                TextForStage = TextForStage & compute & " To approximate the solution, the program combines the frictional and cohesive resistances into SuAve= Su.temp + Average(SVeffective x tan(Friction) = " & Math.Round(sutemp1, 3) & " + " & Math.Round(FrNOW, 3) & vbCrLf

                sutemp1 = sutemp1 + FrNOW
                TextForStage = TextForStage & compute & "kA1 = 1 - 4 x Su / svtBOT + 2 x (2)^0.5 x (Dbase/H) x (1-5.14 x SuBase /svtBOT) " & vbCrLf
                sutempL1 = 1 - 4 * sutemp1 / svbot + 2 * Math.Sqrt(2) * (x / DepthExcav_H) * (1 - 5.14 * sutempBase / svbot)
                TextForStage = TextForStage & compute & "Ka1 = 1 - 4 x " & Math.Round(sutemp1, 3) & " / " & Math.Round(svbot, 3) & " + 2 x 2^0.5 x (" & Math.Round(x, 3) & "/" & Math.Round(DepthExcav_H, 3) & ") x "
                TextForStage = TextForStage & "(1 - 5.14 x " & Math.Round(sutempBase, 3) & "/" & Math.Round(svbot, 3) & ")"
                TextForStage = TextForStage & " = " & Math.Round(sutempL1, 3) & vbCrLf
                Netload = 0.5 * sutempL1 * sveBOTIntens * DepthExcav_H
                TextForStage = TextForStage & compute & "    Total horizontal load= kA1 x sveBOT x  H / 2= " & Math.Round(Netload, 3) & vbCrLf
                MyScratch.WriteMSG(TextForStage)
                SynLoad = FHWA_TotalMaxPressure(Netload, UseAVEfr, DepthExcav_H, HP1, HPn, TextForStage)
                TextForStage = compute & TextForStage
                MyScratch.WriteMSG(TextForStage)
                ' Same node distribution as in the uniform branch, now scaled by the Henkel peak.
                If DepstInThisZone = 0 Then
                    If icompute <= 0 Then
                        For j = Nde To Nds
                            csum1 = MyW.EL(Nde) - MyW.EL(j)
                            FrNOW = FHWA_PER_SINGLE(HP1, DepthExcav_H, csum1, ST.Use50PerCentLimitStiffProfiles)
                            MyW.SpLI(j).R(MyN) = FrNOW * SynLoad
                            If j < Nds Then MyW.SpLJ(j).R(MyN) = MyW.SpLI(j).R(MyN)
                        Next j
                    Else
                        For j = Nde To Nds
                            csum1 = MyW.EL(Nde) - MyW.EL(j)
                            FrNOW = FHWA_PER_SINGLE(HP1, DepthExcav_H, csum1, ST.Use50PerCentLimitStiffProfiles)
                            MyW.SpRI(j).R(MyN) = FrNOW * SynLoad
                            If j < Nds Then MyW.SpRJ(j).R(MyN) = MyW.SpRI(j).R(MyN)
                        Next j
                    End If
                ElseIf DepstInThisZone > 0 Then
                    If icompute <= 0 Then
                        For j = Nde To Nds
                            csum1 = MyW.EL(Nde) - MyW.EL(j)
                            FrNOW = FHWA_PER_MULT(HP1, DepthExcav_H, HPn, csum1, ST.Use50PerCentLimitStiffProfiles)
                            MyW.SpLI(j).R(MyN) = FrNOW * SynLoad
                            If j < Nds Then MyW.SpLJ(j).R(MyN) = MyW.SpLI(j).R(MyN)
                        Next j
                    Else
                        For j = Nde To Nds
                            csum1 = MyW.EL(Nde) - MyW.EL(j)
                            FrNOW = FHWA_PER_MULT(HP1, DepthExcav_H, HPn, csum1, ST.Use50PerCentLimitStiffProfiles)
                            MyW.SpRI(j).R(MyN) = FrNOW * SynLoad
                            If j < Nds Then MyW.SpRJ(j).R(MyN) = MyW.SpRI(j).R(MyN)
                        Next j
                    End If

                End If

            Else
                TextForStage = compute & "FHWA: earth pressures from active x factor, with top triangular portion= " & Math.Round(HPH1, 3) & "% of H , bottom triangular portion= " & Math.Round(HPHn, 3) & "% of H, and factor kA=" & Math.Round(sutempL1, 3)
                MyScratch.WriteMSG(TextForStage)
                ' Otherwise Drive_Ka_Trap builds the trapezoid from kA and the two percentages.
                ' The 50% step below then works on the R values present after this call.
                Drive_Ka_Trap(MyN, MyW, icompute, sutempL1, HPH1, HPHn, ST.UseWallFRA, ST, MyB, SL, tempUserCode, SkipKaCalcs, TextForError, compute)

                ' Optional floor for stiff profiles. The largest R from node 0 to Nds on the
                ' driving side (both entries) is taken as the peak. Below mid-height of the bottom
                ' triangle, any node above the excavation with R under half that peak is raised
                ' onto a line running from half the peak to the full peak at the excavation.
                If ST.Use50PerCentLimitStiffProfiles Then
                    Select Case icompute
                        Case Is <= 0
                            For j = 0 To Nds
                                Scratchdepth = Math.Max(Scratchdepth, MyW.SpLI(j).R(MyN))
                                Scratchdepth = Math.Max(Scratchdepth, MyW.SpLJ(j).R(MyN))
                            Next j
                        Case Is > 0
                            For j = 0 To Nds
                                Scratchdepth = Math.Max(Scratchdepth, MyW.SpRI(j).R(MyN))
                                Scratchdepth = Math.Max(Scratchdepth, MyW.SpRJ(j).R(MyN))
                            Next j
                    End Select
                    Try
                        Fbimin = 0.5 * Scratchdepth
                        TextForStage = compute & "FHWA: User has selected the option not to allow hor. earth pressure smaller than 50% of the max earth pressure below the lowest support." & vbCrLf
                        TextForStage = TextForStage & compute & "    Pressure increased on lower triangular portion from 50% =  plim= " & Math.Round(Fbimin, 3) & " to max at excavation."
                        MyScratch.WriteMSG(TextForStage)
                        ' FbImax is a slope per unit elevation, and SH_AnchorLockOff is the
                        ' elevation halfway up the bottom triangle, so at EL(Nds) the line gives
                        ' 0.5·peak + 0.5·peak = peak. Example: H=10, HPHn=30 and peak 60 give
                        ' Fbimin=30 and a slope of 20 starting 1.5 above the excavation. A node
                        ' 0.5 lower than that start gets 40.
                        FbImax = Scratchdepth / (HPHn * DepthExcav_H / 100)
                        SH_AnchorLockOff = MyW.EL(Nds) + 0.5 * HPHn * DepthExcav_H / 100

                        For j = 0 To Nds - 1

                            If MyW.EL(j) < SH_AnchorLockOff Then
                                Select Case icompute
                                    Case Is <= 0
                                        If MyW.SpLI(j).R(MyN) < Fbimin Then
                                            MyW.SpLI(j).R(MyN) = Fbimin + FbImax * (SH_AnchorLockOff - MyW.EL(j))
                                            MyW.SpLJ(j).R(MyN) = MyW.SpLI(j).R(MyN)
                                        End If
                                    Case Is > 0
                                        If MyW.SpRI(j).R(MyN) < Fbimin Then
                                            MyW.SpRI(j).R(MyN) = Fbimin + FbImax * (SH_AnchorLockOff - MyW.EL(j))
                                            MyW.SpRJ(j).R(MyN) = MyW.SpRI(j).R(MyN)
                                        End If
                                End Select
                            End If
                        Next j
                        j = Nds
                        Select Case icompute
                            Case Is <= 0
                                MyW.SpLI(j).R(MyN) = Scratchdepth
                            Case Is > 0
                                MyW.SpRI(j).R(MyN) = Scratchdepth
                        End Select

                    Catch ex As Exception

                    End Try
                End If
            End If


        End If

    End Sub


End Module
