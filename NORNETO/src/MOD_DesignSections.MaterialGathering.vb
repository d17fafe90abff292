' Keeps the shared Concrete, RebarSteel and Steel material lists in step with the structural
' elements that use them. Each GetMaterials_From routine builds a StructuralMaterial from every
' element's properties, looks for a matching list entry with IsSameMaterial, appends a new named
' entry when none matches, and stores the chosen position in the element's index fields.
' Examine_NewMaterials works the other way once the lists have been edited: it turns each
' element's stored index into the entry's new position through the index arrays, and for walls it
' also copies the material's properties back. Element arrays and material lists are changed in
' place.
Option Strict Off
Option Explicit On

Imports System
Imports System.Math
Imports NORNETO.MOD_Predesigns
Imports NORNETO.FormMain
Imports NORNETO.ModMain
Imports DeepX.CBIOS4NET
Imports NORNETO.MOD_Utility

Partial Module MOD_DesignSections

    ''' <summary>
    ''' Gives each wall three material indices: ConcMatIndex into Concrete, ConcSteelIndex into
    ''' RebarSteel and SteelMatIndex into Steel. Each list grows when the wall's values match no
    ''' existing entry, so later walls can match materials that earlier walls added.
    ''' </summary>
    Public Sub GetMaterials_FromWallSections(ByRef WL() As Wall)

        Dim MyMat As StructuralMaterial
        Dim NumMconc, NumMrebar, NumMsteel, i, j As Integer

        ' Errors while reading the upper bounds are ignored. An empty but allocated list gives -1,
        ' so its search loop is skipped and the first new entry lands at index 0.
        On Error Resume Next
        NumMconc = Concrete.GetUpperBound(0)
        NumMrebar = RebarSteel.GetUpperBound(0)
        NumMsteel = Steel.GetUpperBound(0)

        ' From here any error jumps to ENDSUB and ends the sub. Walls already processed keep the
        ' indices they were given, and later walls keep their old ones.
        On Error GoTo ENDSUB

        For i = 0 To WL.GetUpperBound(0)

            ResetMat(MyMat)
            With MyMat
                .Type = 1 'NO OTHER TYPES FOR WALLS NOW
                .Fc = WL(i).Fc
                .g = WL(i).gConc
                .E = WL(i).Econc
                .FcTP = WL(i).FcTP
            End With

            ' This is a linear search against the count read at entry plus any entries appended in
            ' this call, so the first matching entry wins.
            For j = 0 To NumMconc
                Dim Changed As Boolean = False
                If IsSameMaterial(Concrete(j), MyMat, Changed) Then
                    WL(i).ConcMatIndex = j
                    GoTo CONCR_SELECTED
                End If
            Next
            'DIDNT COLLECT, SO NEW MATERIAL HAS TO BE ADDED
            NumMconc += 1
            ' The count is advanced before ReDim Preserve so the new entry goes one past the
            ' current last index, and existing indices held by other elements stay valid.
            ReDim Preserve Concrete(NumMconc)
            Concrete(NumMconc) = MyMat
            ' The name is the rounded strength plus a suffix. For example, Fc = 4.12345 gives
            ' "4.12 Conc".
            Concrete(NumMconc).Name = Math.Round(MyMat.Fc, 2) & " Conc"
            WL(i).ConcMatIndex = NumMconc
CONCR_SELECTED:

            ' Rebar comes from FyRebar and structural steel from FySteel, both with Esteel. Rebar is
            ' Type 2; steel is Type 0 and also carries g and v = 0.3.
            ResetMat(MyMat)
            With MyMat
                .Type = 2 'steel
                .Ft(0) = WL(i).FyRebar
                .E = WL(i).Esteel
            End With

            ' The rebar search is separate from the concrete one, so a wall can match an existing
            ' concrete entry and still add a new rebar grade.
            For j = 0 To NumMrebar
                Dim Changed As Boolean = False
                If IsSameMaterial(RebarSteel(j), MyMat, Changed) Then
                    WL(i).ConcSteelIndex = j
                    GoTo REBAR_SELECTED
                End If
            Next
            'DIDNT COLLECT, SO NEW MATERIAL HAS TO BE ADDED
            NumMrebar += 1
            ReDim Preserve RebarSteel(NumMrebar)
            RebarSteel(NumMrebar) = MyMat
            RebarSteel(NumMrebar).Name = Math.Round(MyMat.Ft(0), 2) & " Grade"
            WL(i).ConcSteelIndex = NumMrebar
REBAR_SELECTED:

            ResetMat(MyMat)
            With MyMat
                .Type = 0 'steel
                .Ft(0) = WL(i).FySteel
                .g = WL(i).gSteel
                .E = WL(i).Esteel
                .v = 0.3
            End With
            ' The structural steel entry is compared with g and v set as well. Two walls with the
            ' same FySteel but different gSteel therefore end up with separate Steel entries.
            For j = 0 To NumMsteel
                Dim Changed As Boolean = False
                If IsSameMaterial(Steel(j), MyMat, Changed) Then
                    WL(i).SteelMatIndex = j
                    GoTo MSteel_SELECTED
                End If
            Next
            'DIDNT COLLECT, SO NEW MATERIAL HAS TO BE ADDED
            NumMsteel += 1
            ReDim Preserve Steel(NumMsteel)
            Steel(NumMsteel) = MyMat
            Steel(NumMsteel).Name = Math.Round(MyMat.Ft(0), 2) & " Grade"
            WL(i).SteelMatIndex = NumMsteel
MSteel_SELECTED:

        Next i

' Reached after the last wall or on any error, and no error is reported to the caller.
ENDSUB:
    End Sub

    ''' <summary>
    ''' Matches tieback grout to Concrete and tendon steel to RebarSteel, storing the positions in
    ''' ConcMatIndex and RebarMatIndex. The Steel list is not changed here.
    ''' </summary>
    Public Sub GetMaterials_FromTiebacks(ByRef TB() As Tieback)

        Dim MyMat As StructuralMaterial
        Dim NumMconc, NumMrebar, NumMsteel, i, j As Integer
        On Error Resume Next
        NumMconc = Concrete.GetUpperBound(0)
        NumMrebar = RebarSteel.GetUpperBound(0)
        NumMsteel = Steel.GetUpperBound(0)

        On Error GoTo ENDSUB

        For i = 0 To TB.GetUpperBound(0)

            ResetMat(MyMat)
            With MyMat
                .Type = 1 'NO OTHER TYPES FOR WALLS NOW
                .Fc = TB(i).Fc
                ' Only Fc and Efix are set. g and FcTP come from each candidate during the search
                ' below.
                .E = TB(i).Efix 'NOT GOING TO CHECK GAMMA OR TPL
            End With

            ' Before each comparison the candidate's g and FcTP are copied into MyMat, so those
            ' two fields always agree with the entry being tested. When nothing matches, the new
            ' entry keeps the values from the last candidate tried, or the reset values if the
            ' list was empty.
            For j = 0 To NumMconc
                'TAKE OUT THESE PARAMETERS TO BE CHECKED FOR PREVIOUS DEFINED CRITERIA
                'SINCE E IS ALL THAT MATTERS FOR GROUTING
                MyMat.g = Concrete(j).g
                MyMat.FcTP = Concrete(j).FcTP
                Dim Changed As Boolean = False
                If IsSameMaterial(Concrete(j), MyMat, Changed) Then
                    TB(i).ConcMatIndex = j
                    GoTo CONCR_SELECTED
                End If
            Next
            'DIDNT COLLECT, SO NEW MATERIAL HAS TO BE ADDED
            NumMconc += 1
            ReDim Preserve Concrete(NumMconc)
            Concrete(NumMconc) = MyMat
            ' Entries added here get the " Grout" suffix, while walls use " Conc". The name does
            ' not affect later matching unless IsSameMaterial compares names.
            Concrete(NumMconc).Name = Math.Round(MyMat.Fc, 2) & " Grout"
            TB(i).ConcMatIndex = NumMconc
CONCR_SELECTED:

            ResetMat(MyMat)
            With MyMat
                .Type = 2 'steel
                .Ft(0) = TB(i).Fy
                ' Tendon yield goes into both Ft(0) and Fb, and E is taken from Efree, not Efix.
                .Fb = TB(i).Fy
                .E = TB(i).Efree
                .v = 0.3
            End With

            For j = 0 To NumMrebar
                Dim Changed As Boolean = False
                If IsSameMaterial(RebarSteel(j), MyMat, Changed) Then
                    TB(i).RebarMatIndex = j
                    GoTo REBAR_SELECTED
                End If
            Next
            'DIDNT COLLECT, SO NEW MATERIAL HAS TO BE ADDED
            NumMrebar += 1
            ReDim Preserve RebarSteel(NumMrebar)
            RebarSteel(NumMrebar) = MyMat
            RebarSteel(NumMrebar).Name = Math.Round(MyMat.Ft(0), 2) & " Grade"
            TB(i).RebarMatIndex = NumMrebar
REBAR_SELECTED:
        Next i

ENDSUB:
    End Sub

    ''' <summary>
    ''' Matches each strut to an entry in the Steel list and stores it in SteelMatIndex. The
    ''' parameter is named TB but holds struts.
    ''' </summary>
    Public Sub GetMaterials_FromStruts(ByRef TB() As Strut)

        Dim MyMat As StructuralMaterial
        Dim NumMsteel, i, j As Integer
        On Error Resume Next
        NumMsteel = Steel.GetUpperBound(0)

        On Error GoTo ENDSUB

        For i = 0 To TB.GetUpperBound(0)

            ResetMat(MyMat)
            With MyMat
                .Type = 0
                .Ft(0) = TB(i).Fy
                .E = TB(i).E
                .v = 0.3 'NOT GOING TO CHECK GAMMA OR TPL
            End With

            ' g is borrowed from each candidate in turn, so only Type, Ft(0), E and v can make a
            ' strut differ from an existing steel entry.
            For j = 0 To NumMsteel
                'TAKE OUT THESE PARAMETERS TO BE CHECKED FOR PREVIOUS DEFINED CRITERIA
                'SINCE E IS ALL THAT MATTERS FOR STRUTS
                MyMat.g = Steel(j).g
                Dim Changed As Boolean = False
                If IsSameMaterial(Steel(j), MyMat, Changed) Then
                    TB(i).SteelMatIndex = j
                    GoTo STEEL_SELECTED
                End If
            Next
            'DIDNT COLLECT, SO NEW MATERIAL HAS TO BE ADDED
            NumMsteel += 1
            ReDim Preserve Steel(NumMsteel)
            Steel(NumMsteel) = MyMat
            Steel(NumMsteel).Name = Math.Round(MyMat.Ft(0), 2) & " Grade"
            TB(i).SteelMatIndex = NumMsteel
STEEL_SELECTED:
        Next i

ENDSUB:
    End Sub

    ''' <summary>
    ''' Matches slab concrete to Concrete and slab reinforcement to RebarSteel. Concrete is compared
    ''' on Fc and E, and rebar only on Fy and v.
    ''' </summary>
    Public Sub GetMaterials_FromSlabs(ByRef TB() As Slab)

        Dim MyMat As StructuralMaterial
        Dim NumMconc, NumMrebar, i, j As Integer
        On Error Resume Next
        NumMconc = Concrete.GetUpperBound(0)
        NumMrebar = RebarSteel.GetUpperBound(0)

        On Error GoTo ENDSUB

        For i = 0 To TB.GetUpperBound(0)

            ResetMat(MyMat)
            With MyMat
                .Type = 1 'NO OTHER TYPES FOR WALLS NOW
                .Fc = TB(i).Fc
                .E = TB(i).E
            End With

            ' As for tiebacks, g and FcTP follow the candidate, so a new slab entry inherits them
            ' from the last Concrete entry examined.
            For j = 0 To NumMconc
                'TAKE OUT THESE PARAMETERS TO BE CHECKED FOR PREVIOUS DEFINED CRITERIA
                'SINCE E IS ALL THAT MATTERS FOR GROUTING
                MyMat.g = Concrete(j).g
                MyMat.FcTP = Concrete(j).FcTP
                Dim Changed As Boolean = False
                If IsSameMaterial(Concrete(j), MyMat, Changed) Then
                    TB(i).ConcMatIndex = j
                    GoTo CONCR_SELECTED
                End If
            Next
            'DIDNT COLLECT, SO NEW MATERIAL HAS TO BE ADDED
            NumMconc += 1
            ReDim Preserve Concrete(NumMconc)
            Concrete(NumMconc) = MyMat
            ' Slab concrete that matches no entry is named with the " Grout" suffix, the same as
            ' tieback grout.
            Concrete(NumMconc).Name = Math.Round(MyMat.Fc, 2) & " Grout"
            TB(i).ConcMatIndex = NumMconc
CONCR_SELECTED:

            ResetMat(MyMat)
            With MyMat
                .Type = 2 'steel
                .Ft(0) = TB(i).Fy
                .v = 0.3
            End With

            ' The candidate's E is copied before each comparison, so rebar of any stiffness
            ' matches when the other fields agree. A new entry keeps the E of the last candidate,
            ' or the reset value if RebarSteel was empty.
            For j = 0 To NumMrebar
                MyMat.E = RebarSteel(j).E
                Dim Changed As Boolean = False
                If IsSameMaterial(RebarSteel(j), MyMat, Changed) Then
                    TB(i).RebarMatIndex = j
                    GoTo REBAR_SELECTED
                End If
            Next
            'DIDNT COLLECT, SO NEW MATERIAL HAS TO BE ADDED
            NumMrebar += 1
            ReDim Preserve RebarSteel(NumMrebar)
            RebarSteel(NumMrebar) = MyMat
            RebarSteel(NumMrebar).Name = Math.Round(MyMat.Ft(0), 2) & " Grade"
            TB(i).RebarMatIndex = NumMrebar
REBAR_SELECTED:
        Next i

ENDSUB:
    End Sub

    ''' <summary>
    ''' Assigns wale sections their concrete, rebar and structural steel indices. A zero strength
    ''' means "use the first entry of the list" and does no search. I_AM_HERE only carries the found
    ''' index into the element.
    ''' </summary>
    Public Sub GetMaterials_FromWales(ByRef TB() As WaleSection)

        Dim MyMat As StructuralMaterial
        Dim NumMconc, NumMrebar, NumMsteel, i, j, I_AM_HERE As Integer

        On Error Resume Next
        NumMconc = Concrete.GetUpperBound(0)
        NumMrebar = RebarSteel.GetUpperBound(0)
        NumMsteel = Steel.GetUpperBound(0)

        On Error GoTo ENDSUB

        For i = 0 To TB.GetUpperBound(0)

            ResetMat(MyMat)
            With MyMat
                .Type = 1 'NO OTHER TYPES FOR WALLS NOW
                .Fc = TB(i).Fc
            End With

            ' Zero Fc selects Concrete(0) directly, so this path needs Concrete to hold at least
            ' one entry. Otherwise the error handler ends the sub. The value written into MyMat.Fc
            ' is discarded by the next ResetMat.
            If MyMat.Fc = 0.0# Then
                MyMat.Fc = Concrete(0).Fc
                TB(i).ConcMatIndex = 0
            Else
                ' For concrete, g, FcTP and E all follow the candidate, so a wale matches purely
                ' on Fc and Type.
                For j = 0 To NumMconc
                    MyMat.g = Concrete(j).g
                    MyMat.FcTP = Concrete(j).FcTP
                    MyMat.E = Concrete(j).E
                    Dim Changed As Boolean = False
                    If IsSameMaterial(Concrete(j), MyMat, Changed) Then
                        I_AM_HERE = j
                        TB(i).ConcMatIndex = I_AM_HERE
                        GoTo Concr_SELECTED
                    End If
                Next
                'DIDNT COLLECT, SO NEW MATERIAL HAS TO BE ADDED
                NumMconc += 1
                ReDim Preserve Concrete(NumMconc)
                Concrete(NumMconc) = MyMat
                Concrete(NumMconc).Name = Math.Round(MyMat.Fc, 2) & " Conc"
                TB(i).ConcMatIndex = NumMconc
            End If
