' Builds a design section's surcharge list from imported per-phase surcharge records, appending
' entries to DS.Surcharges in place. For wall 0 it reads either the LW or the RW fields of WSUR
' and creates at most two strip loads: a UH load and a DH load, each given an X span from the
' section geometry and, per stage, an elevation, a vertical intensity at each end and an active
' flag. When DS.UseRightWall is set, a second pass repeats this for wall 1 using StagesR. In that
' pass a strip between the two walls can be shared: the index kept in iHor_Common lets it write
' into the entry already made rather than append a new one. After filling, an entry is flagged
' IsSurface when every active stage's elevation equals the ground level next to the wall, and any
' exception is swallowed, leaving the entries already appended in place.
Partial Module MOD_ImportParatie
    ''' <summary>
    ''' DS is modified in place: existing surcharges are kept and new ones are appended after them.
    ''' WSUR holds one record per imported phase. ProbType and IsLeftWall are passed to
    ''' WINPARA_GetSide to choose the load side. IsLeftWall(0) is always read, and IsLeftWall(1) is
    ''' read only when the section has a right wall.
    ''' </summary>
    Public Sub WINPARA_Get_Sur_toDEEPsurcharges(ByRef DS As DesignSection, ByRef WSUR() As WINPARA_SURCH, ByVal ProbType As Integer, ByVal IsLeftWall() As Boolean)
        Dim ip As Integer
        Dim ss As Integer, mu As Integer
        Dim Px As Double, Px2 As Double, Py As Double
        Dim ns_L As Integer, ns_R As Integer, ns As Integer
        Dim iup As Integer
        Dim IsPresentH_L As Boolean, IsPresentH_R As Boolean, IsPresentQ_L As Boolean, IsPresentQ_R As Boolean
        Dim Xmin As Double, Xmax As Double, Xref As Double
        Dim side As Integer
        ' With a second wall, Xref and Xmax are redefined below, the wall-1 pass runs, and sharing
        ' of the inter-wall strip through iHor_Common becomes possible.
        Dim HasBothSides As Boolean = DS.UseRightWall
        ' A value of -1 means no shared inter-wall entry exists yet. The wall-0 pass sets it to
        ' the index of the strip that sits between the walls, and the wall-1 pass reuses that
        ' entry only when the value is 0 or more.
        Dim iHor_Common As Integer = -1
        ' The upper stage index is passed to Redim_SurchargeNstages for every new entry, so each
        ' surcharge is prepared with the same stage count as DS.Stages.
        ns = DS.Stages.GetUpperBound(0)
        Try
            ' GetUpperBound throws when Surcharges has never been allocated; the catch then gives
            ' -1 so the first append below lands at index 0.
            ns_L = DS.Surcharges.GetUpperBound(0)
        Catch ex As Exception
            ns_L = -1
        End Try
        ' Horizontal extents come from stage 0: Xmin is the first left ground point and Xmax the
        ' last right ground point. For a single wall, the far end of a strip on the right side
        ' (Xref) is the model edge.
        Xmin = DS.Stages(0).SurfaceL(0).X : Xmax = DS.Stages(0).SurfaceR(DS.Stages(0).SurfaceR.GetUpperBound(0)).X : Xref = Xmax
        If HasBothSides Then
            ' With two walls, Xref becomes the midpoint of stage 0's right ground line, rounded to
            ' 4 decimals. For example, SurfaceR X values running from 0.5 to 12.25 give 0.5*12.75
            ' = 6.375. Strips on the inner side of either wall stop at this point.
            Xref = Math.Round(0.5 * (DS.Stages(0).SurfaceR(0).X + DS.Stages(0).SurfaceR(DS.Stages(0).SurfaceR.GetUpperBound(0)).X), 4)
            ' With two walls the model's right edge belongs to the second wall's stage geometry,
            ' so Xmax is read from StagesR rather than Stages.
            Xmax = DS.StagesR(0).SurfaceR(DS.StagesR(0).SurfaceR.GetUpperBound(0)).X
        End If
        Try
            ' WSUR(iup) feeds stage iup+1 (ss below), because stage 0 is the initial geometry. The
            ' per-stage loops therefore write indices 1 to ip+1 and never touch index 0.
            ip = WSUR.GetUpperBound(0) ' = [0..ProbStages.GetUpperBound(0)]
            '---------------------------------------------
            'LEFT  WALL 
            'RIGHT WALL
            '---------------------------------------------
            'MAJ le 9 MAI 2020


            '---------------------------------------------------------------
            'DANS TOUTE LA ROUTINE SUIVANTE:
            'SI  ON BEFICIE DE LA DETECTION AUTOMATIQUE DES SURCHARGES
            'ALORS ON REMPLIT ET ON VERIFIE QU'ELLES SONT PRESENTES CONSIDERANT:
            '---------------------------------------------------------------

            IsPresentH_L = False : IsPresentH_R = False : IsPresentQ_L = False : IsPresentQ_R = False
            ' IsLeftWall(0) selects which WSUR fields describe wall 0: the LW fields in this
            ' branch and the RW fields in the Else branch. side then decides on which face of the
            ' wall each load is placed.
            If IsLeftWall(0) Then
                'GOT SEGMENT WIDTH que je vois depuis le rideau! OK (STRICT V)!
                side = WINPARA_GetSide(ProbType, IsLeftWall(0))
                ' A load type is created only if at least one phase gives it a non-zero intensity,
                ' so an all-zero column in WSUR adds no entry.
                For iup = 0 To ip
                    If WSUR(iup).UH_Surch_LW <> 0 Then IsPresentH_L = True
                    If WSUR(iup).DH_Surch_LW <> 0 Then IsPresentQ_L = True
                Next
                If IsPresentH_L Then
                    ns_L = ns_L + 1
                    ' ReDim Preserve grows the array by one slot and keeps the earlier entries.
                    ' The new slot is then sized by Redim_SurchargeNstages before any per-stage
                    ' array in it is indexed.
                    ReDim Preserve DS.Surcharges(ns_L)
                    ' With two walls, a UH load on the right of wall 0 lies between the walls, so
                    ' its index is kept for the wall-1 pass to reuse.
                    If HasBothSides And side = 1 Then
                        iHor_Common = ns_L
                    End If
                    Redim_SurchargeNstages(DS.Surcharges(ns_L), ns)
                    If side = -1 Then
                        ' On the left, the strip runs from the model's left edge to the wall's X.
                        ' On the right it runs from the first right ground point to Xref, which is
                        ' the midpoint between walls or the model edge.
                        Px = Xmin : Px2 = DS.MyWall(0).X
                        DS.Surcharges(ns_L).IsAtLeft = True
                        Py = DS.Stages(0).SurfaceL(0).Y
                    ElseIf side = 1 Then
                        Px = DS.Stages(0).SurfaceR(0).X : Px2 = Xref
                        DS.Surcharges(ns_L).IsAtLeft = False
                        Py = DS.Stages(0).SurfaceR(0).Y
                        If HasBothSides Then
                            iHor_Common = ns_L
                        End If
                    End If
                    ' Both ends of the strip get a single X span that is the same for every stage;
                    ' only elevation, intensity and activity vary by stage.
                    DS.Surcharges(ns_L).X(0) = Px : DS.Surcharges(ns_L).X(1) = Px2
                    ' The name is the entry's array index as text. A shared entry keeps this name,
                    ' since the wall-1 pass rewrites it with the same index.
                    DS.Surcharges(ns_L).Name = CStr(ns_L)
                    DS.Surcharges(ns_L).IsSurface = False
                    DS.Surcharges(ns_L).WallIndex = 0
                    For iup = 0 To ip
                        ss = iup + 1
                        'J'ai un doute ici ou des infos manquantes dans le fichier WSP------------------------------------
                        If side = -1 Then
                            Py = DS.Stages(ss).SurfaceL(0).Y
                        ElseIf side = 1 Then
                            Py = DS.Stages(ss).SurfaceR(0).Y
                        End If
                        ' Both ends take the phase's elevation as read. Unlike the DH blocks, a
                        ' zero-intensity phase here keeps that elevation instead of being reset to
                        ' ground level.
                        DS.Surcharges(ns_L).Z(0, ss) = WSUR(iup).UH_Elev_LW : DS.Surcharges(ns_L).Z(1, ss) = WSUR(iup).UH_Elev_LW
                        DS.Surcharges(ns_L).qZ(0, ss) = WSUR(iup).UH_Surch_LW
                        ' For a shared strip (two walls, side 1), end 1 is left for the wall-1
                        ' pass to fill. End 0 then carries wall 0's intensity and end 1 wall 1's,
                        ' so q=10 from wall 0 and q=20 from wall 1 give qZ = (10, 20).
                        If HasBothSides And side = 1 Then
                        Else
                            DS.Surcharges(ns_L).qZ(1, ss) = WSUR(iup).UH_Surch_LW
                        End If
                        ' Only vertical loading is imported, so horizontal intensity is zero at
                        ' both ends for every stage.
                        DS.Surcharges(ns_L).qX(0, ss) = 0 : DS.Surcharges(ns_L).qX(1, ss) = 0
                        If WSUR(iup).UH_Surch_LW <> 0.0 Then DS.Surcharges(ns_L).IsActive(ss) = True Else DS.Surcharges(ns_L).IsActive(ss) = False
                    Next
                    ' This decides IsSurface. The loop jumps past the flagging as soon as an
                    ' active stage's load elevation differs from the ground Y at the wall-side
                    ' surface point. If no stage is active, the loop finds nothing and the entry
                    ' is flagged.
                    For iup = 1 To DS.Stages.GetUpperBound(0)
                        If DS.Surcharges(ns_L).IsActive(iup) Then
                            If side = -1 Then '.............change created 24/02/2023
                                Py = DS.Stages(iup).SurfaceL(0).Y
                            ElseIf side = 1 Then
                                Py = DS.Stages(iup).SurfaceR(0).Y
                            End If
                            ' The comparison is exact Double equality, so an elevation of 3.0
                            ' against ground 3.0000001 counts as not on the surface.
                            If Py <> DS.Surcharges(ns_L).Z(0, iup) Then GoTo TURF_H_L
                        End If
                    Next
                    DS.Surcharges(ns_L).IsSurface = True
                    DS.Surcharges(ns_L).IsFieldSurcharge = True
