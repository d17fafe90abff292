' Builds a design section's wall summary as a two-dimensional string grid. Each row is one
' reported quantity, column 0 holds the row label, column 1 the unit, and each later column one
' wall. The routine first scans the stages of wall 0 through ST and DS.Stages. When the right wall
' is enabled and a second wall exists, it also scans wall 1 through DS.StagesR, gathering minimum
' safety factors, the lowest toe elevation, the largest excavation height and, for tieback walls,
' the stage with the highest demand-to-capacity ratio. It then resizes TableS, fills every cell
' with a dash, writes labels and units chosen by wall type and unit system, and writes each wall's
' values from MyW, MyWreq and those scan results. The scan arrays are filled only for wall indices
' 0 and 1, so any further wall shows their defaults.
Option Strict Off
Option Explicit On

Imports NORNETO.ModMain

Partial Module Reports
    ''' <summary>
    ''' TableS is re-dimensioned inside, so any contents passed in are discarded. ST must have at
    ''' least as many entries as DS.Stages, because ST(J) is read with J running over DS.Stages.
    ''' DS.MyWall, DS.RT_Wal, DS.ReqWall_IsDetermined and MyWreq are all indexed by wall number.
    ''' </summary>
    Public Sub Print_GenSummaryTableGR_new(ByRef TableS(,) As String, ByRef ST() As Stage, ByRef MyW() As Wall, ByRef MyWreq() As Wall, ByVal MyXo As Integer, ByVal MyYo As Integer, ByRef DS As MOD_DesignSections.DesignSection)
        ' Per-wall scan results. The FS arrays hold minimums over stages, and the Have flags
        ' record whether any stage used that check, since a zero default cannot be told apart from
        ' a real factor.
        Dim FSrot(), FSemb(), FSpas() As Double
        Dim HaveFSrot(), HaveFSem(), HaveFSpas() As Boolean
        Dim RC(), RT(), Icalc() As String
        Dim Bearing(), Btoe() As Double
        ' Stage indices of the worst heel and toe ratios for tieback walls: moment over capacity
        ' in the Critcap arrays, shear over capacity in the maxCap arrays. ReDim leaves them at 0,
        ' so stage 0 is reported if no ratio beats zero. A value of -1 marks a failed lookup.
        Dim WH_Critcap(), WH_maxCap(), WT_Critcap(), WT_maxCap() As Integer
        Dim MabsHMax(), VabsHMax() As Double
        Dim MabsTMax(), VabsTMax() As Double
        Dim MmaxH() As Double

        Dim I, II, J, III As Integer
        Dim ND As Integer
        Dim Tempstr As String
        Dim Cap As Integer
        ' III first gives the wall upper bound for sizing, then is reused below as the stage upper
        ' bound.
        III = MyW.GetUpperBound(0)

        ReDim Preserve FSrot(III)
        ReDim Preserve FSemb(III)
        ReDim Preserve HaveFSrot(III)
        ReDim Preserve HaveFSem(III)
        ReDim Preserve RC(III)
        ReDim Preserve RT(III)
        ReDim Preserve Btoe(III)
        ReDim Preserve Icalc(III)
        ReDim Preserve HaveFSpas(III)
        ReDim Preserve FSpas(III)
        ReDim Preserve Bearing(III)
        ReDim Preserve MmaxH(III)
        ReDim Preserve MabsHMax(III)
        ReDim Preserve VabsHMax(III)
        ReDim Preserve MabsTMax(III)
        ReDim Preserve VabsTMax(III)
        ReDim WH_Critcap(III)
        ReDim WH_maxCap(III)
        ReDim WT_Critcap(III)
        ReDim WT_maxCap(III)


        ' Wall 0 comes first; pmax, pmaxH, pmaxT, pmaxP and PmaxN are still at their default of
        ' zero for this scan.
        I = 0
        RC(I) = "No Calc"
        RT(I) = "No Calc"
        HaveFSrot(I) = False
        HaveFSpas(I) = False
        III = DS.Stages.GetUpperBound(0)

        ' Bearing starts at 1000 so the first Math.Min takes the first stage's FS_Bearing; with an
        ' empty stage list 1000 itself would be printed.
        If DS.MyWall(I).WallType = enumWT.TieBack Then Bearing(I) = 1000
        Dim pmax, pmaxH, pmaxT, pmaxP, PmaxN As Double
        For J = 0 To III
            If DS.MyWall(I).WallType = enumWT.TieBack Then
                Bearing(I) = Math.Min(Bearing(I), DS.Stages(J).FS_Bearing)


                ' The absolute maxima of heel moment and shear are kept per wall across all
                ' stages.
                If DS.RT_Wal(I).UseHeel Then
                    MabsHMax(I) = Math.Max(MabsHMax(I), Math.Abs(DS.RT_Wal(I).Mheel(J)))
                    VabsHMax(I) = Math.Max(VabsHMax(I), Math.Abs(DS.RT_Wal(I).Vheel(J)))
                    ' Each stage's |Mheel/McapHeel| is compared with the best so far. For stage
                    ' ratios 0.4, 0.9 and 0.7, WH_Critcap ends at 1 and pmaxH at 0.9. Any
                    ' exception sets the index to -1, and the >= 0 guard then skips this ratio for
                    ' every later stage.
                    Try
                        If WH_Critcap(I) >= 0 Then
                            pmax = Math.Abs(DS.RT_Wal(I).Mheel(J) / DS.RT_Wal(I).McapHeel(J))
                            If pmax > pmaxH Then
                                WH_Critcap(I) = J
                                pmaxH = pmax
                            End If
                        End If
                    Catch ex As Exception
                        WH_Critcap(I) = -1
                    End Try
                    ' Same search for |Vheel/VcapHeel|, using pmaxT as the running maximum.
                    Try
                        If WH_maxCap(I) >= 0 Then
                            pmax = Math.Abs(DS.RT_Wal(I).Vheel(J) / DS.RT_Wal(I).VcapHeel(J))
                            If pmax > pmaxT Then
                                WH_maxCap(I) = J
                                pmaxT = pmax
                            End If
                        End If
                    Catch ex As Exception
                        WH_maxCap(I) = -1
                    End Try
                End If


                ' Toe moment and shear follow the heel pattern, with pmaxP and PmaxN as their
                ' running maxima.
                If DS.RT_Wal(I).UseToe Then
                    MabsTMax(I) = Math.Max(MabsTMax(I), Math.Abs(DS.RT_Wal(I).Mtoe(J)))
                    VabsTMax(I) = Math.Max(VabsTMax(I), Math.Abs(DS.RT_Wal(I).Vtoe(J)))
                    Try 'M-Toe / M-Cap
                        If WT_Critcap(I) >= 0 Then
                            pmax = Math.Abs(DS.RT_Wal(I).Mtoe(J) / DS.RT_Wal(I).MCapToe(J))
                            If pmax > pmaxP Then
                                WT_Critcap(I) = J
                                pmaxP = pmax
                            End If
                        End If
                    Catch ex As Exception
                        WT_Critcap(I) = -1
                    End Try

                    Try 'V-Toe / V-Cap
                        If WT_maxCap(I) >= 0 Then
                            pmax = Math.Abs(DS.RT_Wal(I).Vtoe(J) / DS.RT_Wal(I).VcapToe(J))
                            If pmax > PmaxN Then
                                WT_maxCap(I) = J
                                PmaxN = pmax
                            End If
                        End If
                    Catch ex As Exception
                        WT_maxCap(I) = -1
                    End Try
                End If


            End If
            '' conventional or passive
            If ST(J).Use_FS_PAS Then 'check if we are using fs-pas
                ' The first stage that uses the passive check sets FSpas outright; later stages
                ' keep the minimum. Btoe is the lower of the left surface's last Y and the right
                ' surface's first Y, minus ReqToe. For example, 10 and 8 with ReqToe 12 give 8 -
                ' 12 = -4.
                If HaveFSpas(I) = False Then
                    ND = DS.Stages(J).SurfaceL.GetUpperBound(0)
                    FSpas(I) = ST(J).ToeFSpas
                    HaveFSpas(I) = True
                    Btoe(I) = Math.Min(DS.Stages(J).SurfaceL(ND).Y, DS.Stages(J).SurfaceR(0).Y) - ST(J).ReqToe
                Else
                    ND = DS.Stages(J).SurfaceL.GetUpperBound(0)
                    FSpas(I) = Math.Min(ST(J).ToeFSpas, FSpas(I))
                    Btoe(I) = Math.Min(Btoe(I), Math.Min(DS.Stages(J).SurfaceL(ND).Y, DS.Stages(J).SurfaceR(0).Y) - ST(J).ReqToe)
                End If
            End If
            '' conventional
            If ST(J).Use_FS_ROT Then
                ' Rotation FS uses the same first-then-minimum scheme. Each first-use branch
                ' assigns Btoe directly, while the other branches take the minimum with the value
                ' already held.
                If HaveFSrot(I) = False Then
                    ND = DS.Stages(J).SurfaceL.GetUpperBound(0)
                    FSrot(I) = ST(J).ToeFSrot
                    HaveFSrot(I) = True
                    Btoe(I) = Math.Min(DS.Stages(J).SurfaceL(ND).Y, DS.Stages(J).SurfaceR(0).Y) - ST(J).ReqToe
                Else
                    ND = DS.Stages(J).SurfaceL.GetUpperBound(0)
                    FSrot(I) = Math.Min(ST(J).ToeFSrot, FSrot(I))
                    Btoe(I) = Math.Min(Btoe(I), Math.Min(DS.Stages(J).SurfaceL(ND).Y, DS.Stages(J).SurfaceR(0).Y) - ST(J).ReqToe)
                End If
            End If
            '' conventional
            If ST(J).Use_FS_Embed Then
                ' Embedment FS follows the same scheme, and it also feeds the shared Btoe.
                If HaveFSem(I) = False Then
                    ND = DS.Stages(J).SurfaceL.GetUpperBound(0)
                    FSemb(I) = ST(J).ToeFSembed
                    HaveFSem(I) = True
                    Btoe(I) = Math.Min(DS.Stages(J).SurfaceL(ND).Y, DS.Stages(J).SurfaceR(0).Y) - ST(J).ReqToe
                Else
                    ND = DS.Stages(J).SurfaceL.GetUpperBound(0)
                    FSemb(I) = Math.Min(ST(J).ToeFSembed, FSemb(I))
                    Btoe(I) = Math.Min(Btoe(I), Math.Min(DS.Stages(J).SurfaceL(ND).Y, DS.Stages(J).SurfaceR(0).Y) - ST(J).ReqToe)
                End If
            End If

        Next

        ' H-Exc. value: the largest absolute difference between the left surface's last Y and the
        ' right surface's first Y over all stages. For example, 10 and 8 give 2.
        For J = 0 To III
            ND = DS.Stages(J).SurfaceL.GetUpperBound(0)
            MmaxH(I) = Math.Max(Math.Abs(DS.Stages(J).SurfaceL(ND).Y - DS.Stages(J).SurfaceR(0).Y), MmaxH(I))
        Next
        '
        If DS.UseRightWall And MyW.GetUpperBound(0) > 0 Then
            I = 1
            RC(I) = "No Calc"
            RT(I) = "No Calc"
            HaveFSrot(I) = False
            HaveFSpas(I) = False
            If DS.MyWall(I).WallType = enumWT.TieBack Then Bearing(I) = 1000
            III = DS.Stages.GetUpperBound(0)

            ' The running maxima are reset because wall 0 left them at its own peaks. Without the
            ' reset, wall 1's indices would stay at 0 unless its ratios beat wall 0's.
            pmaxT = 0
            pmaxH = 0
            PmaxN = 0
            pmaxP = 0

            For J = 0 To III
                If DS.MyWall(I).WallType = enumWT.TieBack Then
                    ' Bearing for the second wall is taken from StagesR, not Stages.
                    Bearing(I) = Math.Min(Bearing(I), DS.StagesR(J).FS_Bearing)


                    If DS.RT_Wal(I).UseHeel Then
                        MabsHMax(I) = Math.Max(MabsHMax(I), Math.Abs(DS.RT_Wal(I).Mheel(J)))
                        VabsHMax(I) = Math.Max(VabsHMax(I), Math.Abs(DS.RT_Wal(I).Vheel(J)))

                        Try
                            If WH_Critcap(I) >= 0 Then
                                pmax = Math.Abs(DS.RT_Wal(I).Mheel(J) / DS.RT_Wal(I).McapHeel(J))
                                If pmax > pmaxH Then
                                    WH_Critcap(I) = J
                                    pmaxH = pmax
                                End If
                            End If
                        Catch ex As Exception
                            WH_Critcap(I) = -1
                        End Try
                        Try
                            If WH_maxCap(I) >= 0 Then
                                pmax = Math.Abs(DS.RT_Wal(I).Vheel(J) / DS.RT_Wal(I).VcapHeel(J))
                                If pmax > pmaxT Then
                                    WH_maxCap(I) = J
                                    pmaxT = pmax
                                End If
                            End If
                        Catch ex As Exception
                            WH_maxCap(I) = -1
                        End Try
                    End If

                    If DS.RT_Wal(I).UseToe Then
                        MabsTMax(I) = Math.Max(MabsTMax(I), Math.Abs(DS.RT_Wal(I).Mtoe(J)))
                        VabsTMax(I) = Math.Max(VabsTMax(I), Math.Abs(DS.RT_Wal(I).Vtoe(J)))

                        Try 'M-Toe / M-Cap
                            If WT_Critcap(I) >= 0 Then
                                pmax = Math.Abs(DS.RT_Wal(I).Mtoe(J) / DS.RT_Wal(I).MCapToe(J))
                                If pmax > pmaxP Then
                                    WT_Critcap(I) = J
                                    pmaxP = pmax
                                End If
                            End If
                        Catch ex As Exception
                            WT_Critcap(I) = -1
                        End Try

                        Try 'V-Toe / V-Cap
                            If WT_maxCap(I) >= 0 Then
                                pmax = Math.Abs(DS.RT_Wal(I).Vtoe(J) / DS.RT_Wal(I).VcapToe(J))
                                If pmax > PmaxN Then
                                    WT_maxCap(I) = J
                                    PmaxN = pmax
                                End If
                            End If
                        Catch ex As Exception
                            WT_maxCap(I) = -1
                        End Try
                    End If


                End If

                ' Unlike wall 0, the use flags and FS values for wall 1 come from DS.StagesR
                ' rather than ST.
                If DS.StagesR(J).Use_FS_PAS Then 'check if we are using fs-pas
                    If HaveFSpas(I) = False Then
                        ND = DS.StagesR(J).SurfaceL.GetUpperBound(0)
                        FSpas(I) = DS.StagesR(J).ToeFSpas
                        HaveFSpas(I) = True
                        Btoe(I) = Math.Min(DS.StagesR(J).SurfaceL(ND).Y, DS.StagesR(J).SurfaceR(0).Y) - DS.StagesR(J).ReqToe
                    Else
                        ND = DS.StagesR(J).SurfaceL.GetUpperBound(0)
                        FSpas(I) = Math.Min(DS.StagesR(J).ToeFSpas, FSpas(I))
                        Btoe(I) = Math.Min(Btoe(I), Math.Min(DS.StagesR(J).SurfaceL(ND).Y, DS.StagesR(J).SurfaceR(0).Y) - DS.StagesR(J).ReqToe)
                    End If
                End If

                If DS.StagesR(J).Use_FS_ROT Then
                    If HaveFSrot(I) = False Then
                        ND = DS.StagesR(J).SurfaceL.GetUpperBound(0)
                        FSrot(I) = DS.StagesR(J).ToeFSrot
                        HaveFSrot(I) = True
                        Btoe(I) = Math.Min(DS.StagesR(J).SurfaceL(ND).Y, DS.StagesR(J).SurfaceR(0).Y) - DS.StagesR(J).ReqToe
                    Else
                        ND = DS.StagesR(J).SurfaceL.GetUpperBound(0)
                        FSrot(I) = Math.Min(DS.StagesR(J).ToeFSrot, FSrot(I))
                        Btoe(I) = Math.Min(Btoe(I), Math.Min(DS.StagesR(J).SurfaceL(ND).Y, DS.StagesR(J).SurfaceR(0).Y) - DS.StagesR(J).ReqToe)
                    End If
                End If

                If DS.StagesR(J).Use_FS_Embed Then
                    If HaveFSem(I) = False Then
                        ND = DS.StagesR(J).SurfaceL.GetUpperBound(0)
                        FSemb(I) = DS.StagesR(J).ToeFSembed
                        HaveFSem(I) = True
                        Btoe(I) = Math.Min(DS.StagesR(J).SurfaceL(ND).Y, DS.StagesR(J).SurfaceR(0).Y) - DS.StagesR(J).ReqToe
                    Else
                        ND = DS.StagesR(J).SurfaceL.GetUpperBound(0)
                        FSemb(I) = Math.Min(DS.StagesR(J).ToeFSembed, FSemb(I))
                        Btoe(I) = Math.Min(Btoe(I), Math.Min(DS.StagesR(J).SurfaceL(ND).Y, DS.StagesR(J).SurfaceR(0).Y) - DS.StagesR(J).ReqToe)
                    End If
                End If
            Next
            ' Excavation height for wall 1 uses the StagesR surfaces with the same difference
            ' rule.
            For J = 0 To III
                ND = DS.StagesR(J).SurfaceL.GetUpperBound(0)
                MmaxH(I) = Math.Max(Math.Abs(DS.StagesR(J).SurfaceL(ND).Y - DS.StagesR(J).SurfaceR(0).Y), MmaxH(I))
            Next

        End If

        Dim foundts As Boolean
        ' Cap becomes the highest row index after the increment below: 10 when no wall is a
        ' tieback, or 12 when any wall is, so rows 11 and 12 can hold toe ratios.
        Cap = 9
        For J = 0 To (MyW.GetUpperBound(0))
            If MyW(J).WallType = enumWT.TieBack Then
                Cap = 11
                Exit For
            End If
        Next

        Cap = Cap + 1
        ' Columns are label, unit, then one per wall; a single wall gives column upper bound 2.
        ReDim TableS(Cap, 2 + MyW.GetUpperBound(0))
        foundts = False
        If MyW.GetUpperBound(0) > 0 Then
            ' When the first two walls differ in type, the column upper bound becomes 2 + 2 ×
            ' (walls - 1), for example 4 for two walls. foundts records this wider layout for the
            ' second-wall block below.
            If Not MyW(0).WallType = MyW(1).WallType Then ReDim TableS(Cap, 2 + MyW.GetUpperBound(0) * 2) : foundts = True
        End If
        ' Every cell starts as " - ", so any cell no branch writes prints as a dash.
        For II = 0 To TableS.GetUpperBound(0)
            For J = 0 To TableS.GetUpperBound(1)
                TableS(II, J) = " - "
            Next
        Next
        TableS(0, 0) = "Top Wall"
        TableS(1, 0) = "Wall"
        TableS(1, 1) = "Section"
        TableS(2, 0) = "L-Wall"
        TableS(3, 0) = "H-Exc. "
        TableS(4, 0) = "Max+M/Cap"
        TableS(5, 0) = "Max-M/Cap"
        TableS(6, 0) = "FS Toe"
        TableS(7, 0) = "FS Toe"
        TableS(8, 0) = "FS Toe"
        ' With a tieback first wall, row 8 is labelled plain "FS"; its unit cell is set to
        ' "Bearing" further down.
        If DS.MyWall(0).WallType = enumWT.TieBack Then TableS(8, 0) = "FS"

        TableS(9, 0) = "FS 1 Toe EL."
        If MyW(0).WallType = enumWT.TieBack Then I = 0
        ' For the concrete types, the row 10 label depends on the reinforcement and plain-concrete
        ' flags.
        Select Case MyW(I).WallType
            Case enumWT.DrilledShaft
                If Not MyW(I).UseReinforcement Then TableS(10, 0) = "Min.Req.Sxx"
                If MyW(I).UseReinforcement Then
                    If Not MyW(I).UsePlainConcrete Then
                        TableS(10, 0) = "Req.Reinf./OD"
                    Else
                        TableS(10, 0) = "Min.Req.Fc"
                    End If
                End If
            Case enumWT.SoldierPile
                TableS(10, 0) = "Min. Req. Sxx"
            Case enumWT.BoredPile
                If Not MyW(I).UseReinforcement Then TableS(10, 0) = "Min. Req. Sxx"
                If MyW(I).UseReinforcement Then
                    If Not MyW(I).UsePlainConcrete Then
                        TableS(10, 0) = "Req. Reinf./OD"
                    Else
                        TableS(10, 0) = "Min. Req. Fc"
                    End If
                End If
            Case enumWT.BoredWall
                If Not MyW(I).UseReinforcement Then TableS(10, 0) = "Min. Req. Sxx"
                If MyW(I).UseReinforcement Then
                    If Not MyW(I).UsePlainConcrete Then
                        TableS(10, 0) = "Req. Reinf./OD"
                    Else
                        TableS(10, 0) = "Min. Req. Fc"
                    End If
                End If
            Case enumWT.Diaphragm

                TableS(10, 0) = "Min. Reinforcement"
            Case enumWT.SheetPile
                TableS(10, 0) = "Min. Req. Sxx"
            ' Tieback layout repurposes rows 9 to 12 as heel and toe demand over capacity.
            Case enumWT.TieBack
                TableS(9, 0) = "M-Heel/Cap"
                TableS(10, 0) = "V-Heel/Cap"
                TableS(11, 0) = "M-Toe/Cap"
                TableS(12, 0) = "V-Toe/Cap"

                ' UnitSystem 1 uses fixed unit strings. Values of 2 and above build units from the
                ' project's force and length names. Any other value leaves these unit cells as
                ' dashes.
                Select Case DS.ProjectInfo.UnitSystem
                    Case 1
                        TableS(10, 1) = "k/ft"
                        TableS(11, 1) = "k-ft/ft"
                        TableS(12, 1) = "k/ft"
                    Case Is >= 2
                        TableS(10, 1) = DS.ProjectInfo.UnitF + "/" + DS.ProjectInfo.UnitL
                        TableS(11, 1) = DS.ProjectInfo.UnitF + "-" + DS.ProjectInfo.UnitL + "/" + DS.ProjectInfo.UnitL
                        TableS(12, 1) = DS.ProjectInfo.UnitF + "/" + DS.ProjectInfo.UnitL
                End Select
        End Select
        ' Any type code above 7 relabels row 10 for slope stability.
        If MyW(I).WallType > 7 Then
            TableS(10, 0) = "Slope"
            TableS(10, 1) = "Stab. FS"
        End If
        ' Column 2 of row 10 receives wall 0's required-section result only when it has been
        ' determined. Tempstr first holds the unit text for column 1.
        I = 0
        If DS.ReqWall_IsDetermined(I) Then
            Select Case MyW(I).WallType
                Case enumWT.DrilledShaft
                    Tempstr = DS.ProjectInfo.UnitSxx

                Case enumWT.SoldierPile
                    Tempstr = DS.ProjectInfo.UnitSxx + "/" + DS.ProjectInfo.UnitL
                Case enumWT.BoredPile
                    Tempstr = DS.ProjectInfo.UnitSxx

                Case enumWT.BoredWall
                    Tempstr = DS.ProjectInfo.UnitSxx
                Case enumWT.Diaphragm

                    ' The diaphragm unit embeds MyWreq's Diaphragm(0).Bf rounded to 2 places
                    ' between the area and length unit names.
                    Tempstr = "/ " & Math.Round(MyWreq(I).Diaphragm(0).Bf, 2)
                    Tempstr = DS.ProjectInfo.UnitA + Tempstr + " " + DS.ProjectInfo.UnitD
                Case enumWT.SheetPile
                    Tempstr = DS.ProjectInfo.UnitSxx
                Case enumWT.TieBack

                    Tempstr = DS.ProjectInfo.UnitF + "/" + DS.ProjectInfo.UnitL
            End Select
            ' For reinforced concrete types the unit text is replaced: "No-Size/" plus the
            ' diameter unit, or the Fy unit in parentheses for plain concrete.
            If MyW(I).WallType = enumWT.DrilledShaft Or MyW(I).WallType = enumWT.BoredPile Or MyW(I).WallType = enumWT.BoredWall Then
                If MyW(I).UseReinforcement Then

                    If Not MyW(I).UsePlainConcrete Then
                        Tempstr = "No-Size/" + DS.ProjectInfo.UnitD
                    Else
                        Tempstr = "(" + DS.ProjectInfo.UnitFy + ")"
                    End If

                End If
            End If

            TableS(10, 1) = Tempstr


            ' Beam and sheet types report the required Sxx to 2 places. The diaphragm reports "L"
            ' and "R" each followed by a count times Ast; for example, NRtop 4 and Ast 0.79 give
            ' L3.16.
            Select Case MyW(I).WallType
                Case enumWT.DrilledShaft
                    Tempstr = Math.Round(MyWreq(I).Beam.Sxx, 2)
                Case enumWT.SoldierPile
                    Tempstr = Math.Round(MyWreq(I).Sheet.Sxx, 2)
                Case enumWT.BoredPile
                    Tempstr = Math.Round(MyWreq(I).Beam.Sxx, 2)
                Case enumWT.BoredWall
                    Tempstr = Math.Round(MyWreq(I).Beam.Sxx, 2)
                Case enumWT.Diaphragm
                    Tempstr = "L" & Math.Round(MyWreq(I).Diaphragm(0).NRtop(0) * MyWreq(I).Diaphragm(0).RTop(0).Ast, 2)
                    Tempstr += " R" & Math.Round(MyWreq(I).Diaphragm(0).NRbot(0) * MyWreq(I).Diaphragm(0).RBot(0).Ast, 2)
                Case enumWT.SheetPile
                    Tempstr = Math.Round(MyWreq(I).Beam.Sxx, 2)
                ' For a tieback, the cell shows heel shear over capacity at the critical stage, or
                ' stays "NC" when the heel is off or the stored index is -1.
                Case enumWT.TieBack
                    Tempstr = "NC"
                    If DS.RT_Wal(I).UseHeel AndAlso WH_maxCap(I) >= 0 Then
                        Tempstr = Math.Round(Math.Abs(DS.RT_Wal(I).Vheel(WH_maxCap(I))), 1)
                        Tempstr &= "/"
                        Tempstr &= Math.Round(Math.Abs(DS.RT_Wal(I).VcapHeel(WH_maxCap(I))), 1)
                    End If

            End Select
            ' Reinforced concrete types report "count-name/D" from Diaphragm(0), or the required
            ' Fc to 3 places for plain concrete.
            If MyW(I).WallType = enumWT.DrilledShaft Or MyW(I).WallType = enumWT.BoredPile Or MyW(I).WallType = enumWT.BoredWall Then
                If MyW(I).UseReinforcement Then

                    If Not MyW(I).UsePlainConcrete Then
                        Tempstr = MyWreq(I).Diaphragm(0).NRtop(0) & "-" & MyWreq(I).Diaphragm(0).RTop(0).Name & "/" & Math.Round(MyWreq(I).Diaphragm(0).D, 2)
                    Else
                        Tempstr = Math.Round(MyWreq(I).Fc, 3)
                    End If

                End If
            End If
            TableS(10, 2) = Tempstr
        End If
        ' sspc starts at 1,000,000 so any calculated slope FS replaces it, and ssses records
        ' whether any stage had one; otherwise "N/A" remains. For any first wall that is not a
        ' tieback, this overwrites the row 10 label, unit and column 2 value written above.
        Dim sspc As Double = 1000000.0
        Dim ssses As Boolean = False
        If MyW(I).WallType <> enumWT.TieBack Then
            TableS(10, 0) = "Slope"
            TableS(10, 1) = "Stab. FS"
            TableS(10, 2) = "N/A"
            ' The loop bound comes from ST but the index is used on DS.Stages, so the two lists
            ' must line up.
            For J = 0 To ST.GetUpperBound(0)
                If DS.Stages(J).SlopeStabIsCalculated Then
                    sspc = Math.Min(sspc, DS.Stages(J).SLPcrit.FSrot)
                    ssses = True
                End If
            Next
            If ssses Then TableS(10, 2) = Math.Round(sspc, 3)
        End If

        ' Units for the fixed rows: lengths for top, wall length, excavation and toe elevation,
        ' and moment per length for the two M/Cap rows.
        TableS(0, 1) = "(" & DS.ProjectInfo.UnitL & ")"
        TableS(2, 1) = "(" & DS.ProjectInfo.UnitL & ")"
        TableS(3, 1) = "(" & DS.ProjectInfo.UnitL & ")"
        TableS(4, 1) = "(" & DS.ProjectInfo.UnitF & "-" & DS.ProjectInfo.UnitL & "/" & DS.ProjectInfo.UnitL & ")"
        TableS(5, 1) = "(" & DS.ProjectInfo.UnitF & "-" & DS.ProjectInfo.UnitL & "/" & DS.ProjectInfo.UnitL & ")"
        TableS(6, 1) = "Passive"
        TableS(7, 1) = "Rotation"
        TableS(8, 1) = "Embedment"
        TableS(9, 1) = "(" & DS.ProjectInfo.UnitL & ")"
        ' With a tieback first wall, row 8's unit reads "Bearing" and row 9 takes a
        ' moment-per-length unit chosen by unit system.
        If DS.MyWall(0).WallType = enumWT.TieBack Then
            TableS(8, 1) = "Bearing"
            Select Case DS.ProjectInfo.UnitSystem
                Case 1
                    Tempstr = "k-ft/ft"

                Case Is >= 2
                    Tempstr = DS.ProjectInfo.UnitM + "/" + DS.ProjectInfo.UnitL
            End Select
            TableS(9, 1) = Tempstr
        End If
        ' ADDE becomes 1 only in the wider layout, where the first two walls differ in type.
        Dim ADDE As Integer = 0
        If DS.UseRightWall And MyW.GetUpperBound(0) > 0 Then
            I = 1
            If foundts Then ADDE = 1
            ' For the second wall, the row 10 cells end as "N/A". The spacer column is filled when
            ' present, and the result written to column 3 + ADDE is replaced by "N/A" on the next
            ' statement.
            If DS.ReqWall_IsDetermined(I) Then


                If DS.ReqWall_IsDetermined(I) Then
                    Select Case MyW(I).WallType
                        Case enumWT.DrilledShaft
                            Tempstr = DS.ProjectInfo.UnitSxx

                        Case enumWT.SoldierPile
                            Tempstr = DS.ProjectInfo.UnitSxx + "/" + DS.ProjectInfo.UnitL
                        Case enumWT.BoredPile
                            Tempstr = DS.ProjectInfo.UnitSxx

                        Case enumWT.BoredWall
                            Tempstr = DS.ProjectInfo.UnitSxx
                        Case enumWT.Diaphragm

                            Tempstr = "/ " & Math.Round(MyWreq(I).Diaphragm(0).Bf, 2)
                            Tempstr = DS.ProjectInfo.UnitA + Tempstr + " " + DS.ProjectInfo.UnitD
                        Case enumWT.SheetPile
                            Tempstr = DS.ProjectInfo.UnitSxx
                        Case enumWT.TieBack

                            Tempstr = DS.ProjectInfo.UnitF + "/" + DS.ProjectInfo.UnitL
                    End Select
                    If MyW(I).WallType = enumWT.DrilledShaft Or MyW(I).WallType = enumWT.BoredPile Or MyW(I).WallType = enumWT.BoredWall Then
                        If Not MyW(I).UsePlainConcrete Then
                            Tempstr = "Req. Reinf./OD"
                        Else
                            Tempstr = "Min. Req. Fc"
                        End If

                    End If
                    If ADDE > 0 Then TableS(10, 1 + ADDE * 2) = "N/A"
                    ' These cases use the raw type codes 0 to 5 instead of the enum names.
                    Select Case MyW(I).WallType
                        Case 0
                            Tempstr = Math.Round(MyWreq(I).Beam.Sxx, 2)
                        Case 1
                            Tempstr = Math.Round(MyWreq(I).Sheet.Sxx, 2)
                        Case 2
                            Tempstr = Math.Round(MyWreq(I).Beam.Sxx, 2)
                        Case 3
                            Tempstr = Math.Round(MyWreq(I).Beam.Sxx, 2)
                        Case 4
                            Tempstr = "L" & Math.Round(MyWreq(I).Diaphragm(0).NRtop(0) * MyWreq(I).Diaphragm(0).RTop(0).Ast, 2)
                            Tempstr += " R" & Math.Round(MyWreq(I).Diaphragm(0).NRbot(0) * MyWreq(I).Diaphragm(0).RBot(0).Ast, 2)
                        Case 5
                            Tempstr = Math.Round(MyWreq(I).Beam.Sxx, 2)

                    End Select
                    If MyW(I).WallType = enumWT.DrilledShaft Or MyW(I).WallType = enumWT.BoredPile Or MyW(I).WallType = enumWT.BoredWall Then
                        If MyW(I).UseReinforcement Then

                            If Not MyW(I).UsePlainConcrete Then
                                Tempstr = MyWreq(I).Diaphragm(0).NRtop(0) & "-" & MyWreq(I).Diaphragm(0).RTop(0).Name & "/" & Math.Round(MyWreq(I).Diaphragm(0).D, 2)
                            Else
                                Tempstr = Math.Round(MyWreq(I).Fc, 3)
                            End If

                        End If
                    End If
                    TableS(10, 3 + ADDE) = Tempstr
                    TableS(10, 3 + ADDE) = "N/A"
                End If

            End If
        End If
        ' ADDE is recounted per wall: each wall whose type differs from wall 0 shifts its column
        ' one further right. For example, two walls of different type put wall 1 at column 2 + 1 +
        ' 1 = 4, leaving column 3 as a spacer.
        ADDE = 0

        For J = 0 To MyW.GetUpperBound(0)
            If MyW(J).WallType <> MyW(0).WallType Then ADDE = ADDE + 1
            TableS(0, 2 + J + ADDE) = Math.Round(MyW(J).Top, 2)
            ' Type code 7 takes its section name from RT_WallSections through MyRT_WallIndex;
            ' other types use WallSections. Any exception during the lookup prints "N/A".
            If MyW(J).WallType <> 7 Then
                Try
                    TableS(1, 2 + J + ADDE) = WallSections(DS.MyWallIndex(J)).Name
                Catch ex As Exception
                    TableS(1, 2 + J + ADDE) = "N/A"
                End Try
            Else
                Try
                    TableS(1, 2 + J + ADDE) = RT_WallSections(DS.MyRT_WallIndex(J)).Name
                Catch ex As Exception
                    TableS(1, 2 + J + ADDE) = "N/A"
                End Try
            End If

            TableS(2, 2 + J + ADDE) = Math.Round(MyW(J).L, 2)
            TableS(3, 2 + J + ADDE) = Math.Round(MmaxH(J), 2)

            ' Rows 4 and 5 show moment over capacity, both divided by S. For example, MmaxP 120,
            ' McapCritR 300 and S 2 print "60/150". Positive moments pair with McapCritR, negative
            ' ones with McapCritL.
            Tempstr = Math.Round(Math.Abs(MyW(J).McapCritR / MyW(J).S), 2)

            TableS(4, 2 + J + ADDE) = Math.Round(Math.Abs(MyW(J).MmaxP / MyW(J).S), 2) & "/" & Tempstr
            Tempstr = Math.Round(Math.Abs(MyW(J).McapCritL / MyW(J).S), 2)
            TableS(5, 2 + J + ADDE) = Math.Round(Math.Abs(MyW(J).MmaxN / MyW(J).S), 2) & "/" & Tempstr
            ' Only stage 0's UseConventional flag decides this for every wall. Rows 6 to 8 then
            ' show the stage minimum to 3 places, or "No Calc." when no stage used that check. For
            ' a tieback, row 8 shows its bearing minimum instead of embedment.
            If DS.Stages(0).UseConventional Then
                If HaveFSpas(J) Then
                    Tempstr = Math.Round(FSpas(J), 3)
                Else
                    Tempstr = "No Calc."
                End If
                TableS(6, 2 + J + ADDE) = Tempstr

                If HaveFSrot(J) Then
                    Tempstr = Math.Round(FSrot(J), 3)
                Else
                    Tempstr = "No Calc."
                End If
                TableS(7, 2 + J + ADDE) = Tempstr
                If MyW(J).WallType <> enumWT.TieBack Then
                    If HaveFSem(J) Then
                        Tempstr = Math.Round(FSemb(J), 3)
                    Else
                        Tempstr = "No Calc."
                    End If
                Else
                    Tempstr = Math.Round(Bearing(J), 3)

                End If

                TableS(8, 2 + J + ADDE) = Tempstr
            Else
                TableS(6, 2 + J + ADDE) = "N/A"
                TableS(7, 2 + J + ADDE) = "N/A"
                TableS(8, 2 + J + ADDE) = "N/A"
            End If
            ' In springs mode the passive row is replaced by the lowest mobilized toe factor.
            ' minfsss is reset for each wall, and wall 1 uses the right stages when the right wall is enabled.
            If DS.Stages(0).UseSprings Then
                ' minfsss starts at 100, so the printed value never exceeds 100. With the right
                ' wall on, a wall index above 1 runs neither loop and shows 100.
                Dim minfsss As Double = 100
                If J = 0 Or Not DS.UseRightWall Then
                    For K As Integer = 0 To DS.Stages.GetUpperBound(0)
                        minfsss = Math.Min(minfsss, DS.Stages(K).ToeFS_Mob)
                    Next
                ElseIf J = 1 Then
                    For K As Integer = 0 To DS.StagesR.GetUpperBound(0)
                        minfsss = Math.Min(minfsss, DS.StagesR(K).ToeFS_Mob)
                    Next
                End If

                ' The row 6 label is rewritten on every pass, so it ends as "Pas. mob." whenever
                ' springs mode is on.
                TableS(6, 1) = "Pas. mob."
                TableS(6, 2 + J + ADDE) = Math.Round(minfsss, 3)

            End If
            ' Non-tieback walls show Btoe to 2 places. A wall whose stages used none of the three
            ' FS checks shows its default of 0.
            If MyW(J).WallType <> enumWT.TieBack Then
                Try

                    TableS(9, 2 + J + ADDE) = Math.Round(Btoe(J), 2)
                Catch ex As Exception
                    TableS(9, 2 + J + ADDE) = "No Calc."
                End Try
            Else
                ' Tieback row 9 shows heel moment over capacity at WH_Critcap, or "NC" when the
                ' heel is off. Any failed lookup is caught and printed as "No Calc.".
                Try
                    Tempstr = "NC"
                    If DS.RT_Wal(J).UseHeel Then
                        Tempstr = Math.Round(Math.Abs(DS.RT_Wal(J).Mheel(WH_Critcap(J))), 1)
                        Tempstr &= "/"
                        Tempstr &= Math.Round(Math.Abs(DS.RT_Wal(J).McapHeel(WH_Critcap(J))), 1)
                    End If
                    TableS(9, 2 + J + ADDE) = Tempstr
                Catch ex As Exception
                    TableS(9, 2 + J + ADDE) = "No Calc."
                End Try
            End If
            ' Rows 10 to 12 for a tieback hold heel shear, toe moment and toe shear over capacity
            ' at their critical stages, each in the same "demand/capacity" form to 1 place. Each
            ' row falls back to "NC" when the heel or toe is not used, and to "No Calc." when its
            ' lookup throws.
            If MyW(J).WallType = enumWT.TieBack Then
                Try
                    Tempstr = "NC"
                    Tempstr = "NC"
                    If DS.RT_Wal(J).UseHeel Then
                        Tempstr = Math.Round(Math.Abs(DS.RT_Wal(J).Vheel(WH_maxCap(J))), 1)
                        Tempstr &= "/"
                        Tempstr &= Math.Round(Math.Abs(DS.RT_Wal(J).VcapHeel(WH_maxCap(J))), 1)
                    End If
                    TableS(10, 2 + J + ADDE) = Tempstr
                Catch ex As Exception
                    TableS(10, 2 + J + ADDE) = "No Calc."
                End Try


                Try
                    Tempstr = "NC"

                    If DS.RT_Wal(J).UseToe Then
                        Tempstr = Math.Round(Math.Abs(DS.RT_Wal(J).Mtoe(WT_Critcap(J))), 1)
                        Tempstr &= "/"
                        Tempstr &= Math.Round(Math.Abs(DS.RT_Wal(J).MCapToe(WT_Critcap(J))), 1)
                    End If
                    TableS(11, 2 + J + ADDE) = Tempstr
                Catch ex As Exception
                    TableS(11, 2 + J + ADDE) = "No Calc."
                End Try

                Try
                    Tempstr = "NC"

                    If DS.RT_Wal(J).UseToe Then
                        Tempstr = Math.Round(Math.Abs(DS.RT_Wal(J).Vtoe(WT_maxCap(J))), 1)
                        Tempstr &= "/"
                        Tempstr &= Math.Round(Math.Abs(DS.RT_Wal(J).VcapToe(WT_maxCap(J))), 1)
                    End If
                    TableS(12, 2 + J + ADDE) = Tempstr
                Catch ex As Exception
                    TableS(12, 2 + J + ADDE) = "No Calc."
                End Try
            End If
        Next

    End Sub

End Module