Concr_SELECTED:

            ResetMat(MyMat)
            With MyMat
                .Type = 2 'steel
                .Ft(0) = TB(i).FyRebar
            End With
            ' The same zero-means-first-entry rule applies to FyRebar with RebarSteel(0).
            If MyMat.Ft(0) = 0.0# Then
                MyMat.Ft(0) = RebarSteel(0).Ft(0)
                TB(i).RebarMatIndex = 0
            Else
                For j = 0 To NumMrebar
                    MyMat.E = RebarSteel(j).E
                    Dim Changed As Boolean = False
                    If IsSameMaterial(RebarSteel(j), MyMat, Changed) Then
                        I_AM_HERE = j
                        TB(i).RebarMatIndex = I_AM_HERE
                        GoTo REBAR_SELECTED
                    End If
                Next
                'DIDNT COLLECT, SO NEW MATERIAL HAS TO BE ADDED
                NumMrebar += 1
                ReDim Preserve RebarSteel(NumMrebar)
                RebarSteel(NumMrebar) = MyMat
                RebarSteel(NumMrebar).Name = Math.Round(MyMat.Ft(0), 2) & " Grade"
                TB(i).RebarMatIndex = NumMrebar
            End If
REBAR_SELECTED:
            ' No ResetMat runs before the steel block, so MyMat still holds the rebar settings
            ' apart from the Type, Ft(0) and v set here. The g and E fields are then taken from
            ' each Steel candidate in the loop.
            MyMat.Type = 0
            MyMat.Ft(0) = TB(i).FySteel
            MyMat.v = 0.3
            ' A zero FySteel selects Steel(0) and skips the search and the STEEL_SELECTED label,
            ' which sits inside the Else branch.
            If MyMat.Ft(0) = 0.0# Then
                MyMat.Ft(0) = Steel(0).Ft(0)
                TB(i).SteelMatIndex = 0
            Else

                For j = 0 To NumMsteel
                    MyMat.g = Steel(j).g
                    MyMat.E = Steel(j).E
                    Dim Changed As Boolean = False
                    If IsSameMaterial(Steel(j), MyMat, Changed) Then
                        I_AM_HERE = j
                        TB(i).SteelMatIndex = I_AM_HERE
                        GoTo STEEL_SELECTED
                    End If
                Next
                'DIDNT COLLECT, SO NEW MATERIAL HAS TO BE ADDED
                NumMsteel += 1
                ReDim Preserve Steel(NumMsteel)
                Steel(NumMsteel) = MyMat
                Steel(NumMsteel).Name = Math.Round(MyMat.Ft(0), 2) & " Grade"
                TB(i).SteelMatIndex = NumMsteel