TURF_H_L:
                    ' The assignment does nothing; it gives the jump label a statement to land on.
                    iup = iup
                End If
                ' The DH load goes on the face opposite the UH load, so its geometry branches
                ' below are the mirror of those above.
                If IsPresentQ_L Then
                    ns_L = ns_L + 1
                    ReDim Preserve DS.Surcharges(ns_L)
                    Redim_SurchargeNstages(DS.Surcharges(ns_L), ns)
                    ' With two walls and side -1, the DH strip is the one between the walls, so
                    ' its index becomes the shared one. The following test sets the same value
                    ' again.
                    If HasBothSides And side = -1 Then
                        iHor_Common = ns_L
                    End If
                    If side = -1 Then
                        If HasBothSides Then iHor_Common = ns_L
                    End If
                    If side = -1 Then
                        ' For side -1 the strip starts at the wall's right face (X plus width W)
                        ' and ends at Xref. For side 1 it runs from the left ground edge to the
                        ' wall's X.
                        Px = DS.MyWall(0).X + DS.MyWall(0).W : Px2 = Xref
                        DS.Surcharges(ns_L).IsAtLeft = False
                        Py = DS.Stages(0).SurfaceR(0).Y
                    ElseIf side = 1 Then
                        Px = DS.Stages(0).SurfaceL(0).X : Px2 = DS.MyWall(0).X
                        DS.Surcharges(ns_L).IsAtLeft = True
                        Py = DS.Stages(0).SurfaceR(0).Y
                    End If
                    DS.Surcharges(ns_L).X(0) = Px : DS.Surcharges(ns_L).X(1) = Px2
                    DS.Surcharges(ns_L).Name = CStr(ns_L)
                    DS.Surcharges(ns_L).IsSurface = False
                    DS.Surcharges(ns_L).WallIndex = 0
                    For iup = 0 To ip
                        ss = iup + 1
                        If side = -1 Then
                            ' Py is the ground level on the load's own side for this stage. It is
                            ' used as the fallback elevation when the phase has no load.
                            Py = DS.Stages(ss).SurfaceR(0).Y
                        ElseIf side = 1 Then
                            Py = DS.Stages(ss).SurfaceL(0).Y
                        End If
                        DS.Surcharges(ns_L).Z(0, ss) = WSUR(iup).DH_Elev_LW : DS.Surcharges(ns_L).Z(1, ss) = WSUR(iup).DH_Elev_LW
                        DS.Surcharges(ns_L).qZ(0, ss) = WSUR(iup).DH_Surch_LW
                        ' For a shared strip, end 1's intensity is left for the wall-1 pass, as in
                        ' the UH block.
                        If HasBothSides And side = -1 Then
                        Else
                            DS.Surcharges(ns_L).qZ(1, ss) = WSUR(iup).DH_Surch_LW
                        End If
                        ' A phase with zero intensity gets both elevations set to ground level, so
                        ' inactive stages still carry an elevation that matches the surface.
                        If DS.Surcharges(ns_L).qZ(0, ss) = 0.0 Then
                            DS.Surcharges(ns_L).Z(0, ss) = Py : DS.Surcharges(ns_L).Z(1, ss) = Py
                        End If
                        DS.Surcharges(ns_L).qX(0, ss) = 0 : DS.Surcharges(ns_L).qX(1, ss) = 0
                        If WSUR(iup).DH_Surch_LW <> 0.0 Then
                            DS.Surcharges(ns_L).IsActive(ss) = True
                        Else
                            DS.Surcharges(ns_L).IsActive(ss) = False
                        End If
                    Next
                    'correction du 27/09/2018------------------------------
                    For iup = 1 To DS.Stages.GetUpperBound(0)
                        If DS.Surcharges(ns_L).IsActive(iup) Then
                            If side = -1 Then
                                Py = DS.Stages(iup).SurfaceR(0).Y
                            ElseIf side = 1 Then
                                Py = DS.Stages(iup).SurfaceL(0).Y
                            End If
                            If Py <> DS.Surcharges(ns_L).Z(0, iup) Then GoTo TURF_H_R
                        End If
                    Next
                    DS.Surcharges(ns_L).IsSurface = True : DS.Surcharges(ns_L).IsFieldSurcharge = True
