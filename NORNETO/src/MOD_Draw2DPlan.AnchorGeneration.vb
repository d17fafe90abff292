' Turns anchor and tierod definitions into plain-text records for a given construction stage MyN.
' GEN3D_Anchor3D decides whether the anchor is active at that stage, then builds node coordinates
' from wale segments, perimeters or single nodes. It passes them to one of the writers:
' GEN3D_AnchorSingle, GEN3D_AnchorLine or GEN3D_TierodLine, with the plate blocks coming from
' GEN3D_FixedReaction(Line). Every writer emits a header word, then "Key: value" lines whose
' fields are separated by ";", then "End". The writers read the module-level Tiebacks table and
' MODprojectInfo for unit scaling, and GEN3D_Anchor3D also reads WaleSections and Perimeters3D.
Imports NORNETO.ModDeclarations
Imports ZedGraph
Imports NORNETO.MOD_Draw2DPlan

Partial Module MOD_Draw2DPlan

    ''' <summary>
    ''' Resolves whether a strut is active at stage MyN, taking the flag from the linked support
    ''' when the wale is not user-controlled, otherwise from the wale, otherwise from the strut
    ''' itself. Each stage index is clamped to the array's upper bound, so later stages reuse the
    ''' last entry: with bounds 0..4 and MyN = 7, entry 4 is read. Any exception, such as a missing
    ''' array or a bad index, is swallowed and the result stays False.
    ''' </summary>
    Function GEN3D_SupportIsActive(ByVal MyN As Integer, ByRef S As Strut3D, ByRef WP() As WallPerimeter, ByRef WL() As WaleSegment, ByRef DS() As DesignSection) As Boolean
        Dim DSi As Integer
        Dim SPi As Integer
        Dim MyRes As Boolean = False 'Logical value if the srut at MyN stage is active or not

        Try
            ' The strut defers to its wale only when the user has not set it directly and it uses
            ' wale 1.
            If S.UserActive = False And S.UseWaleN1 = True Then
                ' DSi is the design section that owns the wale's wall perimeter, and SPi is the
                ' support slot within that section.
                DSi = WP(WL(S.WL1_Index).WP_Index).DS_Index
                SPi = WL(S.WL1_Index).SP_Index
                'First check if the support is active
                If Not WL(S.WL1_Index).UserActive And Not SPi < 0 Then
                    ' A negative SPi means the wale has no support slot, so the Else branch reads
                    ' the wale's own IsActive array.
                    Dim i2 = Math.Min(MyN, DS(DSi).Supports(SPi).IsActive.GetUpperBound(0))
                    MyRes = DS(DSi).Supports(SPi).IsActive(i2)
                Else
                    Dim i2 = Math.Min(MyN, WL(S.WL1_Index).IsActive.GetUpperBound(0))
                    MyRes = WL(S.WL1_Index).IsActive(i2)
                End If
            Else
                Dim i2 = Math.Min(MyN, S.IsActive.GetUpperBound(0))
                MyRes = S.IsActive(i2)
            End If
        Catch ex As Exception

        End Try

        Return MyRes
    End Function
    ''' <summary>
    ''' Builds the text for one anchor at stage MyN and returns the concatenated records, or Nothing
    ''' when nothing was generated. The geometry branch is chosen by the wale and node flags on S.
    ''' Options are a line of anchors along a whole perimeter, a tierod line between two perimeters,
    ''' tierods between two wales, anchors fanned from a wale to a node, an anchor line or single
    ''' anchor on one wale, or a single anchor at node N1.
    ''' </summary>
    Function GEN3D_Anchor3D(ByVal MyN As Integer, ByRef MyID As String, ByRef S As Anchor3D, ByRef NN() As NODE, ByRef DS() As DesignSection, ByRef WP() As WallPerimeter, ByRef WL() As WaleSegment, ByRef MyU As Integer, ByRef PER() As Perimeter3D, ByRef NV() As NODE_VAR) As String

        Dim MyS As String = ""
        Dim MyS2 As String = ""
        Dim MyRes As String
        Dim mydx As Double
        ' Ko, MyS2 defaults, MyN1 and MyN2 are scratch values; MyN1 and MyN2 are one-element
        ' arrays so they can be handed to writers expecting node arrays.
        Dim Ko As Double  'Additional spacing for row or column of anchors representing an line
        Dim CTeta As Double   'Angle in plan view
        Dim MyPhi As Double 'Angle in z Direc view
        Dim uy As Double
        Dim BK As Double = 0
        Dim MyN1(0) As NODE  'Used as local variable to pass as input
        Dim MyN2(0) As NODE  'Used as local variable to pass as input
        Dim Dj As Double
        Dim AddZpipe As Double
        Dim AddYpipe As Double
        Dim DWpipe As Double    'Additional diameter of steel pipe with respect grouting diameter Dfree_anc
        Dim DZpipe As Double    'Additional flange distance with respect to tibeback Dfix_anc
        Dim L0 As Double
        Dim WaleW As Double
        ' Coordinates from wale sections are divided by ScaleF; it is 12 unless the project's unit
        ' system is 2 or higher, in which case ConvLD is used.
        Dim ScaleF As Double = 12.0#
        If DS(0).ProjectInfo.UnitSystem >= 2 Then
            ScaleF = DS(0).ProjectInfo.ConvLD 'm vs mm
        End If

        Dim i, j, Nij As Integer
        Dim N1(), N2() As NODE
        Dim AS1, AS2 As Double
        Dim IsA1Active As Boolean
        Dim ScaleFZ As Double

        Dim D1 As Double
        Try
            'First check if the anchor is active
            If S.UserActive = False And S.UseWale1 = True Then

                IsA1Active = True
                J = WP(WL(S.WS_Index1).WP_Index).DS_Index
                I = WL(S.WS_Index1).SP_Index
                If I >= 0 Then AS1 = DS(J).Supports(I).S
                If AS1 <= 0 Then AS1 = 1.0#

                If Not WL(S.WS_Index1).UserActive And I >= 0 Then

                    'support active
                    Nij = Math.Min(MyN, DS(J).Supports(I).IsActive.GetUpperBound(0))
                    IsA1Active = DS(J).Supports(I).IsActive(Nij)
                Else

                    'wale active
                    Nij = Math.Min(MyN, WL(S.WS_Index1).IsActive.GetUpperBound(0))
                    IsA1Active = WL(S.WS_Index1).IsActive(Nij)
                End If
            Else
                'object active
                Nij = Math.Min(MyN, S.IsActive.GetUpperBound(0))
                IsA1Active = S.IsActive(Nij)
            End If


            ' Any path that left AS1 unset or non-positive gets a spacing of 1.0, so the later
            ' divisions by AS1 never divide by zero.
            If AS1 <= 0 Then AS1 = 1.0#

            If IsA1Active = False Then
                'Not active
            Else
                ' D1 and mydx are handed unchanged to the plate reaction generators; for MyU other
                ' than 1 or 2 both stay zero.
                If MyU = 1 Then 'imperial
                    D1 = 1.0
                    mydx = -0.25
                ElseIf MyU = 2 Then 'metric
                    D1 = 0.3
                    mydx = 0.05
                End If
                If S.UseWale1 = True Then
                    Try
                        ' If either wale angle helper throws, MyPhi falls back to 0 while uy keeps
                        ' whatever value it already had.
                        MyPhi = WaleSegment_AzAngle(WL(S.WS_Index1), WaleSections, DS, WP)
                        uy = WaleSegment_HeaderOffsetAndAngle(WL(S.WS_Index1), WaleSections, DS, WP, MyPhi)

                    Catch ex As Exception
                        MyPhi = 0.0#
                    End Try
                End If
                uy = uy * (1.0# / ScaleF)
                ' Branch for one node on a wale whose wall runs on a perimeter only: the anchor
                ' row follows every node of that perimeter at the wale elevation.
                If S.UseNode2 = False And S.UseWale1 = True AndAlso
                    WL(S.WS_Index1).UseWallSegment = True AndAlso
                    WP(WL(S.WS_Index1).WP_Index).UsePerimeterOnly = True Then 'One node; anchor attached to first line

                    J = WP(WL(S.WS_Index1).WP_Index).DS_Index
                    I = WL(S.WS_Index1).SP_Index
                    Try
                        AS1 = DS(J).Supports(I).S
                    Catch ex As Exception

                    End Try
                    If AS1 <= 0 Then AS1 = 1.0#
                    Nij = WL(S.WS_Index1).WP_Index
                    j = PER(WP(Nij).PER_Index).N1.GetUpperBound(0)
                    ReDim N1(j)
                    For I = 0 To j
                        ' Perimeter entries flagged IsVAR index into NV rather than NN, and only X
                        ' and Y are copied from NV; Z always comes from the wale.
                        If PER(WP(Nij).PER_Index).IsVAR(I) = False Then
                            N1(I) = NN(PER(WP(Nij).PER_Index).N1(I))
                        Else
                            N1(I).X = NV(PER(WP(Nij).PER_Index).N1(I)).X
                            N1(I).Y = NV(PER(WP(Nij).PER_Index).N1(I)).Y
                        End If
                        N1(I).Z = WL(S.WS_Index1).Z
                    Next
                    ' A closed perimeter gets its first node appended again so the line returns to
                    ' its start, e.g. 4 nodes (0..3) become 5 with N1(4) equal to N1(0).
                    If Not PER(WP(Nij).PER_Index).IsOpen Then
                        ReDim Preserve N1(j + 1)
                        I = 0
                        j = j + 1
                        If PER(WP(Nij).PER_Index).IsVAR(I) = False Then
                            N1(j) = NN(PER(WP(Nij).PER_Index).N1(I))
                        Else
                            N1(j).X = NV(PER(WP(Nij).PER_Index).N1(I)).X
                            N1(j).Y = NV(PER(WP(Nij).PER_Index).N1(I)).Y
                        End If
                        N1(j).Z = WL(S.WS_Index1).Z
                    End If
                    MyRes = GEN3D_AnchorLine(MyN, MyID, N1, S, AS1, S.angleB, S.angleZ, MyU)

                    If MyRes <> "" Then
                        ' The plate line is rotated 90 degrees from the anchor plan angle and
                        ' takes its vertical angle from the wale azimuth MyPhi; it reuses the
                        ' anchor's offset Xoff1 and spacing AS1.
                        MyS2 = GEN3D_FixedReactionLine(MyID & "PLATE", N1, 90.0# + S.AngleB, 90.0# - MyPhi, D1, 0.05, mydx, 0.0#, S.Xoff1, AS1)
                        MyS = MyS & MyRes & MyS2
                    End If
                ElseIf S.UseWale1 And S.UseWale2 And S.AutoGEN AndAlso
                    S.WS_Index1 <> S.WS_Index2 AndAlso
                    (WL(S.WS_Index1).UseWallSegment And WL(S.WS_Index2).UseWallSegment) AndAlso
                    (WP(WL(S.WS_Index1).WP_Index).UsePerimeterOnly And WP(WL(S.WS_Index2).WP_Index).UsePerimeterOnly) AndAlso
                    WP(WL(S.WS_Index1).WP_Index).PER_Index <> WP(WL(S.WS_Index2).WP_Index).PER_Index Then  '_________________________Attached to two lines on different perimeters
                    ' Both perimeters are sampled into point lists, then cut into stations
                    ' starting at Xoff1 and Xoff2 with spacing AS1 taken from the first wale's
                    ' support. The second call passes True to Find_PathIntervalPoints.
                    Dim L1(), U1(), W1() As Double
                    Dim L2(), U2(), W2(), A1(), B1(), A2(), B2(), DD() As Double
                    PassPerimeter3D_ToPoints(MyN, Perimeters3D(WP(WL(S.WS_Index1).WP_Index).PER_Index), NN, NV, L1, U1, W1)
                    PassPerimeter3D_ToPoints(MyN, Perimeters3D(WP(WL(S.WS_Index2).WP_Index).PER_Index), NN, NV, L2, U2, W2)
                    Dim WSindex As Integer
                    WSindex = WL(S.WS_Index1).WP_Index
                    J = WP(WSindex).DS_Index
                    I = WL(S.WS_Index1).SP_Index

                    Try
                        AS1 = DS(J).Supports(I).S
                    Catch ex As Exception
                        AS1 = 1.0#
                    End Try
                    If AS1 <= 0 Then AS1 = 1.0#
                    Dim nW1, nW2 As Integer
                    nW1 = L1.GetUpperBound(0) : nW2 = U1.GetUpperBound(0)

                    Find_PathIntervalPoints(L1, U1, S.Xoff1, AS1, A1, B1, DD)
                    Find_PathIntervalPoints(L2, U2, S.Xoff2, AS1, A2, B2, DD, True)

                    Dim Z1(A1.GetUpperBound(0)), Z2(A2.GetUpperBound(0)) As Double
                    ' Stations are paired by index, and surplus stations on the longer side are
                    ' dropped; each pair takes the elevation of its own wale.
                    Dim nW As Integer = Math.Min(A1.GetUpperBound(0), A2.GetUpperBound(0))
                    ReDim N1(nW)
                    ReDim N2(nW)
                    For I = 0 To nW
                        Z1(I) = WL(S.WS_Index1).Z
                        Z2(I) = WL(S.WS_Index2).Z
                        N1(I).X = A1(I)
                        N1(I).Y = B1(I)
                        N1(I).Z = Z1(I)

                        N2(I).X = A2(I)
                        N2(I).Y = B2(I)
                        N2(I).Z = Z2(I)
                    Next
                    MyRes = GEN3D_TierodLine(Nij, MyID, N1, N2, S, AS1, MyU)
                    MyS = MyS & MyRes
                ElseIf S.UseNode2 Then 'Two nodes
                    If S.UseWale1 And S.UseWale2 Then
                        'One node attached to each line
                        J = WP(WL(S.WS_Index1).WP_Index).DS_Index
                        I = WL(S.WS_Index1).SP_Index
                        Try
                            AS1 = DS(J).Supports(I).S
                        Catch ex As Exception

                        End Try
                        If AS1 <= 0 Then AS1 = 1.0#
                        ReDim N1(1)
                        ReDim N2(1)
                        'First Line
                        If S.N1 = WL(S.WS_Index1).N1 Then
                            N1(0) = NN(WL(S.WS_Index1).N1)
                            N1(1) = NN(WL(S.WS_Index1).N2)
                        Else
                            N1(1) = NN(WL(S.WS_Index1).N1)
                            N1(0) = NN(WL(S.WS_Index1).N2)
                        End If
                        N1(0).Z = WL(S.WS_Index1).Z
                        N1(1).Z = WL(S.WS_Index1).Z
                        'Second Line
                        If S.N2 = WL(S.WS_Index2).N1 Then
                            N2(0) = NN(WL(S.WS_Index2).N1)
                            N2(1) = NN(WL(S.WS_Index2).N2)
                        Else
                            N2(1) = NN(WL(S.WS_Index2).N1)
                            N2(0) = NN(WL(S.WS_Index2).N2)
                        End If
                        N2(0).Z = WL(S.WS_Index2).Z
                        N2(1).Z = WL(S.WS_Index2).Z
                        If S.AutoGEN = True Then  'Tierod line

                            MyRes = GEN3D_TierodLine(Nij, MyID, N1, N2, S, AS1, MyU)
                        Else
                            ' Manual mode places one tierod whose ends lie Xoff1 and Xoff2 along
                            ' the respective wales.
                            Call Find_PointSegmentFromOffset(N1(0).X, N1(0).Y, N1(0).Z, N1(1).X, N1(1).Y, N1(1).Z, S.Xoff1, MyN1(0).X, MyN1(0).Y, MyN1(0).Z)
                            Call Find_PointSegmentFromOffset(N2(0).X, N2(0).Y, N2(0).Z, N2(1).X, N2(1).Y, N2(1).Z, S.Xoff2, MyN2(0).X, MyN2(0).Y, MyN2(0).Z)
                            MyRes = GEN3D_TierodSingle(Nij, MyID, MyN1, MyN2, S, MyU)
                        End If
                        MyS = MyS & MyRes
                    ElseIf S.UseWale1 And S.UseNode2 And S.UseWale2 = False Then 'Attached to the first line and referred at the second node
                        ' Wale plan width, scaled to model units, is added to 0.6 to give each
                        ' rib's extension length.
                        WaleW = WaleSegment_PlanWidth(WL(S.WS_Index1), WaleSections, DS, WP)
                        WaleW = WaleW / ScaleF
                        ReDim N1(1)
                        ReDim N2(1)

                        N1(0) = NN(WL(S.WS_Index1).N1)
                        N1(1) = NN(WL(S.WS_Index1).N2)
                        N1(0).Z = WL(S.WS_Index1).Z
                        N1(1).Z = WL(S.WS_Index1).Z
                        N2(1) = NN(S.N2)
                        'Find number of ribs that can be placed
                        Dim L1 As Double = Lnodes3D(N1(0), N1(1))
                        ' Ribs start at Xoff1 and repeat every AS1 along the wale. For L1 = 10,
                        ' Xoff1 = 1 and AS1 = 2, Int(4.5) = 4, so 5 anchors sit at 1, 3, 5, 7 and
                        ' 9. Each one is aimed at node S.N2 and gets an ID suffix "_0" to "_4".
                        Dim nCount As Integer = Int((L1 - S.Xoff1) / AS1)
                        Dim MyDel As Double
                        For I = 0 To nCount
                            MyDel = S.Xoff1 + I * AS1
                            Call Find_PointSegmentFromOffset(N1(0).X, N1(0).Y, N1(0).Z, N1(1).X, N1(1).Y, N1(1).Z, MyDel, N2(0).X, N2(0).Y, N2(0).Z)
                            MyRes = GEN3D_AnchorSingle(MyN, MyID & "_" & CStr(I), N2(0), S, MyU, N2(1), WaleW + 0.6)
                            MyS = MyS & MyRes
                            MyS = MyS & vbCrLf
                        Next


                    End If
                ElseIf Not S.UseNode2 Then
                    'The end point of the line is referred to the end point of a wale.
                    If S.UseWale1 Then
                        ReDim N1(1)
                        ReDim N2(0)
                        N1(0) = NN(WL(S.WS_Index1).N1)
                        N1(1) = NN(WL(S.WS_Index1).N2)
                        N1(0).Z = WL(S.WS_Index1).Z
                        N1(1).Z = WL(S.WS_Index1).Z
                        ReDim N2(0)
                        WaleW = WaleSegment_PlanWidth(WL(S.WS_Index1), WaleSections, DS, WP)
                        WaleW = WaleW / ScaleF


                        Try
                            AS1 = DS(WP(WL(S.WS_Index1).WP_Index).DS_Index).Supports(WL(S.WS_Index1).SP_Index).S
                        Catch ex As Exception
                            AS1 = 1.0#
                        End Try
                        If AS1 <= 0 Then AS1 = 1.0#
                        ' AutoGEN produces a row of anchors along the whole wale; otherwise a
                        ' single anchor is placed Xoff1 along it.
                        If S.AutoGEN Then
                            MyRes = GEN3D_AnchorLine(MyN, MyID, N1, S, AS1, S.angleB, S.angleZ, MyU)
                        Else
                            Call Find_PointSegmentFromOffset(N1(0).X, N1(0).Y, N1(0).Z, N1(1).X, N1(1).Y, N1(1).Z, S.Xoff1, N2(0).X, N2(0).Y, N2(0).Z)
                            ' BK is the wale's plan direction in degrees plus 90, i.e. square to
                            ' the wale; the user angle angleB is added on top.
                            BK = FindAnglefromX(N1(1).X, N1(1).Y, N1(0).X, N1(0).Y) * 180.0# / Math.PI + 90.0#
                            Call Find_PointSegmentFromOffset(N1(0).X, N1(0).Y, N1(0).Z, N1(1).X, N1(1).Y, N1(1).Z, S.Xoff1, N2(0).X, N2(0).Y, N2(0).Z)
                            MyRes = GEN3D_AnchorSingle(MyN, MyID, N2(0), S, BK + S.angleB, S.angleZ, MyU, WaleW + 0.6)
                            ' The plate node is moved back by the wale header offset uy along the
                            ' anchor direction before the reaction block is written.
                            OffSetNode(N2(0), -uy, BK + S.angleB, MyPhi - 90)
                            MyS2 = GEN3D_FixedReaction(MyID & "PLATE", N2, BK + S.angleB, 90.0# - MyPhi, D1, 0.05, mydx, 0.0#)
                        End If
                        MyS = MyS & MyRes & MyS2
                        MyS = MyS & vbCrLf
                    Else
                        ' Free-standing anchor at node N1 with a fixed extension of 0.6.
                        If Not S.UseWale1 Then
                            ReDim N1(0)
                            N1(0) = NN(S.N1)
                            MyRes = GEN3D_AnchorSingle(MyN, MyID, N1(0), S, S.angleB, S.angleZ, MyU, 0.6)
                            MyS = MyS & MyRes
                            MyS = MyS & vbCrLf
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
        End Try

        ' The return value is only assigned when some text was built; if not, the function returns
        ' Nothing rather than an empty string.
        If MyS <> "" Then GEN3D_Anchor3D = MyS
    End Function
    ''' <summary>
    ''' Writes one AnchorSimple record with caller-supplied plan and vertical angles. Size holds
    ''' Lfix;Lfree;Lextend, and Dfree is the diameter of a circle with area Afree divided by ScaleF.
    ''' For example, Afree = π with ScaleF = 12 gives 2/12 ≈ 0.1667.
    ''' </summary>
    Function GEN3D_AnchorSingle(ByRef MyN As Integer, ByRef MyID As Integer, ByRef NN1 As NODE, ByRef ANCH3D As Anchor3D, ByRef Aplan As Double, ByRef Az As Double, ByRef MyU As Integer, ByRef Lextend As Double) As String
        Dim MyS As String = "AnchorSimple" & vbCrLf
        Dim MP As String = ";"
        Dim L1, L2, Xoff1, Dfix, Dfree As Double
        Dim ScaleF As Double = 12.0#
        If MyU >= 2 Then
            'use metric units
            ScaleF = MODprojectInfo.GeneralInfo.ConvLD
        End If


        L1 = ANCH3D.Lfix
        L2 = ANCH3D.Lfree
        Dfree = Math.Sqrt(4.0 * Tiebacks(ANCH3D.TB_Index).Afree / (ScaleF ^ 2 * Math.PI))
        Dfix = Tiebacks(ANCH3D.TB_Index).Dfix / ScaleF
        MyS = MyS & "ID: " & CStr(MyID) & vbCrLf
        MyS = MyS & "Node: " & CStr(NN1.X) & MP & CStr(NN1.Y) & MP & CStr(NN1.Z) & vbCrLf
        MyS = MyS & "Size: " & CStr(L1) & MP & CStr(L2) & MP & CStr(Lextend) & vbCrLf
        MyS = MyS & "Angles: " & CStr(Aplan) & MP & CStr(Az) & vbCrLf
        MyS = MyS & "Dfix: " & CStr(Dfix) & vbCrLf
        MyS = MyS & "Dfree: " & CStr(Dfree) & vbCrLf

        MyS = MyS & "End" & vbCrLf
        Return MyS
    End Function
    ''' <summary>
    ''' Writes one AnchorSimple record aimed from NN1 to NN2, deriving the angles from the two
    ''' nodes. Az = asin((z1 - z2)/Ln) is positive when NN1 is above NN2: z1 = 0, z2 = -5 and Ln =
    ''' 10 give 30 degrees.
    ''' </summary>
    Function GEN3D_AnchorSingle(ByRef MyN As Integer, ByRef MyID As String, ByRef NN1 As NODE, ByRef ANCH3D As Anchor3D, ByRef MyU As Integer, ByRef NN2 As NODE, ByRef Lextend As Double) As String
        Dim MyS As String = "AnchorSimple" & vbCrLf
        Dim MP As String = ";"
        Dim L1, L2, Xoff1, Dfix, Dfree As Double
        Dim ScaleF As Double = 12.0#
        If MyU >= 2 Then
            ScaleF = MODprojectInfo.GeneralInfo.ConvLD
        End If

        Dim j As Integer, k As Integer
        Dim Ln As Double = Math.Sqrt((NN2.X - NN1.X) ^ 2 + (NN2.Y - NN1.Y) ^ 2 + (NN2.Z - NN1.Z) ^ 2)
        Dim Aplan As Double = FindAnglefromX(NN2.X, NN2.Y, NN1.X, NN1.Y) * 180.0# / Math.PI

        Dim Az As Double = Math.Asin((NN1.Z - NN2.Z) / Ln) * 180.0# / Math.PI

        L1 = ANCH3D.Lfix
        L2 = ANCH3D.Lfree
        ' The free length written is the node-to-node distance minus Lfix, replacing the stored
        ' Lfree; Ln = 10 with Lfix = 4 writes 6.
        L2 = Ln - L1 'This is the specified length
        Dfree = Math.Sqrt(4.0# * Tiebacks(ANCH3D.TB_Index).Afree / (ScaleF ^ 2 * Math.PI))
        Dfix = Tiebacks(ANCH3D.TB_Index).Dfix / ScaleF
        Xoff1 = ANCH3D.Xoff1
        MyS = MyS & "ID: " & CStr(MyID) & vbCrLf
        MyS = MyS & "Node: " & CStr(NN1.X) & MP & CStr(NN1.Y) & MP & CStr(NN1.Z) & vbCrLf
        MyS = MyS & "Size: " & CStr(L1) & MP & CStr(L2) & MP & CStr(Lextend) & vbCrLf
        MyS = MyS & "Angles: " & CStr(Aplan) & MP & CStr(Az) & vbCrLf
        MyS = MyS & "Dfix: " & CStr(Dfix) & vbCrLf
        MyS = MyS & "Dfree: " & CStr(Dfree) & vbCrLf


        MyS = MyS & "End" & vbCrLf
        Return MyS
    End Function
    ''' <summary>
    ''' Writes one AnchorLine record listing every node of the path. Size holds Lfix;Lfree and a
    ''' fixed extension of 1.5, or 0.6 when MyU is 2 or more. s0 is the start offset and sn the
    ''' spacing between anchors.
    ''' </summary>
    Function GEN3D_AnchorLine(ByRef MyN As Integer, ByRef MyID As Integer, ByRef NN1() As NODE, ByRef ANCH3D As Anchor3D, ByRef MySpace As Double, ByRef Aplan As Double, ByRef Az As Double, ByRef MyU As Integer) As String
        Dim MyS As String = "AnchorLine" & vbCrLf
        Dim MP As String = ";"
        Dim L1, L2, Xoff1, s0, sn, Dfix, Dfree As Double
        Dim ScaleF As Double = 12.0#
        If MyU >= 2 Then
            ScaleF = MODprojectInfo.GeneralInfo.ConvLD
        End If
        L1 = ANCH3D.Lfix
        L2 = ANCH3D.Lfree
        Xoff1 = 1.5
        If MyU >= 2 Then Xoff1 = 0.6
        Dfree = Math.Sqrt(4.0 * Tiebacks(ANCH3D.TB_Index).Afree / (ScaleF ^ 2 * Math.PI))
        Dfix = Tiebacks(ANCH3D.TB_Index).Dfix / ScaleF
        s0 = ANCH3D.Xoff1
        sn = MySpace
        MyS = MyS & "ID: " & CStr(MyID) & vbCrLf
        Dim I As Integer
        For I = 0 To NN1.GetUpperBound(0)
            MyS = MyS & "Node: " & CStr(NN1(I).X) & MP & CStr(NN1(I).Y) & MP & CStr(NN1(I).Z) & vbCrLf
        Next
        MyS = MyS & "Size: " & CStr(L1) & MP & CStr(L2) & MP & CStr(Xoff1) & vbCrLf
        ' Angles are written as (90 - Az) first and plan angle second, the reverse order from
        ' AnchorSimple.
        MyS = MyS & "Angles: " & CStr(90.0# - Az) & MP & CStr(Aplan) & vbCrLf
        MyS = MyS & "Dfix: " & CStr(Dfix) & vbCrLf
        MyS = MyS & "Dfree: " & CStr(Dfree) & vbCrLf
        MyS = MyS & "s0: " & CStr(s0) & vbCrLf
        MyS = MyS & "sn: " & CStr(sn) & vbCrLf
        MyS = MyS & "End" & vbCrLf
        Return MyS
    End Function

    ''' <summary>
    ''' Writes one Tierod record: "Node" lines give the first path and "NodeB" lines the second. s0
    ''' and s0b are the start offsets Xoff1 and Xoff2, and sn and snb both carry the same spacing.
    ''' Both extensions are a fixed 0.6 whatever the unit system.
    ''' </summary>
    Function GEN3D_TierodLine(ByRef MyN As Integer, ByRef MyID As Integer, ByRef NN1() As NODE, ByRef NN2() As NODE, ByRef ANCH3D As Anchor3D, ByRef MySpace As Double, ByRef MyU As Integer) As String
        Dim MyS As String = "Tierod" & vbCrLf
        Dim MP As String = ";"
        Dim Lx1, Lx2, Dfix, Dfree, sx0, sxn, As1, As2 As Double
        Dim ScaleF As Double = 12.0#
        If MyU >= 2 Then
            ScaleF = MODprojectInfo.GeneralInfo.ConvLD
        End If
        Lx1 = 0.6
        Lx2 = 0.6
        Dfree = Math.Sqrt(4.0 * Tiebacks(ANCH3D.TB_Index).Afree / (ScaleF ^ 2 * Math.PI))
        Dfix = Tiebacks(ANCH3D.TB_Index).Dfix 'No conversion needed
        sx0 = ANCH3D.Xoff1
        sxn = ANCH3D.Xoff2
        As1 = MySpace
        As2 = MySpace
        MyS = MyS & "ID: " & CStr(MyID) & vbCrLf
        Dim I As Integer
        For I = 0 To NN1.GetUpperBound(0)
            MyS = MyS & "Node: " & CStr(NN1(I).X) & MP & CStr(NN1(I).Y) & MP & CStr(NN1(I).Z) & vbCrLf
        Next
        For I = 0 To NN2.GetUpperBound(0)
            MyS = MyS & "NodeB: " & CStr(NN2(I).X) & MP & CStr(NN2(I).Y) & MP & CStr(NN2(I).Z) & vbCrLf
        Next
        ' The "rad" field carries Dfree, the area-derived diameter scaled by ScaleF.
        MyS = MyS & "rad: " & CStr(Dfree) & vbCrLf
        MyS = MyS & "s0: " & CStr(sx0) & vbCrLf
        MyS = MyS & "s0b: " & CStr(sxn) & vbCrLf
        MyS = MyS & "sn: " & CStr(As1) & vbCrLf
        MyS = MyS & "snb: " & CStr(As2) & vbCrLf
        MyS = MyS & "ext: " & CStr(Lx1) & vbCrLf
        MyS = MyS & "extb: " & CStr(Lx2) & vbCrLf
        MyS = MyS & "End" & vbCrLf
        Return MyS
    End Function

End Module