STEEL_SELECTED:

            End If
        Next i

ENDSUB:
    End Sub

    ''' <summary>
    ''' Remaps material indices for every kind of element after the material lists have been edited.
    ''' MSindex, MCindex, MRindex, MUindex and MWindex are passed to the PassMaterialChanges
    ''' routines for steel, concrete, rebar, user and wood materials. BLDG is accepted but not used
    ''' here.
    ''' </summary>
    Public Sub Examine_NewMaterials(ByRef MSindex() As Integer, ByRef MCindex() As Integer, ByRef MRindex() As Integer, ByRef MUindex() As Integer, ByRef DS() As DesignSection, ByRef BLDG() As Building,
                                    ByRef SLB() As Slab, ByRef STR() As Strut, ByRef TB() As Tieback, ByRef WL() As Wall, ByRef RT() As RT_Wall, ByRef WaleSec() As WaleSection,
                                    ByRef Msteel() As StructuralMaterial, ByRef Mconc() As StructuralMaterial, ByRef Mrebar() As StructuralMaterial, ByRef Muser() As StructuralMaterial,
                                ByRef MyI As ProjectInformation, ByRef Mwood() As StructuralMaterial, ByRef MWindex() As Integer)

        Dim i As Integer

        ' Each element group runs in its own Try, so an unallocated array or a failure in one
        ' group skips the rest of that group only. The groups after it still run.
        Try
            For i = 0 To WL.GetUpperBound(0)
                PassMaterialChanges_ToWall(MSindex, MCindex, MRindex, MUindex, WL(i), Msteel, Mconc, Mrebar, Muser)
            Next
        Catch ex As Exception
        End Try
        Try
            For i = 0 To RT.GetUpperBound(0)
                PassMaterialChanges_ToRTwall(MCindex, MRindex, RT(i), Mconc, Mrebar)
            Next
        Catch ex As Exception
        End Try
        Try
            For i = 0 To STR.GetUpperBound(0)
                PassMaterialChanges_ToStrut(MSindex, MCindex, STR(i), Msteel, Mconc)
            Next
        Catch ex As Exception
        End Try
        Try
            For i = 0 To TB.GetUpperBound(0)
                ' Every tieback receives the steel code selected by DS(0).MySupportSteelCodeULT,
                ' so DS must hold at least one section or the whole tieback group is skipped.
                PassMaterialChanges_ToTiebacks(MCindex, MRindex, TB(i), Mconc, Mrebar, MyI, SteelCodes(DS(0).MySupportSteelCodeULT)) 'ASSUMED TIEBACK WALES ARE SAME MATERIAL AS MAIN WALES FOR NOW
            Next
        Catch ex As Exception
        End Try
        Try
            For i = 0 To SLB.GetUpperBound(0)
                PassMaterialChanges_ToSlabs(MCindex, MRindex, SLB(i), Mconc, Mrebar)
            Next
        Catch ex As Exception
        End Try
        Try
            For i = 0 To DS.GetUpperBound(0)
                PassMaterialChanges_ToDS(MSindex, MCindex, MRindex, MUindex, DS(i), Msteel, Mconc, Mrebar, Muser)
            Next
        Catch ex As Exception
        End Try
        Try
            ' Runs after the per-section pass so that the design section array has already been
            ' remapped.
            PassMaterialChanges_ToDesignSectionMatChanges(DS, MSindex, MCindex, MRindex, MUindex)
        Catch ex As Exception
        End Try
        Try
            ' TimberLaggingSections and ConcreteLaggingSections are module-level arrays rather
            ' than parameters. Concrete lagging is remapped through the slab routine via its
            ' MySlab member.
            For i = 0 To TimberLaggingSections.GetUpperBound(0)
                PassMaterialChanges_ToTimberLagging(MWindex, TimberLaggingSections(i), Mwood)
            Next
        Catch ex As Exception
        End Try
        Try
            For i = 0 To ConcreteLaggingSections.GetUpperBound(0)
                PassMaterialChanges_ToSlabs(MCindex, MRindex, ConcreteLaggingSections(i).MySlab, Mconc, Mrebar)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' For each material kind, searches the index array for the entry whose value equals the wall's
    ''' stored index, and uses that entry's position as the new index. For example, with MSindex =
    ''' {2, 0, 5} and SteelMatIndex = 5 the new index is 2, and the wall takes E, Ft(0) and g from
    ''' Msteel(2).
    ''' </summary>
    Public Sub PassMaterialChanges_ToWall(ByRef MSindex() As Integer, ByRef MCindex() As Integer, ByRef MRindex() As Integer, ByRef MUindex() As Integer, ByRef W As Wall, ByRef Msteel() As StructuralMaterial,
            ByRef Mconc() As StructuralMaterial, ByRef Mrebar() As StructuralMaterial, ByRef Muser() As StructuralMaterial)

        Dim loc, i, j As Integer
        loc = -1
        Try
            For i = 0 To MSindex.GetUpperBound(0)
                If MSindex(i) = W.SteelMatIndex Then
                    loc = i
                    GoTo PASSED1
                End If
            Next
            ' No entry holds the old index, so the wall falls back to material 0. An unallocated
            ' index array does the same through the Catch.
            loc = 0
        Catch ex As Exception
            loc = 0
        End Try