TURF_H_R:
                    iup = iup
                End If
            Else
                'tout ce qui suit n'a pas encore ete teste a cause du manque d'exemples.
                'et faut-il aussi creer une surcharge / couche en contact avec les deux cotes de la paroi que le calcul considere separement
                ' COT DROIT 'TOUTEFOIS S'IL EXISTE UNE SURCHARGE 
                side = WINPARA_GetSide(ProbType, IsLeftWall(0))
                ' When wall 0 is not the left wall, its data comes from the RW fields. The
                ' placement logic follows the LW branch, with small differences in which end
                ' values are kept.
                For iup = 0 To ip
                    If WSUR(iup).UH_Surch_RW <> 0 Then IsPresentH_R = True
                    If WSUR(iup).DH_Surch_RW <> 0 Then IsPresentQ_R = True
                Next
                If IsPresentH_R Then

                    ns_L = ns_L + 1
                    ReDim Preserve DS.Surcharges(ns_L)
                    ' The same sharing rule applies as for the LW UH load: side 1 with two walls
                    ' puts the strip between the walls.
                    If side = 1 And HasBothSides Then
                        iHor_Common = ns_L
                    End If
                    Redim_SurchargeNstages(DS.Surcharges(ns_L), ns)
                    If side = -1 Then
                        Px = Xmin : Px2 = DS.MyWall(0).X
                        DS.Surcharges(ns_L).IsAtLeft = True
                        Py = DS.Stages(0).SurfaceL(0).Y
                    ElseIf side = 1 Then
                        Px = DS.Stages(0).SurfaceR(0).X : Px2 = Xref
                        DS.Surcharges(ns_L).IsAtLeft = False
                        Py = DS.Stages(0).SurfaceR(0).Y
                    End If
                    DS.Surcharges(ns_L).X(0) = Px : DS.Surcharges(ns_L).X(1) = Px2
                    DS.Surcharges(ns_L).Name = CStr(ns_L)
                    DS.Surcharges(ns_L).IsSurface = False
                    DS.Surcharges(ns_L).WallIndex = 0
                    For iup = 0 To ip
                        ss = iup + 1
                        If side = -1 Then
                            Py = DS.Stages(ss).SurfaceL(0).Y
                        ElseIf side = 1 Then
                            Py = DS.Stages(ss).SurfaceR(0).Y
                        End If
                        ' End 0 is always written from this wall's data. For a shared strip, both
                        ' Z(1) and qZ(1) are left for the wall-1 pass.
                        DS.Surcharges(ns_L).Z(0, ss) = WSUR(iup).UH_Elev_RW
                        DS.Surcharges(ns_L).qZ(0, ss) = WSUR(iup).UH_Surch_RW
                        If HasBothSides And side = 1 Then
                        Else
                            DS.Surcharges(ns_L).Z(1, ss) = WSUR(iup).UH_Elev_RW : DS.Surcharges(ns_L).qZ(1, ss) = WSUR(iup).UH_Surch_RW
                        End If
                        ' Zero intensity resets both end elevations to the ground level on the
                        ' load's side, including end 1 of a shared strip.
                        If DS.Surcharges(ns_L).qZ(0, ss) = 0.0 Then
                            DS.Surcharges(ns_L).Z(0, ss) = Py : DS.Surcharges(ns_L).Z(1, ss) = Py
                        End If
                        DS.Surcharges(ns_L).qX(0, ss) = 0 : DS.Surcharges(ns_L).qX(1, ss) = 0
                        If WSUR(iup).UH_Surch_RW <> 0.0 Then
                            DS.Surcharges(ns_L).IsActive(ss) = True
                        Else
                            DS.Surcharges(ns_L).IsActive(ss) = False
                        End If
                    Next
                    For iup = 1 To DS.Stages.GetUpperBound(0)
                        If DS.Surcharges(ns_L).IsActive(iup) Then
                            If side = -1 Then
                                Py = DS.Stages(iup).SurfaceL(0).Y
                            ElseIf side = 1 Then
                                Py = DS.Stages(iup).SurfaceR(0).Y
                            End If
                            If Py <> DS.Surcharges(ns_L).Z(0, iup) Then GoTo TURF_H_R_2
                        End If
                    Next
                    DS.Surcharges(ns_L).IsSurface = True : DS.Surcharges(ns_L).IsFieldSurcharge = True
