' Builds readable wall descriptions for reports, and gathers the walls and materials of the design
' sections into shared arrays. RETURN_WallStringSTR picks a title line from the wall type, then
' adds a line of section and strength data in default or project units.
' DesignSections_WallsToWallSections walks every wall of every design section. It appends gravity
' walls (type 7) to the retaining-wall array and all others to the wall array, and writes index
' links back so each section can find its copy. GetMaterials_FromDS merges matching concrete,
' rebar, beam steel and user-beam materials into the module-level material arrays and stores the
' matching index on each wall.
Imports NORNETO.MODcorrelation
Imports System.Math
Imports NORNETO.DEEPEX
Imports CBios4NET
Imports NORNETO.MOD_Materials

Partial Module MOD_DesignSections


    ''' <returns>Returns the Wall description as String</returns>
    Public Function RETURN_WallStringSTR(ByRef MyWL As Wall, ByRef DIV As String, ByRef MyU As Integer, ByRef MyI As ProjectInformation, ByRef DS As DesignSection, ByRef Windex As Integer, ByRef UseShortVersionB As Boolean) As String
        Dim MyStr As String
        ' These default unit labels stay in use unless MyU is 2 or more; in that case the
        ' project's own unit strings replace them below.
        Dim Sxxunits As String = "in3"
        Dim FyUnits As String = "ksi"
        Dim DUnits As String = "in"
        Dim LUnit As String = "ft"
        Dim UseK As Boolean
        Dim kCar As String
        Dim UnitConc As String
        UnitConc = "kcf"
        kCar = ""
        ' The prefix character comes from the first entry of the module-level DesignSections,
        ' whatever DS is passed. A SizeStandard other than 1 gives "k" and 1 gives an apostrophe,
        ' so a label reads "Fyk" or "Fy'".
        If DesignSections(0).SizeStandard <> 1 Then
            UseK = True
        End If
        If UseK Then
            kCar = "k"
        Else
            kCar = "'"
        End If

        If MyU >= 2 Then
            Sxxunits = MyI.UnitSxx
            FyUnits = MyI.UnitFy
            DUnits = MyI.UnitD
            UnitConc = MyI.UnitgMat
            LUnit = MyI.UnitL
        End If

        ' First pass: the title line. UseShortVersionB swaps in abbreviations for types 0, 1, 4, 5
        ' and 7; types 2, 3 and 6 have no short form. A WallType outside 0 to 7 leaves MyStr
        ' unset, so the result then starts with the newline.
        Select Case MyWL.WallType
            Case 0
                MyStr = "Soldier pile & timber lagging"
                If UseShortVersionB Then
                    MyStr = "Soldier Pile-Lagging"
                End If
                ' For a type 0 wall with reinforcement, the long form adds a suffix to the title
                ' while the short form replaces the whole title. For example, short and reinforced
                ' and not plain gives "Reinf. Conc. Piles (lag.)".
                If MyWL.UseReinforcement Then 'Reinforced concrete
                    If Not UseShortVersionB Then
                        If Not MyWL.UsePlainConcrete Then
                            MyStr += ": Reinforced concrete piles"
                        Else 'Plain concrete
                            MyStr += ": Plain concrete piles, soil mix."
                        End If
                    Else
                        If Not MyWL.UsePlainConcrete Then
                            MyStr = "Reinf. Conc. Piles (lag.)"
                        Else 'Plain concrete
                            MyStr = "Plain Conc. Piles (soil mix)"
                        End If
                    End If
                End If
            Case 1
                MyStr = "Steel sheet piling"
                If UseShortVersionB Then
                    MyStr = "Steel Sheets"
                End If
            Case 2
                MyStr = "Secant pile wall"
                If MyWL.UseReinforcement Then 'Piles have reinforcement
                    If Not MyWL.UsePlainConcrete Then
                        MyStr += ": Reinforced intesecting concrete piles (alternating)"
                    Else 'Plain concrete
                        MyStr += ": Plain intesecting concrete piles, soil mix."
                    End If
                End If
            Case 3
                MyStr = "Tangent pile wall"
                If MyWL.UseReinforcement Then
                    If Not MyWL.UsePlainConcrete Then
                        MyStr += ": Reinforced concrete piles"
                    Else 'Plain concrete
                        MyStr += ": Plain concrete piles, soil mix."
                    End If
                End If
            Case 4
                MyStr = "Diaphragm wall (US: slurry wall)"
                If UseShortVersionB Then
                    MyStr = "Diaphragm"
                End If
            Case 5
                MyStr = "Soldier pile and tremied concrete (SPTC) wall"
                If UseShortVersionB Then
                    MyStr = "SPTC Wall"
                End If
            Case 6
                MyStr = "Custom"
            Case 7
                MyStr = "Gravity Retaining Wall"
                If UseShortVersionB Then
                    MyStr = "Gravity"
                End If
        End Select
        ' The newline splits the result into a title line and a data line, which report code can
        ' show as two rows.
        MyStr += vbNewLine
        ' Second pass: the data line. Piles without reinforcement show the steel beam. Reinforced
        ' piles show the diameter and rebar count of Diaphragm(0). Plain concrete piles show the
        ' tensile strength as a percentage. Only element 0 of Diaphragm, NRtop and RTop is read.
        Select Case MyWL.WallType
            Case 0
                If Not MyWL.UseReinforcement Then
                    ' Values are rounded to two decimals. For example, Sxx 64.6789 and S 8 give
                    ' "Sxx= 64.68 in3, @8 ft O.C." with default units.
                    MyStr += "Pile: " + MyWL.Beam.DES + ", Sxx= " + CStr(Round(MyWL.Beam.Sxx, 2)) + " " + Sxxunits + ", @" + CStr(Round(MyWL.S, 2)) + " " + LUnit + " O.C." + vbNewLine
                    MyStr += "Fy" + kCar + "Beam = " + CStr(Round(MyWL.FySteel, 2)) + " " + FyUnits
                Else
                    If Not MyWL.UsePlainConcrete Then 'Reinforced concrete
                        MyStr += "Pile Diam: " + CStr(Round(MyWL.Diaphragm(0).D, 2)) + " " + DUnits + ", " + CStr(Round(MyWL.Diaphragm(0).NRtop(0), 2)) + " Rebars " + MyWL.Diaphragm(0).RTop(0).Name + ", @" + CStr(Round(MyWL.S, 2)) + " " + LUnit + " O.C." + vbNewLine
                        MyStr += "Fy" + kCar + "Rebars = " + CStr(Round(MyWL.FyRebar, 2)) + " " + FyUnits + ", Fc" + kCar + "= " + CStr(Round(MyWL.Fc, 2)) + FyUnits
                    Else 'Plain concrete
                        MyStr += "Pile Diam: " + CStr(Round(MyWL.Diaphragm(0).D, 2)) + " " + DUnits + ", " + "@" + CStr(Round(MyWL.S, 2)) + " " + LUnit + " O.C." + vbNewLine
                        ' FcTP is printed as a percentage of Fc, not as a stress. The Fc value
                        ' that follows is joined to its unit with no space.
                        MyStr += "Ft" + kCar + " = " + CStr(Round(MyWL.FcTP, 2)) + "% of " + "Fc" + kCar + "' " + ", Fc" + kCar + "= " + CStr(Round(MyWL.Fc, 2)) + FyUnits
                    End If
                End If
            Case 1
                ' Sheet section modulus is per unit wall length, so the unit is built as Sxx units
                ' over the length unit, e.g. "in3/ft".
                MyStr += "DES: " + MyWL.Sheet.Designation + ", Sxx= " + CStr(Round(MyWL.Sheet.Sxx, 2)) + " " + Sxxunits + "/" + LUnit + vbNewLine
                MyStr += "Fy" + kCar + "Sheet = " + CStr(Round(MyWL.FySteel, 2)) + " " + FyUnits
            Case 2
                If Not MyWL.UseReinforcement Then
                    MyStr += "Pile: " + MyWL.Beam.DES + ", Sxx= " + CStr(Round(MyWL.Beam.Sxx, 2)) + " " + Sxxunits + ", @" + CStr(Round(MyWL.S, 2)) + " " + LUnit + " O.C." + vbNewLine
                    MyStr += "Fy" + kCar + "Beam = " + CStr(Round(MyWL.FySteel, 2)) + " " + FyUnits + ", Fc" + kCar + "= " + CStr(Round(MyWL.Fc, 2)) + FyUnits
                Else
                    If Not MyWL.UsePlainConcrete Then 'Reinforced concrete
                        MyStr += "Pile Diam: " + CStr(Round(MyWL.Diaphragm(0).D, 2)) + " " + DUnits + ", " + CStr(Round(MyWL.Diaphragm(0).NRtop(0), 2)) + " Rebars " + MyWL.Diaphragm(0).RTop(0).Name + ", @" + CStr(Round(MyWL.S, 2)) + " " + LUnit + " O.C." + vbNewLine
                        MyStr += "Fy" + kCar + "Rebars = " + CStr(Round(MyWL.FyRebar, 2)) + " " + FyUnits + ", Fc" + kCar + "= " + CStr(Round(MyWL.Fc, 2)) + FyUnits
                    Else 'Plain concrete
                        MyStr += "Pile Diam: " + CStr(Round(MyWL.Diaphragm(0).D, 2)) + " " + DUnits + ", " + "@" + CStr(Round(MyWL.S, 2)) + " " + LUnit + " O.C." + vbNewLine
                        MyStr += "Ft" + kCar + " = " + CStr(Round(MyWL.FcTP, 2)) + "% of " + "Fc" + kCar + "' , " + "Fc" + kCar + "'= " + CStr(Round(MyWL.Fc, 2)) + FyUnits
                    End If
                End If
            Case 3
                If Not MyWL.UseReinforcement Then
                    MyStr += "Pile: " + MyWL.Beam.DES + ", Sxx= " + CStr(Round(MyWL.Beam.Sxx, 2)) + " " + Sxxunits + ", @" + CStr(Round(MyWL.S, 2)) + " " + LUnit + " O.C." + vbNewLine
                    MyStr += "Fy" + kCar + "Beam = " + CStr(Round(MyWL.FySteel, 2)) + " " + FyUnits + ", Fc" + kCar + "'= " + CStr(Round(MyWL.Fc, 2)) + FyUnits
                Else
                    If Not MyWL.UsePlainConcrete Then 'Reinforced concrete
                        MyStr += "Pile Diam: " + CStr(Round(MyWL.Diaphragm(0).D, 2)) + " " + DUnits + ", " + CStr(Round(MyWL.Diaphragm(0).NRtop(0), 2)) + " Rebars " + MyWL.Diaphragm(0).RTop(0).Name + ", @" + CStr(Round(MyWL.S, 2)) + " " + LUnit + " O.C." + vbNewLine
                        MyStr += "Fy" + kCar + "Rebars = " + CStr(Round(MyWL.FyRebar, 2)) + " " + FyUnits + ", Fc" + kCar + "= " + CStr(Round(MyWL.Fc, 2)) + FyUnits
                    Else 'Plain concrete
                        MyStr += "Pile Diam: " + CStr(Round(MyWL.Diaphragm(0).D, 2)) + " " + DUnits + ", " + "@" + CStr(Round(MyWL.S, 2)) + " " + LUnit + " O.C." + vbNewLine
                        MyStr += "Ft" + kCar + " = " + CStr(Round(MyWL.FcTP, 2)) + "% of " + "Fc" + kCar + "' " + ", Fc" + kCar + "= " + CStr(Round(MyWL.Fc, 2)) + FyUnits
                    End If
                End If
            Case 4
                If Not UseShortVersionB Then
                    ' A diaphragm wall lists both faces. NRtop and RTop are labelled L, NRbot and
                    ' RBot are labelled R, and both are given per spacing S. The short version
                    ' below drops the word "Rebars" from each face.
                    MyStr += "Thick: " + CStr(Round(MyWL.Diaphragm(0).D, 2)) + " " + DUnits + ", " + CStr(Round(MyWL.Diaphragm(0).NRtop(0), 2)) + " L-Rebars " + MyWL.Diaphragm(0).RTop(0).Name + ", " + CStr(Round(MyWL.Diaphragm(0).NRbot(0), 2)) + " R-Rebars " + MyWL.Diaphragm(0).RBot(0).Name + "/" + CStr(Round(MyWL.S, 2)) + " " + LUnit + vbNewLine
                    MyStr += "Fy" + kCar + "Rebars = " + CStr(Round(MyWL.FyRebar, 2)) + " " + FyUnits + ", Fc" + kCar + "= " + CStr(Round(MyWL.Fc, 2)) + FyUnits
                Else
                    MyStr += "Thick: " + CStr(Round(MyWL.Diaphragm(0).D, 2)) + " " + DUnits + ", " + CStr(Round(MyWL.Diaphragm(0).NRtop(0), 2)) + " L-" + MyWL.Diaphragm(0).RTop(0).Name + ", " + CStr(Round(MyWL.Diaphragm(0).NRbot(0), 2)) + " R-" + MyWL.Diaphragm(0).RBot(0).Name + "/" + CStr(Round(MyWL.S, 2)) + " " + LUnit + vbNewLine
                    MyStr += "Fy" + kCar + "Rebars = " + CStr(Round(MyWL.FyRebar, 2)) + " " + FyUnits + ", Fc" + kCar + "= " + CStr(Round(MyWL.Fc, 2)) + FyUnits
                End If
            Case 5
                ' Type 5 always shows the steel beam and concrete strength, whatever the
                ' reinforcement flags say.
                MyStr += "Pile: " + MyWL.Beam.DES + ", Sxx= " + CStr(Round(MyWL.Beam.Sxx, 2)) + " " + Sxxunits + ", @" + CStr(Round(MyWL.S, 2)) + " " + LUnit + " O.C." + vbNewLine
                MyStr += "Fy" + kCar + "Beam = " + CStr(Round(MyWL.FySteel, 2)) + " " + FyUnits + ", Fc" + kCar + "= " + CStr(Round(MyWL.Fc, 2)) + FyUnits
            ' Custom walls add nothing here, so their result is just "Custom" plus a newline.
            Case 6
                'nothing for now
            Case 7
                ' Concrete density is rounded to three decimals, unlike the two used for
                ' strengths, since unit weights such as 0.15 kcf are small numbers.
                MyStr += "Concrete density: " + CStr(Round(MyWL.gConc, 3)) + " " + UnitConc + ", Fy" + kCar + "Rebars = " + CStr(Round(MyWL.FyRebar, 2)) + " " + FyUnits + ", Fc" + kCar + "'= " + CStr(Round(MyWL.Fc, 2)) + FyUnits
        End Select
        Return MyStr
    End Function

    ''' <summary>
    ''' Creates arrays of wall and RT_wall sections to use for design. (for now: DS(0).Mywall.COunt only member)
    ''' WITH the assumption there are no duplicate sections in the DESIGN SECTIONS!
    ''' </summary>
    ''' <param name="DS"></param>
    ''' <param name="Wsec"></param>
    ''' <param name="RTsec"></param>
    Sub DesignSections_WallsToWallSections(ByRef DS() As DesignSection, ByRef Wsec() As Wall, ByRef RTsec() As RT_Wall)

        Dim ds_index, ws_index As Integer
        Dim iwse As Integer
        Dim irte As Integer
        Dim NmembersDS As Integer
        Dim T_wall_counter As Integer
        Dim Hstages As Integer

        ' GetUpperBound on an unallocated array throws. The catch turns that into -1, so the first
        ' append lands at index 0. Entries already in the arrays are kept and new ones follow
        ' them.
        Try 'get range
            iwse = Wsec.GetUpperBound(0)
        Catch ex As Exception
            iwse = -1
        End Try
        Try 'get range
            irte = RTsec.GetUpperBound(0)
        Catch ex As Exception
            irte = -1
        End Try

        ' A single Try covers the whole loop. An exception in any section silently ends the walk
        ' and leaves the arrays filled up to that point.
        Try
            NmembersDS = DS.GetUpperBound(0) 'total number of design sections
            For ds_index = 0 To NmembersDS 'go thru each and set their indexes accordingly wallsections and RT wallsections
                T_wall_counter = DS(ds_index).MyWall.GetUpperBound(0)
                ' Hstages is passed on to CopyWall as the stage count for the copy.
                Hstages = DS(ds_index).Stages.GetUpperBound(0)
                For ws_index = 0 To T_wall_counter
                    ' Each gravity wall goes to RTsec and each other wall goes to Wsec. The unused
                    ' index is set to 0, so UseRT_Wall, not the index value, tells which array
                    ' applies. Example with empty arrays and walls of types 0, 7, 1: Wsec(0),
                    ' RTsec(0), Wsec(1).
                    If DS(ds_index).MyWall(ws_index).WallType = 7 Then
                        irte = irte + 1
                        ' The array grows by one element per wall, and Preserve keeps the earlier
                        ' copies.
                        ReDim Preserve RTsec(irte)
                        DS(ds_index).MyWallIndex(ws_index) = 0
                        DS(ds_index).MyRT_WallIndex(ws_index) = irte
                        DS(ds_index).UseRT_Wall(ws_index) = True
                        MOD_RT_WALL.Copy_RT_Wall(DS(ds_index).RT_Wal(ws_index), RTsec(irte))
                    Else
                        iwse = iwse + 1
                        ReDim Preserve Wsec(iwse)
                        DS(ds_index).MyWallIndex(ws_index) = iwse
                        DS(ds_index).MyRT_WallIndex(ws_index) = 0
                        DS(ds_index).UseRT_Wall(ws_index) = False
                        CopyWall(DS(ds_index).MyWall(ws_index), Wsec(iwse), Hstages, True, False, False, False, False, DS(ds_index), False, 0, True, True, True, ws_index, False)
                        ' The name is assigned after CopyWall so the section copy carries the
                        ' wall's own name.
                        Wsec(iwse).Name = DS(ds_index).MyWall(ws_index).Name
                    End If
                Next
            Next
        Catch ex As Exception
        End Try

        ' If no non-gravity wall was appended, the first wall of the first section is copied into
        ' slot 0 so later code has at least one wall section. Hstages still holds the value from
        ' the last section visited.
        Try 'determine if any members are needed in the wall and rt wall section
            If iwse = -1 Then
                ReDim Preserve WallSections(0) 'create first entry
                iwse = 0
                ws_index = 0
                ds_index = 0
                CopyWall(DS(ds_index).MyWall(ws_index), Wsec(iwse), Hstages, True, False, False, False, False, DS(ds_index), False, 0, True, True, True, ws_index, False)
                Wsec(iwse).Name = DS(ds_index).MyWall(ws_index).Name
            End If
        Catch ex As Exception
        End Try
        Try 'if no RTwallSection is needed, just create an empty one.
            ' If no gravity wall was found, one retaining-wall entry is made at index 0 from
            ' RT_Wal at the section and wall indices left by the code above.
            If irte = -1 Then 'then create a dummy member on wall sections if array WallSections is EMPTY
                ReDim Preserve RT_WallSections(0) 'create first entry
                irte = 0
                MOD_RT_WALL.Copy_RT_Wall(DS(ds_index).RT_Wal(ws_index), RTsec(irte))
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Updates SteelMatIndex, ConcMatIndex for all members in DS.
    ''' Saves new materials if not already in corresponding material arrays
    ''' Updates UserMatIndex for UserBeams in DS
    ''' </summary>
    ''' <param name="DS"></param>
    ''' <remarks></remarks>
    Sub GetMaterials_FromDS(ByRef DS() As DesignSection)

        Dim i, nC, nRsteel, nSteel, ii As Integer
        Dim j, nUserMat As Integer
        Dim k As Integer
        Dim nmember As Integer
        Dim TMat As StructuralMaterial

        ' Missing arrays count as -1, so the search loops below run zero times and the first
        ' appended material takes index 0.
        Try
            nC = Concrete.GetUpperBound(0)
        Catch ex As Exception
            nC = -1
        End Try
        Try
            nRsteel = RebarSteel.GetUpperBound(0)
        Catch ex As Exception
            nRsteel = -1
        End Try
        Try
            nSteel = Steel.GetUpperBound(0)
        Catch ex As Exception
            nSteel = -1
        End Try
        Try
            nUserMat = UserMat.GetUpperBound(0)
        Catch ex As Exception
            nUserMat = -1
        End Try

        ' One Try covers all sections. An exception stops the remaining assignments without any
        ' report.
        Try
            For i = 0 To DS.GetUpperBound(0) 'go thru each DS member
                For j = 0 To DS(i).MyWall.GetUpperBound(0)
                    'CONCRETE
                    ResetMat(TMat) 'zero OUT FIRST
                    TMat.Type = 1
                    TMat.Fc = DS(i).MyWall(j).Fc
                    TMat.g = DS(i).MyWall(j).gConc
                    TMat.E = DS(i).MyWall(j).Econc
                    TMat.FcTP = DS(i).MyWall(j).FcTP
                    ' Linear search: the first stored material that IsSameMaterial matches is
                    ' reused, and the GoTo skips the append. Two walls with equal Fc, density,
                    ' modulus and FcTP therefore share one Concrete index.
                    For k = 0 To nC
                        If IsSameMaterial(Concrete(k), TMat, False) = True Then
                            nmember = k
                            DS(i).MyWall(j).ConcMatIndex = nmember
                            GoTo ConcreteFoundLabel
                        End If
                    Next
                    'if not already in array, add new coonc material
                    nC = nC + 1
                    ReDim Preserve Concrete(nC)
                    Concrete(nC) = TMat
                    ' The new name is built from the rounded strength, e.g. Fc 4 gives "4 Conc".
                    Concrete(nC).Name = CStr(Round(TMat.Fc, 2)) + " Conc"
                    DS(i).MyWall(j).ConcMatIndex = nC
ConcreteFoundLabel:
                    'REBAR STEEL
                    ResetMat(TMat) 'zero OUT FIRST
                    TMat.Type = 2
                    ' Rebar steel takes its yield from FyRebar, while the beam steel below uses
                    ' FySteel.
                    TMat.Ft(0) = DS(i).MyWall(j).FyRebar
                    TMat.E = DS(i).MyWall(j).Esteel
                    For k = 0 To nRsteel
                        If IsSameMaterial(RebarSteel(k), TMat, False) = True Then
                            nmember = k
                            ' The match is stored in ConcSteelIndex, the rebar slot on the wall.
                            DS(i).MyWall(j).ConcSteelIndex = nmember
                            GoTo RebarsteelFoundLabel
                        End If
                    Next
                    'if not already in array, add new rebarsteel material
                    nRsteel = nRsteel + 1
                    ReDim Preserve RebarSteel(nRsteel)
                    RebarSteel(nRsteel) = TMat
                    ' Rebar steel and beam steel live in separate arrays, so one yield value can
                    ' appear in both. For example, 60 is named "60 Grade" in each.
                    RebarSteel(nRsteel).Name = CStr(Round(TMat.Ft(0), 2)) + " Grade"
                    DS(i).MyWall(j).ConcSteelIndex = nRsteel
RebarsteelFoundLabel:
                    'STEEL: BEAM/SHEET
                    ResetMat(TMat) 'zero OUT FIRST
                    ' Type codes used here: 1 concrete, 2 rebar steel, 0 beam or sheet steel, 4
                    ' user-beam material. Each type has its own array.
                    TMat.Type = 0
                    TMat.Ft(0) = DS(i).MyWall(j).FySteel
                    TMat.g = DS(i).MyWall(j).gSteel
                    TMat.E = DS(i).MyWall(j).Esteel

                    For k = 0 To nSteel
                        If IsSameMaterial(Steel(k), TMat, False) = True Then
                            nmember = k
                            DS(i).MyWall(j).SteelMatIndex = nmember
                            GoTo SteelFoundLabel
                        End If
                    Next
                    'if not already in array, add new STEEL material
                    nSteel = nSteel + 1
                    ReDim Preserve Steel(nSteel)
                    Steel(nSteel) = TMat
                    Steel(nSteel).Name = CStr(Round(TMat.Ft(0), 2)) + " Grade"
                    DS(i).MyWall(j).SteelMatIndex = nSteel
SteelFoundLabel:
                    'UserBeamMat
                    For k = 0 To DS(i).MyWall(j).UserBeams.GetUpperBound(0)
                        ResetMat(TMat) 'zero OUT FIRST
                        TMat.Type = 4
                        TMat.E = DS(i).MyWall(j).UserBeams(k).E
                        For ii = 0 To nUserMat
                            If IsSameMaterial(UserMat(ii), TMat, False) = True Then
                                nmember = ii
                                DS(i).MyWall(j).UserBeams(k).UserMatIndex = nmember
                                GoTo USERSteelFoundLabel
                            End If
                        Next
                        'if not already in array, add new  material
                        nUserMat = nUserMat + 1
                        ReDim Preserve UserMat(nUserMat)
                        UserMat(nUserMat) = TMat
                        ' The name comes from E rounded to one decimal, e.g. 29000 gives "29000
                        ' User mat".
                        UserMat(nUserMat).Name = CStr(Round(TMat.E, 1)) + " User mat"
                        DS(i).MyWall(j).UserBeams(k).UserMatIndex = nUserMat
USERSteelFoundLabel:
                    Next
                Next
            Next
        Catch ex As Exception
        End Try
    End Sub

End Module