PASSED1:
        ' These lines run after the fallback, so Msteel must have an entry at the resolved
        ' position for the copies to succeed.
        W.SteelMatIndex = loc
        W.Esteel = Msteel(loc).E
        W.FySteel = Msteel(loc).Ft(0)
        W.gSteel = Msteel(loc).g
        W.Beam.Fy = W.FySteel
        W.Beam.E = W.Esteel

        loc = -1
        Try
            For i = 0 To MCindex.GetUpperBound(0)
                If MCindex(i) = W.ConcMatIndex Then
                    loc = i
                    GoTo PASSED2
                End If
            Next
            loc = 0
        Catch ex As Exception
            loc = 0
        End Try
PASSED2:
        W.ConcMatIndex = loc
        W.Econc = Mconc(loc).E
        W.Fc = Mconc(loc).Fc
        W.gConc = Mconc(loc).g
        W.FcTP = Mconc(loc).FcTP
        ' Only the first diaphragm receives the concrete strength. Other Diaphragm entries are
        ' left unchanged.
        W.Diaphragm(0).Fc = Mconc(loc).Fc
        W.Beam.Fy = W.FySteel
        W.Beam.E = W.Esteel

        loc = -1
        Try
            For i = 0 To MRindex.GetUpperBound(0)
                If MRindex(i) = W.ConcSteelIndex Then
                    loc = i
                    GoTo PASSED3
                End If
            Next
            loc = 0
        Catch ex As Exception
            loc = 0
        End Try