TURF_H_R_2:
                    iup = iup
                End If
                If IsPresentQ_R Then
                    ns_L = ns_L + 1
                    ReDim Preserve DS.Surcharges(ns_L)
                    ' For side -1 the RW DH strip lies between the walls and becomes the shared
                    ' entry.
                    If side = -1 And HasBothSides Then
                        iHor_Common = ns_L
                    End If
                    Redim_SurchargeNstages(DS.Surcharges(ns_L), ns)
                    If side = -1 Then
                        ' This span starts at the wall's X itself, with no W added as in the LW DH
                        ' block, and runs to Xref.
                        Px = DS.MyWall(0).X : Px2 = Xref
                        DS.Surcharges(ns_L).IsAtLeft = False
                        Py = DS.Stages(0).SurfaceR(0).Y
                    ElseIf side = 1 Then
                        Px = DS.Stages(0).SurfaceL(0).X : Px2 = DS.MyWall(0).X
                        DS.Surcharges(ns_L).IsAtLeft = True
                        Py = DS.Stages(0).SurfaceL(0).Y
                    End If
                    DS.Surcharges(ns_L).X(0) = Px : DS.Surcharges(ns_L).X(1) = Px2
                    DS.Surcharges(ns_L).Name = CStr(ns_L)
                    DS.Surcharges(ns_L).IsSurface = False
                    DS.Surcharges(ns_L).WallIndex = 0
                    For iup = 0 To ip
                        ss = iup + 1
                        If side = -1 Then
                            Py = DS.Stages(ss).SurfaceR(0).Y
                        ElseIf side = 1 Then
                            Py = DS.Stages(ss).SurfaceL(0).Y
                        End If
                        ' Here both ends are written unconditionally, so a shared strip already
                        ' has end 1 filled before the wall-1 pass overwrites it.
                        DS.Surcharges(ns_L).Z(0, ss) = WSUR(iup).DH_Elev_RW : DS.Surcharges(ns_L).Z(1, ss) = WSUR(iup).DH_Elev_RW
                        DS.Surcharges(ns_L).qZ(0, ss) = WSUR(iup).DH_Surch_RW : DS.Surcharges(ns_L).qZ(1, ss) = WSUR(iup).DH_Surch_RW
                        If DS.Surcharges(ns_L).qZ(0, ss) = 0.0 Then
                            DS.Surcharges(ns_L).Z(0, ss) = Py : DS.Surcharges(ns_L).Z(1, ss) = Py
                        End If
                        DS.Surcharges(ns_L).qX(0, ss) = 0 : DS.Surcharges(ns_L).qX(1, ss) = 0
                        If WSUR(iup).DH_Surch_RW <> 0.0 Then
                            DS.Surcharges(ns_L).IsActive(ss) = True
                        Else
                            DS.Surcharges(ns_L).IsActive(ss) = False
                        End If
                    Next
                    ' The same exact-equality surface test as above applies, using the ground line
                    ' on the opposite face from the UH load.
                    For iup = 1 To DS.Stages.GetUpperBound(0)
                        If DS.Surcharges(ns_L).IsActive(iup) Then
                            If side = -1 Then
                                Py = DS.Stages(iup).SurfaceR(0).Y
                            ElseIf side = 1 Then
                                Py = DS.Stages(iup).SurfaceL(0).Y
                            End If
                            If Py <> DS.Surcharges(ns_L).Z(0, iup) Then GoTo TURF_H_R_3
                        End If
                    Next
                    DS.Surcharges(ns_L).IsSurface = True : DS.Surcharges(ns_L).IsFieldSurcharge = True
