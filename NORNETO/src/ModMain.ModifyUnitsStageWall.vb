' Converts stored project data from one unit system to another in place. Each length, stress,
' force, moment, stiffness and unit-weight field is multiplied by the matching factor in a
' UnitConversion record, then optionally rounded to fixed or per-quantity decimals.
' ModifyUnits_Stage handles stages and their result arrays. ModifyUnits_Wall and
' ModifyUnits_OneWall convert walls and pass each wall's diaphragm slabs, beam and sheet pile to
' ModifyUnits_Slab, ModifyUnits_SteelBeam and ModifyUnits_SheetPile with rounding off. Every
' routine overwrites its ByRef argument, so running one twice on the same data applies the factor
' twice.
Imports NORNETO.modMain
Imports NORNETO.MOD_LoadsAndCombos
Imports NORNETO.MOD_ROUTINES
Partial Module ModMain
    ''' <summary>
    ''' Scales every stage in two passes: first geometry, then results. Composite quantities use
    ''' products or ratios of the basic factors, for example U.S / U.L.
    ''' </summary>
    Public Sub ModifyUnits_Stage(ByRef ST() As ModMain.Stage, ByVal U As ModMain.UnitConversion, ByVal DoRound As Boolean)

        ' This loop has no Try, so SurfaceL and SurfaceR must be allocated on every stage. If one
        ' is Nothing, GetUpperBound throws and the exception reaches the caller, with earlier
        ' stages already scaled.
        For ss As Integer = 0 To ST.GetUpperBound(0)
            For counter As Integer = 0 To ST(ss).SurfaceL.GetUpperBound(0)
                ST(ss).SurfaceL(counter).X *= U.L
                ST(ss).SurfaceL(counter).Y *= U.L
                If DoRound Then
                    ' Rounding here uses a fixed 3 decimals, not U.rL. With X = 10 and U.L =
                    ' 0.3048, X becomes 3.048 and stays 3.048.
                    ST(ss).SurfaceL(counter).X = System.Math.Round(ST(ss).SurfaceL(counter).X, 3)
                    ST(ss).SurfaceL(counter).Y = System.Math.Round(ST(ss).SurfaceL(counter).Y, 3)
                End If
            Next
            For counter As Integer = 0 To ST(ss).SurfaceR.GetUpperBound(0)
                ST(ss).SurfaceR(counter).X *= U.L
                ST(ss).SurfaceR(counter).Y *= U.L
                If DoRound Then
                    ST(ss).SurfaceR(counter).X = System.Math.Round(ST(ss).SurfaceR(counter).X, 3)
                    ST(ss).SurfaceR(counter).Y = System.Math.Round(ST(ss).SurfaceR(counter).Y, 3)
                End If
            Next
            ST(ss).ReqToe *= U.L
            ST(ss).Zcut *= U.L
            If DoRound Then
                ST(ss).ReqToe = System.Math.Round(ST(ss).ReqToe, 3)
                ST(ss).Zcut = System.Math.Round(ST(ss).Zcut, 3)
            End If

        Next





        ''============Two-Step Results
        For ss As Integer = 0 To ST.GetUpperBound(0)


            ' The bound comes from Y, so P must have at least as many entries as Y. The two arrays
            ' are paired by index as elevation and pressure.
            For counter As Integer = 0 To ST(ss).DR_PRESS.Y.GetUpperBound(0)
                ST(ss).DR_PRESS.Y(counter) *= U.L
                ST(ss).DR_PRESS.P(counter) *= U.S
                If DoRound Then
                    ST(ss).DR_PRESS.Y(counter) = System.Math.Round(ST(ss).DR_PRESS.Y(counter), 3)
                    ' Pressures keep 2 decimals while their elevations keep 3.
                    ST(ss).DR_PRESS.P(counter) = System.Math.Round(ST(ss).DR_PRESS.P(counter), 2)
                End If
            Next

            For counter As Integer = 0 To ST(ss).UPRESSL.Y.GetUpperBound(0)
                ST(ss).UPRESSL.Y(counter) *= U.L
                ST(ss).UPRESSL.P(counter) *= U.S
                If DoRound Then
                    ST(ss).UPRESSL.Y(counter) = System.Math.Round(ST(ss).UPRESSL.Y(counter), 3)
                    ST(ss).UPRESSL.P(counter) = System.Math.Round(ST(ss).UPRESSL.P(counter), 2)
                End If
            Next
            For counter As Integer = 0 To ST(ss).UPRESSR.Y.GetUpperBound(0)
                ST(ss).UPRESSR.Y(counter) *= U.L
                ST(ss).UPRESSR.P(counter) *= U.S
                If DoRound Then
                    ST(ss).UPRESSR.Y(counter) = System.Math.Round(ST(ss).UPRESSR.Y(counter), 3)
                    ST(ss).UPRESSR.P(counter) = System.Math.Round(ST(ss).UPRESSR.P(counter), 2)
                End If
            Next
            ' The ratio is a pressure-per-length factor. With U.S = 2 and U.L = 4 the factor is
            ' 0.5, so an RM1 of 10 becomes 5, kept to 4 decimals.
            ST(ss).Drive_TwoStep_RM1 *= U.S / U.L
            ST(ss).Drive_TwoStep_RM2 *= U.S / U.L
            If DoRound Then
                ST(ss).Drive_TwoStep_RM1 = System.Math.Round(ST(ss).Drive_TwoStep_RM1, 4)
                ST(ss).Drive_TwoStep_RM2 = System.Math.Round(ST(ss).Drive_TwoStep_RM2, 4)
            End If
            ' EQ_Ubot, EQ_Utop, EQ_Zbot and EQ_Ztop are scaled but never rounded. Only the three
            ' fields in the block below are rounded.
            ST(ss).EQ_Ubot *= U.S
            ST(ss).EQ_Utop *= U.S
            ST(ss).EQ_Zbot *= U.L
            ST(ss).EQ_Ztop *= U.L
            ST(ss).EQ_DXallowDes *= U.Dx
            ST(ss).EQ_aMax *= U.L
            ST(ss).EQ_vMax *= U.L
            If DoRound Then
                ' These roundings take their decimal counts from U rather than fixed numbers.
                ST(ss).EQ_DXallowDes = System.Math.Round(ST(ss).EQ_DXallowDes, U.rDx)
                ST(ss).EQ_aMax = System.Math.Round(ST(ss).EQ_aMax, U.rL)
                ST(ss).EQ_vMax = System.Math.Round(ST(ss).EQ_vMax, U.rL)
            End If
            ST(ss).PassiveMaxPressure *= U.S
            If DoRound Then
                ST(ss).PassiveMaxPressure = System.Math.Round(ST(ss).PassiveMaxPressure, U.rS)
            End If
        Next
        ' DX_Clough is scaled by the displacement factor in a separate pass and is never rounded,
        ' whatever DoRound is.
        For ss As Integer = 0 To ST.GetUpperBound(0)
            ST(ss).DX_Clough *= U.Dx
        Next

    End Sub

    ''' <summary>
    ''' Converts every wall in the array. DS is read only for its stage count, which bounds the
    ''' second index of EI. PileOffset is not scaled here, while ModifyUnits_OneWall does scale it.
    ''' </summary>
    Sub ModifyUnits_Wall(ByRef MyW() As ModMain.Wall, ByVal U As ModMain.UnitConversion, ByVal DoRound As Boolean, ByRef DS As MOD_DesignSections.DesignSection)
        Dim s As Integer

        For j As Integer = 0 To MyW.GetUpperBound(0)
            MyW(j).Top *= U.L
            MyW(j).X *= U.L
            MyW(j).L *= U.L
            MyW(j).Lb *= U.L
            MyW(j).S *= U.L
            MyW(j).Sact *= U.L
            MyW(j).Spass *= U.L
            MyW(j).W *= U.L
            MyW(j).Fc *= U.fc
            MyW(j).FyRebar *= U.fc
            MyW(j).FySteel *= U.fc
            MyW(j).Esteel *= U.E
            MyW(j).Econc *= U.E
            MyW(j).DELTA *= U.L
            ' Unit weights use U.S / U.L and are later rounded to a fixed 4 decimals.
            MyW(j).gConc *= U.S / U.L
            MyW(j).gSteel *= U.S / U.L
            ' ChannelOffset uses the displacement factor U.Dx, not U.L.
            MyW(j).ChannelOffset *= U.Dx
            If DoRound Then
                MyW(j).Fc = System.Math.Round(MyW(j).Fc, U.rfc)
                MyW(j).Top = System.Math.Round(MyW(j).Top, U.rL)
                MyW(j).X = System.Math.Round(MyW(j).X, U.rL)
                MyW(j).L = System.Math.Round(MyW(j).L, U.rL)
                MyW(j).Lb = System.Math.Round(MyW(j).Lb, U.rL)
                MyW(j).DELTA = System.Math.Round(MyW(j).DELTA, 3)
                MyW(j).S = System.Math.Round(MyW(j).S, U.rL)
                MyW(j).Sact = System.Math.Round(MyW(j).Sact, U.rL)
                MyW(j).Spass = System.Math.Round(MyW(j).Spass, U.rL)
                MyW(j).W = System.Math.Round(MyW(j).W, U.rL)

                MyW(j).FyRebar = System.Math.Round(MyW(j).FyRebar, U.rfc)
                MyW(j).FySteel = System.Math.Round(MyW(j).FySteel, U.rfc)
                MyW(j).Esteel = System.Math.Round(MyW(j).Esteel, U.rE)
                MyW(j).Econc = System.Math.Round(MyW(j).Econc, U.rE)
                MyW(j).gSteel = System.Math.Round(MyW(j).gSteel, 4)
                MyW(j).gConc = System.Math.Round(MyW(j).gConc, 4)
                MyW(j).ChannelOffset = System.Math.Round(MyW(j).ChannelOffset, U.rDx)
            End If

            ' Slabs are always converted unrounded, regardless of DoRound. Each slab has its own
            ' Try, so one failing slab does not stop the rest.
            For k As Integer = 0 To MyW(j).Diaphragm.GetUpperBound(0)
                Try
                    ModifyUnits_Slab(MyW(j).Diaphragm(k), U, False)
                Catch ex As Exception
                End Try

                ' Lslabsection is expected to hold one entry per diaphragm. If it is shorter or
                ' Nothing, the index throws and the Catch repairs it.
                Try
                    MyW(j).Lslabsection(k) *= U.L
                    If DoRound Then
                        MyW(j).Lslabsection(k) = System.Math.Round(MyW(j).Lslabsection(k), U.rL)
                    End If
                Catch ex As Exception
                    ' Grows the array to match the diaphragm count, keeping converted values. The
                    ' missing entry gets 1, which is not unit-scaled. With 3 diaphragms and 2
                    ' lengths, entries 0 and 1 are converted, and entry 2 throws and becomes 1.
                    ReDim Preserve MyW(j).Lslabsection(MyW(j).Diaphragm.GetUpperBound(0))
                    MyW(j).Lslabsection(k) = 1
                End Try

            Next

            ' Beam and sheet pile are also converted without rounding.
            ModifyUnits_SteelBeam(MyW(j).Beam, U, False)
            ModifyUnits_SheetPile(MyW(j).Sheet, U, False)
            Try
                ' EL is indexed 0 to Nd. If it is shorter, entries before the failing index stay
                ' scaled and the rest are skipped.
                For k As Integer = 0 To MyW(j).Nd
                    MyW(j).EL(k) *= U.L
                Next
                If DoRound Then
                    For k As Integer = 0 To MyW(j).Nd
                        MyW(j).EL(k) = System.Math.Round(MyW(j).EL(k), U.rL)
                    Next
                End If
            Catch ex As Exception
                ''OLD BACKUP FILE - NO EL exists
            End Try


            ' EI is a node-by-stage grid scaled by the product U.E * U.I. With U.E = 10 and U.I =
            ' 100, each entry grows 1000 times and is then kept to 5 decimals.
            Try
                For k As Integer = 0 To MyW(j).Nd
                    For s = 0 To DS.Stages.GetUpperBound(0)
                        MyW(j).EI(k, s) *= U.E * U.I
                    Next
                Next
                If DoRound Then
                    For k As Integer = 0 To MyW(j).Nd
                        For s = 0 To DS.Stages.GetUpperBound(0)
                            MyW(j).EI(k, s) = System.Math.Round(MyW(j).EI(k, s), 5)
                        Next
                    Next
                End If
            Catch ex As Exception
            End Try

            Try
                For k As Integer = 0 To MyW(j).UserBeams.GetUpperBound(0)
                    MyW(j).UserBeams(k).Zbot *= U.L
                    MyW(j).UserBeams(k).Ztop *= U.L
                    MyW(j).UserBeams(k).E *= U.E
                    MyW(j).UserBeams(k).I *= U.I
                    If DoRound Then

                        MyW(j).UserBeams(k).Zbot = System.Math.Round(MyW(j).UserBeams(k).Zbot, U.rL)
                        MyW(j).UserBeams(k).Ztop = System.Math.Round(MyW(j).UserBeams(k).Ztop, U.rL)
                        MyW(j).UserBeams(k).E = System.Math.Round(MyW(j).UserBeams(k).E, U.rE)
                        MyW(j).UserBeams(k).I = System.Math.Round(MyW(j).UserBeams(k).I, U.rI)
                    End If


                Next
            Catch ex As Exception
                ' Reached when UserBeams is Nothing or a conversion throws. ReDim Preserve to one
                ' element also drops any further beams. The single entry spans the wall from Top
                ' down to Top - L, using already converted values: Top = 0 and L = 12 give Zbot 0
                ' and Ztop -12.
                ReDim Preserve MyW(j).UserBeams(0)
                MyW(j).UserBeams(0).Zbot = MyW(j).Top
                MyW(j).UserBeams(0).Ztop = MyW(j).Top - MyW(j).L
                MyW(j).UserBeams(0).UserMatIndex = 0
                MyW(j).UserBeams(0).I = 0   'Only to fill in dummy into here!
            End Try




        Next
    End Sub
    ''' <summary>
    ''' Single-wall counterpart of ModifyUnits_Wall. It also scales PileOffset. It converts
    ''' Lslabsection over its own length instead of the diaphragm count, with no filling. It leaves
    ''' UserBeams untouched.
    ''' </summary>
    Sub ModifyUnits_OneWall(ByRef MyW As ModMain.Wall, ByVal U As ModMain.UnitConversion, ByVal DoRound As Boolean, ByRef DS As MOD_DesignSections.DesignSection)
        Dim s As Integer

        MyW.Top *= U.L
        MyW.X *= U.L
        MyW.L *= U.L
        MyW.Lb *= U.L
        MyW.S *= U.L
        MyW.Sact *= U.L
        MyW.Spass *= U.L
        MyW.W *= U.L
        MyW.Fc *= U.fc
        MyW.FyRebar *= U.fc
        MyW.FySteel *= U.fc
        MyW.Esteel *= U.E
        MyW.Econc *= U.E
        MyW.DELTA *= U.L
        MyW.PileOffset *= U.L
        MyW.ChannelOffset *= U.Dx

        MyW.gConc *= U.S / U.L
        MyW.gSteel *= U.S / U.L

        ' A Nothing Lslabsection is skipped silently, and the wall's other fields still convert.
        Try
            For k As Integer = 0 To MyW.Lslabsection.GetUpperBound(0)
                MyW.Lslabsection(k) *= U.L
                If DoRound Then
                    MyW.Lslabsection(k) = System.Math.Round(MyW.Lslabsection(k), U.rL)
                End If
            Next
        Catch ex As Exception

        End Try

        ' Lslabsection is rounded inside its loop above, before these scalar fields are rounded.
        If DoRound Then
            MyW.Fc = System.Math.Round(MyW.Fc, U.rfc)
            MyW.Top = System.Math.Round(MyW.Top, U.rL)
            MyW.X = System.Math.Round(MyW.X, U.rL)
            MyW.L = System.Math.Round(MyW.L, U.rL)
            MyW.Lb = System.Math.Round(MyW.Lb, U.rL)
            MyW.S = System.Math.Round(MyW.S, U.rL)
            MyW.Sact = System.Math.Round(MyW.Sact, U.rL)
            MyW.Spass = System.Math.Round(MyW.Spass, U.rL)
            MyW.W = System.Math.Round(MyW.W, U.rL)

            MyW.FyRebar = System.Math.Round(MyW.FyRebar, U.rfc)
            MyW.FySteel = System.Math.Round(MyW.FySteel, U.rfc)
            MyW.Esteel = System.Math.Round(MyW.Esteel, U.rE)
            MyW.Econc = System.Math.Round(MyW.Econc, U.rE)
            MyW.DELTA = System.Math.Round(MyW.DELTA, 3)
            MyW.gSteel = System.Math.Round(MyW.gSteel, 4)
            MyW.gConc = System.Math.Round(MyW.gConc, 4)
            MyW.PileOffset = System.Math.Round(MyW.PileOffset, U.rL)
            MyW.ChannelOffset = System.Math.Round(MyW.ChannelOffset, U.rDx)
        End If
        ' One Try covers all diaphragms, so a failing slab leaves the remaining ones unconverted,
        ' unlike the per-slab Try in ModifyUnits_Wall.
        Try
            For k As Integer = 0 To MyW.Diaphragm.GetUpperBound(0)
                ModifyUnits_Slab(MyW.Diaphragm(k), U, False)
            Next
        Catch ex As Exception

        End Try
        ModifyUnits_SteelBeam(MyW.Beam, U, False)

        ModifyUnits_SheetPile(MyW.Sheet, U, False)
        Try
            For k As Integer = 0 To MyW.Nd
                MyW.EL(k) *= U.L
            Next
            If DoRound Then
                For k As Integer = 0 To MyW.Nd
                    MyW.EL(k) = System.Math.Round(MyW.EL(k), U.rL)
                Next
            End If
        Catch ex As Exception
        End Try
        ' Same node-by-stage EI scaling as in ModifyUnits_Wall. An exception stops the remaining
        ' entries silently.
        Try
            For k As Integer = 0 To MyW.Nd
                For s = 0 To DS.Stages.GetUpperBound(0)
                    MyW.EI(k, s) *= U.E * U.I
                Next
            Next
            If DoRound Then
                For k As Integer = 0 To MyW.Nd
                    For s = 0 To DS.Stages.GetUpperBound(0)
                        MyW.EI(k, s) = System.Math.Round(MyW.EI(k, s), 5)
                    Next
                Next
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Array form for slab sections. It touches only index 0 of Cbot, Ctop, AsBot, AsTop, RTop and
    ''' RBot, and leaves Ixx, Iyy, Sh, Sv and Rv unchanged, unlike ModifyUnits_Slab.
    ''' </summary>
    Sub ModifyUnits_Slabs(ByRef S() As MOD_Slabs.Slab, ByVal U As ModMain.UnitConversion, ByVal DoRound As Boolean)

        For i As Integer = 0 To S.GetUpperBound(0)
            S(i).Bf *= U.D
            S(i).Bw *= U.D
            S(i).Cbot(0) *= U.D
            S(i).Ctop(0) *= U.D
            S(i).D *= U.D
            S(i).Tf *= U.D
            S(i).Tw *= U.D
            S(i).A *= U.A
            S(i).AsBot(0) *= U.A
            S(i).AsTop(0) *= U.A
            S(i).E *= U.E
            S(i).Fc *= U.fc
            S(i).Fy *= U.fc
            S(i).W *= U.W
            S(i).RTop(0).Ast *= U.A
            S(i).RTop(0).D *= U.D
            S(i).RBot(0).Ast *= U.A
            S(i).RBot(0).D *= U.D
            S(i).Fall *= U.F
            S(i).Fmax *= U.F
            S(i).Mmax *= U.M
            ' Reinforcement areas AsBot, AsTop and the bar Ast values use a fixed 3 decimals here.
            ' The other fields use U's per-quantity decimals.
            If DoRound Then
                S(i).Bf = System.Math.Round(S(i).Bf, U.rD)
                S(i).Bw = System.Math.Round(S(i).Bw, U.rD)
                S(i).Cbot(0) = System.Math.Round(S(i).Cbot(0), U.rD)
                S(i).Ctop(0) = System.Math.Round(S(i).Ctop(0), U.rD)
                S(i).D = System.Math.Round(S(i).D, U.rD)
                S(i).Tf = System.Math.Round(S(i).Tf, U.rD)
                S(i).Tw = System.Math.Round(S(i).Tw, U.rD)
                S(i).A = System.Math.Round(S(i).A, U.rA)
                S(i).AsBot(0) = System.Math.Round(S(i).AsBot(0), 3)
                S(i).AsTop(0) = System.Math.Round(S(i).AsTop(0), 3)
                S(i).E = System.Math.Round(S(i).E, U.rE)
                S(i).Fc = System.Math.Round(S(i).Fc, U.rfc)
                S(i).Fy = System.Math.Round(S(i).Fy, U.rfc)
                S(i).W = System.Math.Round(S(i).W, U.rW)
                S(i).RTop(0).Ast = System.Math.Round(S(i).RTop(0).Ast, 3)
                S(i).RTop(0).D = System.Math.Round(S(i).RTop(0).D, U.rD)
                S(i).RBot(0).Ast = System.Math.Round(S(i).RBot(0).Ast, 3)
                S(i).RBot(0).D = System.Math.Round(S(i).RBot(0).D, U.rD)
                S(i).Fall = System.Math.Round(S(i).Fall, U.rF)
                S(i).Fmax = System.Math.Round(S(i).Fmax, U.rF)
                S(i).Mmax = System.Math.Round(S(i).Mmax, U.rM)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Converts one slab section, including every reinforcement layer. The layer loops take their
    ''' bounds from NRtop and NRbot. Ctop, AsTop and RTop must therefore have at least as many
    ''' entries as NRtop, and the bottom arrays as many as NRbot, or the call throws.
    ''' </summary>
    Sub ModifyUnits_Slab(ByRef S As MOD_Slabs.Slab, ByVal U As modMain.UnitConversion, ByVal DoRound As Boolean)

        S.Bf *= U.D
        S.Bw *= U.D
        For i As Integer = 0 To S.NRtop.GetUpperBound(0)
            S.Ctop(i) *= U.D
            S.AsTop(i) *= U.A
            S.RTop(i).Ast *= U.A
            S.RTop(i).D *= U.D
        Next
        For i As Integer = 0 To S.NRbot.GetUpperBound(0)
            S.Cbot(i) *= U.D
            S.AsBot(i) *= U.A
            S.RBot(i).Ast *= U.A
            S.RBot(i).D *= U.D
        Next
        S.D *= U.D
        S.Tf *= U.D
        S.Tw *= U.D
        S.A *= U.A
        S.E *= U.E
        S.Fc *= U.fc
        S.Fy *= U.fc
        S.W *= U.W
        ' Second moments of area scale with length to the fourth power. With U.D = 2.54 the factor
        ' is about 41.62, so an Ixx of 1 becomes about 41.62.
        S.Ixx *= U.D ^ 4
        S.Iyy *= U.D ^ 4
        ' Sh and Sv are scaled by the section length factor U.D but rounded below with U.rDx.
        S.Sh *= U.D
        S.Sv *= U.D
        S.Rv.Ast *= U.A
        S.Rv.D *= U.D
        S.Fall *= U.F
        S.Fmax *= U.F
        S.Mmax *= U.M
        ' Unlike ModifyUnits_Slabs, bar areas here round with U.rA and bar diameters with U.rDx.
        If DoRound Then
            S.Bf = System.Math.Round(S.Bf, U.rD)
            S.Bw = System.Math.Round(S.Bw, U.rD)
            S.D = System.Math.Round(S.D, U.rD)
            S.Tf = System.Math.Round(S.Tf, U.rD)
            S.Tw = System.Math.Round(S.Tw, U.rD)
            S.A = System.Math.Round(S.A, U.rA)
            S.E = System.Math.Round(S.E, U.rE)
            S.Fc = System.Math.Round(S.Fc, U.rfc)
            S.Fy = System.Math.Round(S.Fy, U.rfc)
            S.W = System.Math.Round(S.W, U.rW)
            S.Rv.Ast = System.Math.Round(S.Rv.Ast, U.rA)
            S.Rv.D = System.Math.Round(S.Rv.D, U.rDx)
            S.Fall = System.Math.Round(S.Fall, U.rF)
            S.Fmax = System.Math.Round(S.Fmax, U.rF)
            S.Mmax = System.Math.Round(S.Mmax, U.rM)
            S.Ixx = System.Math.Round(S.Ixx, U.rI)
            S.Iyy = System.Math.Round(S.Iyy, U.rI)
            S.Sh = System.Math.Round(S.Sh, U.rDx)
            S.Sv = System.Math.Round(S.Sv, U.rDx)

            ' Rounds every bottom layer over the same NRbot bound used for scaling, so scaled and
            ' rounded entries match.
            For i As Integer = 0 To S.NRbot.GetUpperBound(0)
                S.Cbot(i) = System.Math.Round(S.Cbot(i), U.rD)
                S.RBot(i).Ast = System.Math.Round(S.RBot(i).Ast, U.rA)
                S.RBot(i).D = System.Math.Round(S.RBot(i).D, U.rDx)
                S.AsBot(i) = System.Math.Round(S.AsBot(i), U.rA)
            Next

            ' Top layers are rounded over the NRtop bound in the same way.
            For i As Integer = 0 To S.NRtop.GetUpperBound(0)
                S.Ctop(i) = System.Math.Round(S.Ctop(i), U.rD)
                S.RTop(i).Ast = System.Math.Round(S.RTop(i).Ast, U.rA)
                S.RTop(i).D = System.Math.Round(S.RTop(i).D, U.rDx)
                S.AsTop(i) = System.Math.Round(S.AsTop(i), U.rA)
            Next

        End If
    End Sub



End Module