PASSED3:
        W.ConcSteelIndex = loc
        ' Only the rebar yield is copied, into the first diaphragm. The wall keeps no rebar
        ' property of its own here.
        W.Diaphragm(0).Fy = Mrebar(loc).Ft(0)

        Try
            ' Each user beam is remapped through MUindex on its own, with the same fallback to 0.
            ' The outer Try skips all of them when UserBeams is not allocated.
            For j = 0 To W.UserBeams.GetUpperBound(0)
                loc = -1
                Try
                    For i = 0 To MUindex.GetUpperBound(0)
                        If MUindex(i) = W.UserBeams(j).UserMatIndex Then
                            loc = i
                            GoTo PASSED31
                        End If
                    Next
                    loc = 0
                Catch ex As Exception
                    loc = 0
                End Try
PASSED31:
                W.UserBeams(j).UserMatIndex = loc
                W.UserBeams(j).E = Muser(loc).E
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Retaining walls have only their concrete and rebar indices remapped, with the same search
    ''' and fallback to 0 as for walls. No material properties are copied, so Mconc and Mrebar are
    ''' not read.
    ''' </summary>
    Public Sub PassMaterialChanges_ToRTwall(ByRef MCindex() As Integer, ByRef MRindex() As Integer, ByRef W As RT_Wall, ByRef Mconc() As StructuralMaterial,
                                             ByRef Mrebar() As StructuralMaterial)

        Dim loc, i As Integer
        loc = -1
        Try
            For i = 0 To MCindex.GetUpperBound(0)
                If MCindex(i) = W.ConcMatIndex Then
                    loc = i
                    GoTo Passed21
                End If
            Next
            loc = 0
        Catch ex As Exception
            loc = 0
        End Try
Passed21:
        W.ConcMatIndex = loc
        loc = -1
        Try
            For i = 0 To MRindex.GetUpperBound(0)
                If MRindex(i) = W.ConcSteelIndex Then
                    loc = i
                    GoTo Passed22
                End If
            Next
            loc = 0
        Catch ex As Exception
            loc = 0
        End Try
Passed22:
        W.ConcSteelIndex = loc

    End Sub

End Module