TURF_H_R_3:
                    iup = iup
                End If
            End If
            'GOT RIGHT WALL
            '----------------------------------------------------------
            If HasBothSides Then
                '----------------------------------
                IsPresentH_L = False : IsPresentH_R = False : IsPresentQ_L = False : IsPresentQ_R = False
                ' IsLeftWall(1) chooses between the LW and RW fields of WSUR for wall 1. The
                ' presence flags were reset just above, so the scan reflects only this pass.
                If IsLeftWall(1) Then
                    side = WINPARA_GetSide(ProbType, IsLeftWall(1))
                    For iup = 0 To ip
                        If WSUR(iup).UH_Surch_LW <> 0 Then IsPresentH_L = True
                        If WSUR(iup).DH_Surch_LW <> 0 Then IsPresentQ_L = True
                    Next
                    If IsPresentH_L Then
                        ' When wall 1's strip lies between the walls and wall 0 recorded a shared
                        ' entry, that entry is rewritten instead of a new one being appended.
                        ' Without a recorded entry (-1), a new slot is added.
                        If side = 1 AndAlso iHor_Common >= 0 Then
                            ns_L = iHor_Common
                        Else
                            ns_L = ns_L + 1
                            ReDim Preserve DS.Surcharges(ns_L)
                            Redim_SurchargeNstages(DS.Surcharges(ns_L), ns)
                        End If
                        If side = -1 Then
                            ' For wall 1, side -1 means the strip runs from the midpoint Xref to
                            ' wall 1's X, so a reused entry's span moves to wall 1's half. Ground
                            ' levels come from StagesR.
                            Px = Xref : Px2 = DS.MyWall(1).X
                            DS.Surcharges(ns_L).IsAtLeft = True
                            Py = DS.StagesR(0).SurfaceL(0).Y
                        ElseIf side = 1 Then
                            Px = DS.Stages(0).SurfaceR(0).X : Px2 = Xref
                            DS.Surcharges(ns_L).IsAtLeft = False
                            Py = DS.StagesR(0).SurfaceR(0).Y
                        End If
                        DS.Surcharges(ns_L).X(0) = Px : DS.Surcharges(ns_L).X(1) = Px2
                        DS.Surcharges(ns_L).Name = CStr(ns_L)
                        DS.Surcharges(ns_L).IsSurface = False
                        ' WallIndex becomes 1 even on a reused entry, so a shared strip ends up
                        ' tagged with the second wall.
                        DS.Surcharges(ns_L).WallIndex = 1
                        For iup = 0 To ip
                            ss = iup + 1
                            If side = -1 Then
                                Py = DS.StagesR(ss).SurfaceL(0).Y
                            ElseIf side = 1 Then
                                Py = DS.StagesR(ss).SurfaceR(0).Y
                            End If
                            DS.Surcharges(ns_L).Z(0, ss) = WSUR(iup).UH_Elev_LW
                            DS.Surcharges(ns_L).qZ(0, ss) = WSUR(iup).UH_Surch_LW
                            ' Here end 0 always takes wall 1's values, and end 1 is written only
                            ' for a new entry. A shared strip thus has end 0 overwritten by this
                            ' pass.
                            If ns_L = iHor_Common Then
                            Else
                                DS.Surcharges(ns_L).Z(1, ss) = WSUR(iup).UH_Elev_LW
                                DS.Surcharges(ns_L).qZ(1, ss) = WSUR(iup).UH_Surch_LW
                            End If
                            If DS.Surcharges(ns_L).qZ(0, ss) = 0.0 Then
                                DS.Surcharges(ns_L).Z(0, ss) = Py : DS.Surcharges(ns_L).Z(1, ss) = Py
                            End If
                            DS.Surcharges(ns_L).qX(0, ss) = 0 : DS.Surcharges(ns_L).qX(1, ss) = 0
                            If WSUR(iup).UH_Surch_LW <> 0.0 Then
                                DS.Surcharges(ns_L).IsActive(ss) = True
                            Else
                                ' For a shared entry a zero phase does not clear the flag.
                                ' Activity then becomes the OR of both walls: a stage active for
                                ' wall 0 but unloaded at wall 1 stays active.
                                If iHor_Common <> ns_L Then
                                    DS.Surcharges(ns_L).IsActive(ss) = False
                                End If
                            End If
                        Next
                        ' In this pass IsFieldSurcharge is set whether or not the surface test
                        ' below passes.
                        DS.Surcharges(ns_L).IsFieldSurcharge = True
                        ' The loop bound comes from DS.Stages while the elevations come from
                        ' StagesR, so StagesR must have at least as many stages as Stages.
                        For iup = 1 To DS.Stages.GetUpperBound(0)
                            If DS.Surcharges(ns_L).IsActive(iup) Then
                                If side = -1 Then
                                    Py = DS.StagesR(iup).SurfaceL(0).Y
                                ElseIf side = 1 Then
                                    Py = DS.StagesR(iup).SurfaceR(0).Y
                                End If
                                If Py <> DS.Surcharges(ns_L).Z(0, iup) Then GoTo TURF_H_L_R
                            End If
                        Next
                        DS.Surcharges(ns_L).IsSurface = True
