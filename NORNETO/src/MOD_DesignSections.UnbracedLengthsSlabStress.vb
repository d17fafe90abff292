' Computes wall unbraced lengths at two critical elevations, fills a DataGridView from a
' two-dimensional string table, and sums the vertical stress that slab supports treated as plugs
' add at a point (X, Z) for stage MyN. For the unbraced lengths, the wall index picks the wall and
' its stage list (Stages for wall 0, StagesR for wall 1) and hands off to a helper chosen by
' whether supports exist. The two Slab_VerticalStressAtXZ overloads apply identical filtering and
' loading rules. The second one also appends a readable trace to tempECHO.
Imports System.Math
Imports DEEPEX
Partial Module MOD_DesignSections
    Public Sub DetermineUnbracedLengthsAtWallElevation(ByRef DS As DesignSection, ByRef Windex As Int32, _
                                                       ByRef nCritL As Int32, ByRef nCritR As Int32, _
                                                       ByRef iCritL As Int32, ByRef iCritR As Int32, _
                                                       ByRef LuXL As Double, ByRef LuXR As Double)
        ' Pw is the subgrade unbraced length times W for wall types 0, 2, 3 and 5. For types 1 and
        ' 4 it keeps its default of 0, and that zero is passed to the helpers.
        Dim Pw As Double

        Select Case DS.MyWall(Windex).WallType
            Case 0, 2, 3, 5 : Pw = DS.MyWall(Windex).LxUnbraced_Subgrade * DS.myWall(Windex).W
            Case 1, 4
                'WS Wall

        End Select

        ' Left and right results use the same wall and stage list and differ only in nCrit and the
        ' critical elevation index. A Windex other than 0 or 1 leaves LuXL and LuXR unchanged.
        If DS.Supports Is Nothing = True Then
            'No Supports

            If Windex = 0 Then
                ' The critical elevation is read from the wall's EL array at iCritL here and at
                ' iCritR on the next line.
                LuXL = Lu_Wall_At_I_noSupports(nCritL, DS.MyWall(0), DS.Stages, DS.myWall(0).EL(iCritL), Pw, True)
                LuXR = Lu_Wall_At_I_noSupports(nCritR, DS.MyWall(0), DS.Stages, DS.myWall(0).EL(iCritR), Pw, True)
            ElseIf Windex = 1 Then

                LuXL = Lu_Wall_At_I_noSupports(nCritL, DS.MyWall(1), DS.StagesR, DS.myWall(1).EL(iCritL), Pw, True)
                LuXR = Lu_Wall_At_I_noSupports(nCritR, DS.MyWall(1), DS.StagesR, DS.myWall(1).EL(iCritR), Pw, True)
            End If

        Else
            'Supports
            If Windex = 0 Then
                LuXL = Lu_Wall_At_I_wSupports(nCritL, DS.MyWall(0), DS.Supports, DS.Stages, DS.myWall(0).EL(iCritL), Pw, Windex, True)
                LuXR = Lu_Wall_At_I_wSupports(nCritR, DS.MyWall(0), DS.Supports, DS.Stages, DS.myWall(0).EL(iCritR), Pw, Windex, True)
            ElseIf Windex = 1 Then

                LuXL = Lu_Wall_At_I_wSupports(nCritL, DS.MyWall(1), DS.Supports, DS.StagesR, DS.myWall(1).EL(iCritL), Pw, Windex, True)
                LuXR = Lu_Wall_At_I_wSupports(nCritR, DS.MyWall(1), DS.Supports, DS.StagesR, DS.myWall(1).EL(iCritR), Pw, Windex, True)

            End If

        End If
    End Sub
    ''' <summary>
    ''' S is indexed S(column, row). Row 0 holds column headers from index 1 on, and column 0 holds
    ''' row headers. For example, upper bounds (3, 2) give 3 grid columns and 2 grid rows.
    ''' </summary>
    Public Sub GenerateGridFromString(ByRef D As System.Windows.Forms.DataGridView, ByRef S As String(,), ByRef UpdateHeader As Boolean)
        Dim nCol As Int32 = S.GetUpperBound(0)
        Dim nRow As Int32 = S.GetUpperBound(1)
        Dim c As Int32, R As Int32

        D.Rows.Clear()
        ' When UpdateHeader is False, the existing columns are kept, so the grid must already have
        ' at least nCol columns for the Item writes below.
        If UpdateHeader = True Then
            D.Columns.Clear()

            For c = 0 To nCol - 1
                D.Columns.Add("col" & c, S(c + 1, 0))
                D.Columns(c).Width = 60
                D.Columns(c).ReadOnly = True
                D.Columns(c).SortMode = DataGridViewColumnSortMode.NotSortable
            Next

        End If
        D.Rows.Add(nRow)
        D.AllowUserToAddRows = False
        D.AllowUserToDeleteRows = False

        For R = 1 To nRow
            ' c is reused here as the zero-based grid row matching table row R.
            c = R - 1
            D.Rows(c).HeaderCell.Value = S(0, R)
            For i As Int32 = 1 To nCol
                D.Item(i - 1, c).Value = S(i, R)
            Next
        Next R

    End Sub


    ''' <summary>
    ''' Returns 0 when there are no supports. Otherwise it adds a load for each support that is
    ''' active in stage MyN, has Type 3, and is treated as a plug in that stage.
    ''' </summary>
    Public Function Slab_VerticalStressAtXZ(ByRef MyN As Int32, ByRef X As Double, ByRef Z As Double, ByRef DS As DesignSection, ByRef tempUserCode As MOD_SoilCodes.General_SoilCode) As Double
        Slab_VerticalStressAtXZ = 0
        If DS.Supports Is Nothing Then Exit Function
        Dim s As Int32
        Dim SlabX1 As Double, SlabX2 As Double, SlabBot As Double, wSlab As Double, Ca As Double
        For s = 0 To DS.Supports.GetUpperBound(0)
            If DS.Supports(s).IsActive(MyN) = False Then Continue For
            If DS.Supports(s).Type <> 3 Then Continue For
            If DS.Supports(s).TreatSlabAsPlug(MyN) = False Then Continue For 'Support as not plugged, always active

            ' The bottom is the centre elevation minus half the converted thickness. For example,
            ' Z = -3, D = 0.5 and ConvDX = 1 give -3.25. A point at Z = -4 then passes the next
            ' test, while Z = -3 is skipped.
            SlabBot = DS.Supports(s).Z - Slabs(DS.Supports(s).Index).D * DS.ProjectInfo.ConvDX / 2
            If Z > SlabBot Then Continue For 'add slab StressAtX only if Z is above the slab Bottom
            ' The angle is in degrees. At 0 degrees, Ca = 1 and the far end is X + Lfree.
            Ca = Cos(DS.Supports(s).Angle * PI / 180)
            SlabX1 = DS.Supports(s).X
            SlabX2 = SlabX1 + DS.Supports(s).Lfree * Ca

            ' With a positive cosine, the near end moves to the wall's X. Otherwise it moves to
            ' the first SurfaceR point of that wall's stage list. A WallIndex other than 0 or 1
            ' keeps the support X.
            If Ca > 0 Then
                SlabX1 = DS.MyWall(DS.Supports(s).WallIndex).X
            Else
                If DS.Supports(s).WallIndex = 0 Then
                    SlabX1 = DS.Stages(MyN).SurfaceR(0).X
                ElseIf DS.Supports(s).WallIndex = 1 Then
                    SlabX1 = DS.StagesR(MyN).SurfaceR(0).X
                End If
            End If

            If DS.UseRightWall Then
                ' This reads as (WallIndex = WallIndexEnd) = False, so the far end is only
                ' replaced when the slab ends at a different wall. Because And does not
                ' short-circuit, both sides are always evaluated.
                If DS.Supports(s).WallIndexEnd >= 0 And DS.Supports(s).WallIndex = DS.Supports(s).WallIndexEnd = False Then
                    If DS.Supports(s).WallIndexEnd = 0 Then
                        SlabX2 = DS.Stages(MyN).SurfaceR(0).X
                    End If
                    If DS.Supports(s).WallIndexEnd = 1 Then
                        SlabX2 = DS.MyWall(1).X
                    End If
                End If
            End If
            ' Sorting the ends lets one range test work for either direction, and the 0.02
            ' widening catches points on the edges. For example, ends at 5 and 0 become -0.02 to
            ' 5.02, so X = 5.01 is loaded.
            If SlabX2 < SlabX1 Then SwapValues(SlabX2, SlabX1)
            SlabX1 -= 0.02
            SlabX2 += 0.02
            If X >= SlabX1 And X <= SlabX2 Then
                ' The load is the factored dead weight per unit spacing plus the factored live
                ' load for this stage, using the factors from the code's first S entry. For
                ' example, F_gSTAB 1, W 10, S 2 and F_LVfavor 0 give 5.
                wSlab = tempUserCode.S(0).F_gSTAB * Slabs(DS.Supports(s).Index).W / DS.Supports(s).S + tempUserCode.S(0).F_LVfavor * DS.Supports(s).wL(MyN)
                Slab_VerticalStressAtXZ += wSlab
            End If

        Next
    End Function
    ''' <summary>
    ''' The header line is written only when supports exist, but the closing line on 176 is always
    ''' appended. Each contributing slab adds two lines indented with the doubled spacing.
    ''' </summary>
    Public Function Slab_VerticalStressAtXZ(ByRef MyN As Int32, ByRef X As Double, ByRef Z As Double, ByRef DS As DesignSection, ByRef tempUserCode As MOD_SoilCodes.General_SoilCode, ByRef tempECHO As String, ByVal tempSpace As String) As Double
        Slab_VerticalStressAtXZ = 0
        If DS.Supports Is Nothing = False Then

            Dim s As Int32, s1 As Int32
            Dim SlabX1 As Double, SlabX2 As Double, SlabBot As Double, wSlab As Double, Ca As Double
            Dim tempSpace2 As String = tempSpace & tempSpace
            tempECHO &= tempSpace & "* ADD SLABS TO VERTICAL TOTAL STRESS OR VERTICAL EFFECTIVE IF SLABS ARE TREATED AS BASE SLABS" & vbNewLine
            s1 = DS.Supports.GetUpperBound(0)

            For s = 0 To s1
                If DS.Supports(s).IsActive(MyN) = False Then Continue For
                If DS.Supports(s).Type <> 3 Then Continue For
                If DS.Supports(s).TreatSlabAsPlug(MyN) = False Then Continue For 'Support as not plugged, always active

                SlabBot = DS.Supports(s).Z - Slabs(DS.Supports(s).Index).D * DS.ProjectInfo.ConvDX / 2
                If Z > SlabBot Then Continue For 'add slab StressAtX only if Z is above the slab Bottom
                Ca = Cos(DS.Supports(s).Angle * PI / 180)
                SlabX1 = DS.Supports(s).X
                SlabX2 = SlabX1 + DS.Supports(s).Lfree * Ca

                If Ca > 0 Then
                    SlabX1 = DS.MyWall(DS.Supports(s).WallIndex).X
                Else
                    If DS.Supports(s).WallIndex = 0 Then
                        SlabX1 = DS.Stages(MyN).SurfaceR(0).X
                    ElseIf DS.Supports(s).WallIndex = 1 Then
                        SlabX1 = DS.StagesR(MyN).SurfaceR(0).X
                    End If
                End If

                If DS.UseRightWall Then
                    If DS.Supports(s).WallIndexEnd >= 0 And DS.Supports(s).WallIndex = DS.Supports(s).WallIndexEnd = False Then
                        If DS.Supports(s).WallIndexEnd = 0 Then
                            SlabX2 = DS.Stages(MyN).SurfaceR(0).X
                        End If
                        If DS.Supports(s).WallIndexEnd = 1 Then
                            SlabX2 = DS.MyWall(1).X
                        End If
                    End If
                End If
                If SlabX2 < SlabX1 Then SwapValues(SlabX2, SlabX1)
                SlabX1 -= 0.02
                SlabX2 += 0.02
                If X >= SlabX1 And X <= SlabX2 Then
                    wSlab = tempUserCode.S(0).F_gSTAB * Slabs(DS.Supports(s).Index).W / DS.Supports(s).S + tempUserCode.S(0).F_LVfavor * DS.Supports(s).wL(MyN)
                    tempECHO &= tempSpace2 & "* Slab " & s & " EL= " & DS.Supports(s).Z & "(center), use vertical stress at x= " & X & ", bottom of slab at: " & SlabBot & vbNewLine
                    ' The rounding applies to the trace text only. The sum uses the unrounded
                    ' wSlab.
                    tempECHO &= tempSpace2 & "*      w= F_Gstab x Wdead/ Spacing + F_Gstab x F_LVfavor x Wlive= " & tempUserCode.S(0).F_gSTAB & " x" & Round(Slabs(DS.Supports(s).Index).W, 4) & "/" & Round(DS.Supports(s).S, 3) & " + " & tempUserCode.S(0).F_gSTAB & "x" & tempUserCode.S(0).F_LVfavor & "x" & DS.Supports(s).wL(MyN) & "= " & Round(wSlab, 5) & vbNewLine & vbNewLine

                    Slab_VerticalStressAtXZ += wSlab
                End If
            Next
        End If

        tempECHO &= tempSpace & "*END ADD SLABS TO VERTICAL TOTAL STRESS OR VERTICAL EFFECTIVE IF SLABS ARE TREATED AS BASE SLABS" & vbNewLine & vbNewLine

    End Function
End Module