TURF_H_L_R:
                        iup = iup
                    End If
                    If IsPresentQ_L Then
                        ' A DH strip on side -1 of wall 1 is the inter-wall one, so it reuses the
                        ' shared index when one exists.
                        If side = -1 And iHor_Common >= 0 Then
                            ns_L = iHor_Common
                        Else
                            ns_L = ns_L + 1
                            ReDim Preserve DS.Surcharges(ns_L)
                            Redim_SurchargeNstages(DS.Surcharges(ns_L), ns)
                        End If
                        If side = -1 Then
                            ' The span for this block is built from wall 0's X and stage 0's left
                            ' ground point, while the ground levels below come from StagesR.
                            Px = DS.MyWall(0).X : Px2 = Xref
                            DS.Surcharges(ns_L).IsAtLeft = False
                        ElseIf side = 1 Then
                            Px = DS.Stages(0).SurfaceL(0).X : Px2 = DS.MyWall(0).X
                            DS.Surcharges(ns_L).IsAtLeft = True
                        End If
                        DS.Surcharges(ns_L).X(0) = Px : DS.Surcharges(ns_L).X(1) = Px2
                        DS.Surcharges(ns_L).Name = CStr(ns_L)
                        DS.Surcharges(ns_L).IsSurface = False
                        DS.Surcharges(ns_L).WallIndex = 1
                        For iup = 0 To ip
                            ss = iup + 1
                            If side = -1 Then
                                Py = DS.StagesR(ss).SurfaceR(0).Y
                            ElseIf side = 1 Then
                                Py = DS.StagesR(ss).SurfaceL(0).Y
                            End If
                            ' As in the UH block of this pass, end 0 takes wall 1's values and end
                            ' 1 is filled only for a new entry.
                            DS.Surcharges(ns_L).Z(0, ss) = WSUR(iup).DH_Elev_LW
                            DS.Surcharges(ns_L).qZ(0, ss) = WSUR(iup).DH_Surch_LW
                            If ns_L = iHor_Common Then
                            Else
                                DS.Surcharges(ns_L).Z(1, ss) = WSUR(iup).DH_Elev_LW
                                DS.Surcharges(ns_L).qZ(1, ss) = WSUR(iup).DH_Surch_LW
                            End If
                            DS.Surcharges(ns_L).qX(0, ss) = 0 : DS.Surcharges(ns_L).qX(1, ss) = 0
                            If WSUR(iup).DH_Surch_LW <> 0.0 Then
                                DS.Surcharges(ns_L).IsActive(ss) = True
                            Else
                                ' The same OR rule applies: a shared entry keeps any stage already
                                ' marked active.
                                If iHor_Common <> ns_L Then
                                    DS.Surcharges(ns_L).IsActive(ss) = False
                                End If
                            End If
                        Next
                        DS.Surcharges(ns_L).IsFieldSurcharge = True
                        'correction du 27/09/2018
                        For iup = 1 To DS.Stages.GetUpperBound(0)
                            If DS.Surcharges(ns_L).IsActive(iup) Then
                                If side = -1 Then
                                    Py = DS.StagesR(iup).SurfaceR(0).Y
                                ElseIf side = 1 Then
                                    Py = DS.StagesR(iup).SurfaceL(0).Y
                                End If
                                ' The surface test compares against the same ground line used
                                ' for Py in the loop above.
                                If Py <> DS.Surcharges(ns_L).Z(0, iup) Then GoTo TURF_Q_L_R
                            End If
                        Next
                        ' Only IsSurface depends on the test; IsFieldSurcharge was already set
                        ' above.
                        DS.Surcharges(ns_L).IsSurface = True
TURF_Q_L_R:
                        iup = iup
                    End If
                Else ' TouS LES CHARGEMENTS NE SONT POSSIBLES QU'UN SEUL COTe P/R a LA PAROI
                    ' This is the RW branch for wall 1, where the inter-wall strip is the UH load
                    ' on side -1 and the DH load on side 1.
                    side = WINPARA_GetSide(ProbType, IsLeftWall(1))
                    For iup = 0 To ip
                        If WSUR(iup).UH_Surch_RW <> 0 Then IsPresentH_R = True
                        If WSUR(iup).DH_Surch_RW <> 0 Then IsPresentQ_R = True
                    Next
                    If IsPresentH_R Then
                        If side = -1 And iHor_Common >= 0 Then
                            ns_L = iHor_Common
                        Else
                            ns_L = ns_L + 1
                            ReDim Preserve DS.Surcharges(ns_L)
                            Redim_SurchargeNstages(DS.Surcharges(ns_L), ns)
                        End If
                        If side = -1 Then
                            ' On side -1 the strip spans Xref to wall 1's X. On side 1 it spans
                            ' from the second section's first right ground point to the model edge
                            ' Xmax.
                            Px = Xref : Px2 = DS.MyWall(1).X
                            DS.Surcharges(ns_L).IsAtLeft = True
                        ElseIf side = 1 Then
                            Px = DS.StagesR(0).SurfaceR(0).X : Px2 = Xmax
                            DS.Surcharges(ns_L).IsAtLeft = False
                        End If
                        DS.Surcharges(ns_L).X(0) = Px : DS.Surcharges(ns_L).X(1) = Px2
                        DS.Surcharges(ns_L).Name = CStr(ns_L)
                        DS.Surcharges(ns_L).IsSurface = False
                        DS.Surcharges(ns_L).WallIndex = 1
                        For iup = 0 To ip
                            ss = iup + 1
                            If side = -1 Then
                                Py = DS.StagesR(ss).SurfaceL(0).Y
                            ElseIf side = 1 Then
                                Py = DS.StagesR(ss).SurfaceR(0).Y
                            End If
                            ' This mirrors the LW branch of this pass: for a shared entry, end 0
                            ' keeps wall 0's values and end 1 always takes wall 1's. For example,
                            ' wall 0 with q=10 at elevation 5 and wall 1 with q=20 at elevation 4
                            ' give qZ = (10, 20) and Z = (5, 4).
                            If iHor_Common = ns_L Then
                            Else
                                DS.Surcharges(ns_L).Z(0, ss) = WSUR(iup).UH_Elev_RW
                                DS.Surcharges(ns_L).qZ(0, ss) = WSUR(iup).UH_Surch_RW
                            End If
                            DS.Surcharges(ns_L).Z(1, ss) = WSUR(iup).UH_Elev_RW
                            DS.Surcharges(ns_L).qZ(1, ss) = WSUR(iup).UH_Surch_RW
                            ' If end 0's intensity is zero, whether it was kept from wall 0 or
                            ' written here, both elevations drop to this wall's ground level.
                            If DS.Surcharges(ns_L).qZ(0, ss) = 0.0 Then
                                DS.Surcharges(ns_L).Z(0, ss) = Py : DS.Surcharges(ns_L).Z(1, ss) = Py
                            End If
                            DS.Surcharges(ns_L).qX(0, ss) = 0 : DS.Surcharges(ns_L).qX(1, ss) = 0
                            If WSUR(iup).UH_Surch_RW <> 0.0 Then
                                DS.Surcharges(ns_L).IsActive(ss) = True
                            Else
                                ' A stage that is unloaded here stays active on a shared entry if
                                ' wall 0 loaded it.
                                If ns_L <> iHor_Common Then DS.Surcharges(ns_L).IsActive(ss) = False
                            End If
                        Next
                        For iup = 1 To DS.Stages.GetUpperBound(0)
                            If DS.Surcharges(ns_L).IsActive(iup) Then
                                If side = -1 Then
                                    Py = DS.StagesR(iup).SurfaceL(0).Y
                                ElseIf side = 1 Then
                                    Py = DS.StagesR(iup).SurfaceR(0).Y
                                End If
                                If Py <> DS.Surcharges(ns_L).Z(0, iup) Then GoTo TURF_H_R_LW
                            End If
                        Next
                        DS.Surcharges(ns_L).IsSurface = True : DS.Surcharges(ns_L).IsFieldSurcharge = True
TURF_H_R_LW:
                        iup = iup
                    End If
                    If IsPresentQ_R Then
                        ' A DH strip on side 1 of wall 1 lies between the walls and reuses the
                        ' shared entry when wall 0 recorded one.
                        If side = 1 And iHor_Common >= 0 Then
                            ns_L = iHor_Common
                        Else
                            ns_L = ns_L + 1
                            ReDim Preserve DS.Surcharges(ns_L)
                            Redim_SurchargeNstages(DS.Surcharges(ns_L), ns)
                        End If
                        If side = -1 Then
                            ' On side -1 the strip lies outside wall 1, up to Xmax. On side 1 it
                            ' spans Xref to wall 1's X.
                            Px = DS.StagesR(0).SurfaceR(0).X : Px2 = Xmax
                            DS.Surcharges(ns_L).IsAtLeft = False
                        ElseIf side = 1 Then
                            Px = Xref : Px2 = DS.MyWall(1).X
                            DS.Surcharges(ns_L).IsAtLeft = True
                        End If
                        DS.Surcharges(ns_L).X(0) = Px : DS.Surcharges(ns_L).X(1) = Px2
                        DS.Surcharges(ns_L).Name = CStr(ns_L)
                        DS.Surcharges(ns_L).IsSurface = False
                        DS.Surcharges(ns_L).WallIndex = 1
                        For iup = 0 To ip
                            ss = iup + 1
                            If side = -1 Then
                                Py = DS.StagesR(ss).SurfaceR(0).Y
                            ElseIf side = 1 Then
                                Py = DS.StagesR(ss).SurfaceL(0).Y
                            End If
                            ' End 0 is written only for a new entry, and end 1 always takes wall
                            ' 1's values.
                            If ns_L = iHor_Common Then
                            Else
                                DS.Surcharges(ns_L).Z(0, ss) = WSUR(iup).DH_Elev_RW
                                DS.Surcharges(ns_L).qZ(0, ss) = WSUR(iup).DH_Surch_RW
                            End If
                            DS.Surcharges(ns_L).Z(1, ss) = WSUR(iup).DH_Elev_RW
                            DS.Surcharges(ns_L).qZ(1, ss) = WSUR(iup).DH_Surch_RW
                            ' Only Z(0) falls back to ground level here; Z(1) keeps the imported
                            ' elevation even when end 0 carries no load.
                            If DS.Surcharges(ns_L).qZ(0, ss) = 0.0 Then DS.Surcharges(ns_L).Z(0, ss) = Py
                            DS.Surcharges(ns_L).qX(0, ss) = 0 : DS.Surcharges(ns_L).qX(1, ss) = 0
                            If WSUR(iup).DH_Surch_RW <> 0.0 Then
                                DS.Surcharges(ns_L).IsActive(ss) = True
                            Else
                                If ns_L <> iHor_Common Then
                                    DS.Surcharges(ns_L).IsActive(ss) = False
                                End If
                            End If
                        Next
                        DS.Surcharges(ns_L).IsFieldSurcharge = True
                        ' The same surface test applies, against the ground line on the load's
                        ' side in StagesR.
                        For iup = 1 To DS.Stages.GetUpperBound(0)
                            If DS.Surcharges(ns_L).IsActive(iup) Then
                                If side = -1 Then
                                    Py = DS.StagesR(iup).SurfaceR(0).Y
                                ElseIf side = 1 Then
                                    Py = DS.StagesR(iup).SurfaceL(0).Y
                                End If
                                If Py <> DS.Surcharges(ns_L).Z(0, iup) Then GoTo TURF_Q_R_LW
                            End If
                        Next
                        DS.Surcharges(ns_L).IsSurface = True
TURF_Q_R_LW:
                        iup = iup
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
End Module
