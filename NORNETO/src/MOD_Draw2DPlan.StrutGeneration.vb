' Builds the text command blocks that describe tie rods and struts as 3D members, one string per
' member, with each block opened by a type keyword and closed by "End". GEN3D_Strut3D is the
' dispatcher. It decides from the construction-stage flags whether a strut exists at stage MyN. It
' then tries perimeter-based generation first, and otherwise works out cut planes and end nodes
' from the wales the strut bears on. Finally it hands the geometry to GEN3D_Strut for a single
' member or GEN3D_StrutLine for a repeated row. Lengths go through one divisor: 12 by default, or
' GeneralInfo.ConvLD when MyU is 2 or more.
Partial Module MOD_Draw2DPlan

    ''' <summary>
    ''' Emits a "TierodSimple" block for one tie rod, listing every node of NN1 as "Node:" lines and
    ''' every node of NN2 as "NodeB:" lines. The section is written as a radius derived from the
    ''' tieback's free area.
    ''' </summary>
    Public Function GEN3D_TierodSingle(ByRef MyN As Integer, ByRef MyID As Integer, ByRef NN1() As NODE, ByRef NN2() As NODE, ByRef ANCH3D As Anchor3D, ByRef MyU As Integer) As String
        Dim sCmd As String
        Dim sE As String = ";"
        Dim ext, extb, F, TH1, TH2 As Double
        Dim A, i As Integer
        Dim C1, C2, Off1, Off2 As Double
        Dim ConvF As Double = 12
        ' The same unit rule is used by every generator in this module, so output sizes stay
        ' consistent between tie rods and struts.
        If MyU >= 2 Then ConvF = GeneralInfo.ConvLD
        ' Both end extensions are fixed at 0.6 and do not depend on the tieback data.
        ext = 0.6
        extb = 0.6
        ' F is the diameter of a circle whose area is Afree after dividing by ConvF squared. For
        ' example, with ConvF 12 and Afree about 113.1 (36π), 4·36π/(144π) gives 1, so F is 1 and
        ' the emitted radius is 0.5.
        F = Math.Sqrt(4 * (Tiebacks(ANCH3D.TB_Index).Afree) / ((ConvF ^ 2) * Math.PI))
        TH1 = Tiebacks(ANCH3D.TB_Index).Dfix
        Off1 = ANCH3D.Xoff1
        Off2 = ANCH3D.Xoff2

        sCmd = "TierodSimple" & vbCrLf
        sCmd = sCmd & "ID: " & MyID & vbCrLf
        ' GetUpperBound is used, so an empty array (upper bound -1) writes no node lines rather
        ' than failing.
        For i = 0 To NN1.GetUpperBound(0)
            sCmd = sCmd & "Node: " & NN1(i).X & sE & NN1(i).Y & sE & NN1(i).Z & vbCrLf
        Next
        For i = 0 To NN2.GetUpperBound(0)
            sCmd = sCmd & "NodeB: " & NN2(i).X & sE & NN2(i).Y & sE & NN2(i).Z & vbCrLf
        Next
        sCmd = sCmd & "ext: " & ext & vbCrLf
        sCmd = sCmd & "extb: " & extb & vbCrLf

        sCmd = sCmd & "rad: " & F / 2 & vbCrLf
        sCmd = sCmd & "End" & vbCrLf

        GEN3D_TierodSingle = sCmd
    End Function

    ''' <summary>
    ''' Returns the command text for strut S at stage MyN, or leaves the result unset when the strut
    ''' is inactive or nothing was appended. Any exception thrown inside the Try ends generation,
    ''' and whatever text was collected before it is still returned.
    ''' </summary>
    Public Function GEN3D_Strut3D(ByVal MyN As Integer, ByRef MyID As String, ByRef S As Strut3D, ByRef NN() As NODE, ByRef DS() As DesignSection, ByRef WP() As WallPerimeter,
                      ByRef WL() As WaleSegment, ByRef MyU As Integer, ByRef NV() As NODE_VAR, ByRef PER() As Perimeter3D) As String

        Dim sCmd As String
        Dim sCMD2 As String
        Dim Plane1 As New Mod_Math.Plane, Plane2 As New Mod_Math.Plane, Offset1, Offset2 As Double
        Plane1.Name = "Cut Plane 1"
        Plane2.Name = "Cut Plane 2"
        Dim ConvF As Double = 12
        If MyU >= 2 Then ConvF = GeneralInfo.ConvLD

        Try


            Dim MyTemp As String
            Dim IsActive As Boolean
            Dim Index1, tt1 As Integer
            Dim WalePW1, WalePW2 As Double
            Dim WA1 As Boolean
            Dim AngleZ, AngleZ2, ExtS, Ext1, Ext2, s1, s2, FreeL As Double
            Dim Na, Nb As NODE
            Dim ii As Integer
            ' Activity is read from the wale's support when the strut has no user override and
            ' sits on wale 1; otherwise the strut's own IsActive array is used. s1, the spacing
            ' for repeated struts, comes from that support's S when available, else from S.S.
            If S.UserActive = False And S.UseWaleN1 = True Then
                '71 Check if this strut is active
                WA1 = True
                Index1 = WP(WL(S.WL1_Index).WP_Index).DS_Index
                tt1 = WL(S.WL1_Index).SP_Index
                If tt1 >= 0 Then s1 = DS(Index1).Supports(tt1).S Else s1 = S.S
                If WL(S.WL1_Index).UserActive = False And tt1 >= 0 Then
                    ' The stage index is clamped to the last array entry. For example, MyN 5 with
                    ' IsActive bounds 0..2 reads entry 2, so later stages reuse the last known
                    ' state.
                    ii = Math.Min(MyN, DS(Index1).Supports(tt1).IsActive.GetUpperBound(0))
                    WA1 = DS(Index1).Supports(tt1).IsActive(ii)
                Else
                    ii = Math.Min(MyN, WL(S.WL1_Index).IsActive.GetUpperBound(0))
                    WA1 = WL(S.WL1_Index).IsActive(ii)
                End If
            Else
                ii = Math.Min(MyN, S.IsActive.GetUpperBound(0))
                WA1 = S.IsActive(ii)
                s1 = S.S
            End If
            ' An inactive strut produces no text. An active one is first offered to
            ' GEN3D_3DStrutFromPerimeter; if IsActive is True after that call, its string is the
            ' whole result and every wale case below is skipped.
            If WA1 = False Then Exit Try
            '72 if active write the string
            'Case 1: strut not placed on a wale (simple 3d strut, from perimeter)
            'Case 2:strut placed on wale 1 AND raker
            'Case 3 : strut placed on both wales
            'Case 4: strut placed only ON WALE 1
            sCmd = GEN3D_3DStrutFromPerimeter(MyN, MyID, S, NN, 0, 0, True, WL, WP, PER, NV, MyU, IsActive)

            'now compute width substractions
            If IsActive = True Then
                '731    here I'm not changing the strut size
                sCMD2 = sCMD2 & sCmd
                GoTo searchend
            Else
                ' Wale plan widths are converted to output units. If the lookup throws, the width
                ' stays 0, which means no width is subtracted later.
                If S.UseWaleN1 Then
                    Try
                        WalePW1 = WaleSegment_PlanWidth(WL(S.WL1_Index), WaleSections, DS, WP)
                        WalePW1 = WalePW1 / ConvF
                    Catch ex As Exception

                    End Try
                End If
                If S.UseWaleN2 Then
                    Try
                        WalePW2 = WaleSegment_PlanWidth(WL(S.WL2_Index), WaleSections, DS, WP)
                        WalePW2 = WalePW2 / ConvF
                    Catch ex As Exception

                    End Try
                End If
            End If

            ' Raker on wale 1: the strut starts on the wale line and its far end is found by
            ' swinging down by AngleZ over the free length.
            If S.UseWaleN1 And S.IsRaker = True Then
                '8 Case 2:strut placed on wale 1 AND raker
                Dim Nodei() As NODE = {NN(WL(S.WL1_Index).N1), NN(WL(S.WL1_Index).N2)}
                Dim NodeA(1) As NODE
                Dim NTemp As NODE
                Nodei(0).Z = WL(S.WL1_Index).Z
                Nodei(1).Z = WL(S.WL1_Index).Z
                ' The wale's two nodes are swapped when the strut's N1 is the wale's second node,
                ' so Nodei(0) is always the end shared with the strut and offsets are measured
                ' from it.
                If S.N1 = WL(S.WL1_Index).N2 Then
                    NTemp = Nodei(0)
                    Nodei(0) = Nodei(1)
                    Nodei(1) = NTemp
                End If
                ' The wale line is shifted in plan by the negative plan width. This moves the
                ' start line off the wale face before the raker geometry is built.
                If WalePW1 > 0 Then
                    'substract with
                    Ext1 = -(WalePW1)
                    Offset_NodePathXYplane(Nodei, Nodei, Ext1, False)
                End If

                ' Plane1 is a vertical plane through the wale line, shifted parallel by the wale
                ' plan width; it is passed on as the cut plane at the strut's first end.
                Plane1.SetVerticalFromTwoPoints(Nodei(0), Nodei(1))
                Offset1 = WaleSegment_PlanWidth(WL(S.WL1_Index), WaleSections, DS, WP) / ConvF
                Plane1.ParallelOffset(Offset1)
                '2A compute the geometry on wale 1



                'Now cut the strut with raker
                NodeA(0) = Nodei(0)
                NodeA(1) = Nodei(1)
                Dim Offsetnow As Double
                Dim hhh As Integer

                '9 rotate the strut around wale 1
                '9-1 first find the length
                Try
                    ' The free length comes from the wale's support. If the support cannot be
                    ' read, 1.0 is used, and a user length (UseCustomL) overrides both.
                    Index1 = WL(S.WL1_Index).SP_Index
                    FreeL = DS(WP(WL(S.WL1_Index).WP_Index).DS_Index).Supports(Index1).Lfree
                Catch ex As Exception
                    FreeL = 1.0
                End Try
                'now set length if userdefined
                If S.UseCustomL Then FreeL = S.Luser
                '9-2 now find desplacement
                AngleZ = S.AngleZ * Math.PI / 180.0
                ' Horizontal run of the raker. For example, FreeL 10 and AngleZ 30° give Ext1 =
                ' -8.66, and the next step lowers both far nodes by 10·sin 30° = 5.
                Ext1 = -(FreeL * Math.Cos(AngleZ))
                Offset_NodePathXYplane(Nodei, NodeA, Ext1, False)
                '9-3 Now find node shift
                NodeA(0).Z = Nodei(0).Z - FreeL * Math.Sin(AngleZ)
                NodeA(1).Z = Nodei(1).Z - FreeL * Math.Sin(AngleZ)
                ' Plane2 is vertical through the lowered far line and serves as the cut plane at
                ' the raker's second end.
                Plane2.SetVerticalFromTwoPoints(NodeA(0), NodeA(1))
                If S.GenMultiple Then
                    ' Because S is passed ByRef, this overwrites the caller's OFFset2 so the row
                    ' of rakers starts at the same offset on both lines; GEN3D_StrutLine writes it
                    ' as s0b.
                    S.OFFset2 = S.OFFset1

                    sCmd = GEN3D_StrutLine(MyN, MyID, Nodei, NodeA, S, 0, 0, True, True, MyU, Plane1, Plane2)


                Else
                    Dim Na1 As NODE
                    Dim NA2 As NODE
                    ' A single raker uses the point at OFFset1 along the wale line and the
                    ' matching point at the same offset along the lowered line.
                    Find_PointSegmentFromOffset(Nodei(0).X, Nodei(0).Y, Nodei(0).Z, Nodei(1).X, Nodei(1).Y, Nodei(1).Z, S.OFFset1, Na1.X, Na1.Y, Na1.Z)
                    Find_PointSegmentFromOffset(NodeA(0).X, NodeA(0).Y, NodeA(0).Z, NodeA(1).X, NodeA(1).Y, NodeA(1).Z, S.OFFset1, NA2.X, NA2.Y, NA2.Z)
                    sCmd = GEN3D_Strut(MyN, MyID, Na1, NA2, S, 0, 0, True, True, MyU, Plane1, Plane2)

                End If
                sCMD2 = sCMD2 & sCmd
            ElseIf S.UseWaleN1 And S.UseWaleN2 Then

                '8-2
                'Get 1st plane
                Dim Nodei() As NODE = {NN(WL(S.WL1_Index).N1), NN(WL(S.WL1_Index).N2)}
                ' Struts spanning two wales: each wale gives a vertical cut plane offset by its
                ' plan width, and the end points are taken at OFFset1 on wale 1 and OFFset2 on
                ' wale 2.
                Dim Node2(1) As NODE
                Dim NTemp As NODE


                Nodei(0).Z = WL(S.WL1_Index).Z
                Nodei(1).Z = WL(S.WL1_Index).Z
                If S.N1 = WL(S.WL1_Index).N2 Then
                    NTemp = Nodei(0)
                    Nodei(0) = Nodei(1)
                    Nodei(1) = NTemp
                End If
                Plane1.SetVerticalFromTwoPoints(Nodei(0), Nodei(1))
                Offset1 = WaleSegment_PlanWidth(WL(S.WL1_Index), WaleSections, DS, WP) / ConvF
                Plane1.ParallelOffset(Offset1)
                '2A compute the geometry on wale 1


                'now plane 2
                '2C compute the geometry on wale 2
                Node2(0) = NN(WL(S.WL2_Index).N1)
                Node2(1) = NN(WL(S.WL2_Index).N2)
                Node2(0).Z = WL(S.WL2_Index).Z
                Node2(1).Z = WL(S.WL2_Index).Z
                ' The wale-2 nodes are ordered so Node2(0) is the end matching the strut's N2,
                ' mirroring the wale-1 swap.
                If S.N2 = WL(S.WL2_Index).N2 Then
                    NTemp = Node2(0)
                    Node2(0) = Node2(1)
                    Node2(1) = NTemp
                End If
                Plane2.SetVerticalFromTwoPoints(Node2(0), Node2(1))
                Offset2 = WaleSegment_PlanWidth(WL(S.WL2_Index), WaleSections, DS, WP) / ConvF
                Plane2.ParallelOffset(Offset2)
                'end plane 2

                If S.GenMultiple Then
                    sCmd = GEN3D_StrutLine(MyN, MyID, Nodei, Node2, S, 0, 0, True, True, MyU, Plane1, Plane2)




                Else
                    Dim Na1, Nb1 As NODE
                    Find_PointSegmentFromOffset(Nodei(0).X, Nodei(0).Y, Nodei(0).Z, Nodei(1).X, Nodei(1).Y, Nodei(1).Z, S.OFFset1, Na1.X, Na1.Y, Na1.Z)
                    Find_PointSegmentFromOffset(Node2(0).X, Node2(0).Y, Node2(0).Z, Node2(1).X, Node2(1).Y, Node2(1).Z, S.OFFset2, Nb1.X, Nb1.Y, Nb1.Z)
                    ' Only this single two-wale case passes the wale plan widths as the end
                    ' extensions; the repeated two-wale line uses zero extensions.
                    sCmd = GEN3D_Strut(MyN, MyID, Na1, Nb1, S, WalePW1, WalePW2, True, True, MyU, Plane1, Plane2)


                End If
                sCMD2 = sCMD2 & sCmd
            ElseIf S.UseWaleN1 And S.UseWaleN2 = False Then
                '8-3 strut to wale1 only

                'Get 1st plane
                Dim Nodei() As NODE = {NN(WL(S.WL1_Index).N1), NN(WL(S.WL1_Index).N2)}
                Dim Node2(1) As NODE
                Dim NTemp As NODE
                Nodei(0).Z = WL(S.WL1_Index).Z
                Nodei(1).Z = WL(S.WL1_Index).Z
                ' Wale 1 only: every strut in the row runs from a point along wale 1 to the fixed
                ' node N2, and only the wale end is flagged for cutting.
                If S.GenMultiple Then
                    Plane1.SetVerticalFromTwoPoints(Nodei(0), Nodei(1))
                    Offset1 = WaleSegment_PlanWidth(WL(S.WL1_Index), WaleSections, DS, WP) / ConvF
                    Plane1.ParallelOffset(Offset1)
                    '2A compute the geometry on wale 1
                    Node2(1) = NN(S.N2)


                    'Figure out how many extra strut are needed
                    Dim a1 As Double = Lnodes3D(Nodei(0), Nodei(1))
                    Dim Off2, Off3 As Double
                    ' Number of extra struts along the wale. For example, wale length 20, OFFset1
                    ' 2 and spacing 5 give Int(18/5) = 3, so the loop writes four struts at
                    ' offsets 2, 7, 12 and 17.
                    Dim MaxCuts As Integer = Int((a1 - S.OFFset1) / s1)
                    Dim i As Integer
                    For i = 0 To MaxCuts
                        Off2 = S.OFFset1 + i * s1
                        Find_PointSegmentFromOffset(Nodei(0).X, Nodei(0).Y, Nodei(0).Z, Nodei(1).X, Nodei(1).Y, Nodei(1).Z, Off2, Node2(0).X, Node2(0).Y, Node2(0).Z)

                        sCmd = GEN3D_Strut(MyN, 0, Node2(0), Node2(1), S, 0, 0, True, False, MyU, Plane1, Plane2)
                        ' Each strut is generated with ID 0 and the "ID: 0" line is then rewritten
                        ' to MyID_i, giving IDs such as MyID_0 … MyID_3. The replacement depends
                        ' on GEN3D_Strut writing exactly "ID: 0" followed by a line break.
                        sCmd = sCmd.Replace("ID: 0" & vbCrLf, "ID: " & MyID & "_" & i & vbCrLf)
                        sCMD2 = sCMD2 & sCmd
                        sCMD2 = sCMD2 & vbCrLf
                    Next
                Else
                    ' Single strut on wale 1 only: it starts at OFFset1 along the wale and ends at
                    ' node N2, with no wale-width extension.
                    Find_PointSegmentFromOffset(Nodei(0).X, Nodei(0).Y, Nodei(0).Z, Nodei(1).X, Nodei(1).Y, Nodei(1).Z, S.OFFset1, Node2(0).X, Node2(0).Y, Node2(0).Z)
                    Node2(1) = NN(S.N2)
                    sCmd = GEN3D_Strut(MyN, MyID, Node2(0), Node2(1), S, 0, 0, True, False, MyU, Plane1, Plane2)
                    sCMD2 = sCMD2 & sCmd
                    sCMD2 = sCMD2 & vbCrLf
                End If


            ElseIf S.UseWaleN1 = False And S.UseWaleN2 Then
                '8-4 strut to wale2 only

                'Get 2nd plane

                Dim Nodei() As NODE = {NN(WL(S.WL2_Index).N1), NN(WL(S.WL2_Index).N2)}
                ' Wale 2 only, mirrored: points are taken along wale 2 from OFFset2 and each strut
                ' ends at node N1.
                Dim Node2(1) As NODE
                Dim NTemp As NODE
                Nodei(0).Z = WL(S.WL2_Index).Z
                Nodei(1).Z = WL(S.WL2_Index).Z
                If S.GenMultiple Then
                    Plane1.SetVerticalFromTwoPoints(Nodei(0), Nodei(1))
                    Offset1 = WaleSegment_PlanWidth(WL(S.WL2_Index), WaleSections, DS, WP) / ConvF
                    Plane1.ParallelOffset(Offset1)
                    '2A compute the geometry on wale 2
                    Node2(1) = NN(S.N1)


                    'Figure out how many extra strut are needed
                    Dim a1 As Double = Lnodes3D(Nodei(0), Nodei(1))
                    Dim Off2, Off3 As Double
                    ' Here UseWaleN1 is False, so s1 was set from S.S earlier and that is the
                    ' spacing used along wale 2.
                    Dim MaxCuts As Integer = Int((a1 - S.OFFset2) / s1)
                    Dim i As Integer
                    For i = 0 To MaxCuts
                        Off2 = S.OFFset2 + i * s1
                        Find_PointSegmentFromOffset(Nodei(0).X, Nodei(0).Y, Nodei(0).Z, Nodei(1).X, Nodei(1).Y, Nodei(1).Z, Off2, Node2(0).X, Node2(0).Y, Node2(0).Z)

                        sCmd = GEN3D_Strut(MyN, 0, Node2(0), Node2(1), S, 0, 0, True, False, MyU, Plane1, Plane2)
                        sCmd = sCmd.Replace("ID: 0" & vbCrLf, "ID: " & MyID & "_" & i & vbCrLf)
                        sCMD2 = sCMD2 & sCmd
                        sCMD2 = sCMD2 & vbCrLf
                    Next
                Else
                    Find_PointSegmentFromOffset(Nodei(0).X, Nodei(0).Y, Nodei(0).Z, Nodei(1).X, Nodei(1).Y, Nodei(1).Z, S.OFFset2, Node2(0).X, Node2(0).Y, Node2(0).Z)
                    Node2(1) = NN(S.N1)
                    sCmd = GEN3D_Strut(MyN, MyID, Node2(0), Node2(1), S, 0, 0, True, False, MyU, Plane1, Plane2)
                    sCMD2 = sCMD2 & sCmd
                    sCMD2 = sCMD2 & vbCrLf
                End If
            Else
                '9 strut to no wale

                Dim Na1 As NODE = NODES(S.N1)
                ' Strut on no wale: both ends are taken straight from the module-level NODES array
                ' by N1 and N2 rather than from NN, and no end is flagged for cutting.
                Dim Nb1 As NODE = NODES(S.N2)
                sCmd = GEN3D_Strut(MyN, MyID, Na1, Nb1, S, 0, 0, False, False, MyU, Plane1, Plane2)
                sCMD2 = sCMD2 & sCmd
                sCMD2 = sCMD2 & vbCrLf
                GoTo searchend
            End If
searchend:
        Catch ex As Exception

        End Try

        ' The result is assigned only when some text was appended; otherwise the function returns
        ' its default value.
        If sCMD2 <> "" Then GEN3D_Strut3D = sCMD2
    End Function

    ''' <summary>
    ''' Emits a "StrutSimple" block for one straight member between NN1 and NN2. The block holds the
    ''' section type and dimensions in output units, followed by the end extensions OFF1 and OFF2.
    ''' </summary>
    Public Function GEN3D_Strut(ByRef MyN As Integer, ByRef MyID As Integer, ByRef NN1 As NODE, ByRef NN2 As NODE, ByRef STR3D As Strut3D, ByRef OFF1 As Double, ByRef OFF2 As Double, ByVal BCutA As Boolean, ByVal BCutB As Boolean, ByRef MyU As Integer, ByRef P1 As Mod_Math.Plane, ByRef P2 As Mod_Math.Plane) As String
        Dim sCmd As String
        Dim sE As String = ";"
        Dim A, B, D, E1, ConvF As Double
        Dim i As Integer
        Dim cutA As String = "no"
        Dim cutB As String = "no"

        ConvF = 12
        If MyU >= 2 Then ConvF = GeneralInfo.ConvLD

        If BCutA Then cutA = "yes"
        If BCutB Then cutB = "yes"
        Dim Stype As String

        Dim Ddim As String
        Dim Bfunit As Double
        Dim tf, tw As Double
        ' Steel struts look up Struts by SP_Index and concrete struts look up Slabs by the same
        ' index. Pipe sizes are written as radius (half of D) and wall thickness.
        If STR3D.IsConcrete = False Then
            If Struts(STR3D.SP_Index).IsPipe Then
                '2 check if pipe
                Stype = "Pipe"
                Ddim = "rad: " & Math.Round((Struts(STR3D.SP_Index).D * 0.5) / ConvF, 4) & vbCrLf
                Ddim = Ddim & "T: " & Math.Round(Struts(STR3D.SP_Index).tP / ConvF, 4) & vbCrLf
            End If
            ' The beam test runs after the pipe test, so a section flagged as both ends up written
            ' as a beam.
            If Struts(STR3D.SP_Index).IsBeam Then
                'case2 beam
                Stype = "Beam"
                tf = Math.Round(Struts(STR3D.SP_Index).tf / ConvF, 5)
                tw = Math.Round(Struts(STR3D.SP_Index).tw / ConvF, 5)
                Ddim = "Height: " & Math.Round((Struts(STR3D.SP_Index).D) / ConvF, 4) & vbCrLf
                Ddim = Ddim & "Width: " & Math.Round((Struts(STR3D.SP_Index).bf) / ConvF, 4) & vbCrLf
                Ddim = Ddim & "T: " & tw & sE & tf & vbCrLf
                ' A flat beam is written with angle 0 and any other beam with angle 90.
                If Struts(STR3D.SP_Index).IsFlat Then
                    Ddim = Ddim & "Angles: 0" & vbCrLf
                End If
                If Struts(STR3D.SP_Index).IsFlat = False Then
                    Ddim = Ddim & "Angles: 90" & vbCrLf
                End If
            End If
        Else
            'Not Beam or pipe
            Stype = "Rect"
            ' Concrete struts are written as a rectangle, with D and Bf on one "Size:" line
            ' separated by a comma.
            Ddim = "Size: " & Math.Round(Slabs(STR3D.SP_Index).D / ConvF, 4) & ", " & Math.Round(Slabs(STR3D.SP_Index).Bf / ConvF, 4) & vbCrLf
        End If
        sCmd = "StrutSimple" & vbCrLf
        sCmd = sCmd & "ID: " & MyID & vbCrLf
        sCmd = sCmd & "Node:  " & NN1.X & sE & NN1.Y & sE & NN1.Z & vbCrLf
        sCmd = sCmd & "NodeB: " & NN2.X & sE & NN2.Y & sE & NN2.Z & vbCrLf
        sCmd = sCmd & "SType: " & Stype & vbCrLf
        sCmd = sCmd & Ddim
        ' The extensions are written unconverted, so callers pass them already in output units, as
        ' the wale widths divided by ConvF are.
        sCmd = sCmd & "ext: " & OFF1 & vbCrLf
        sCmd = sCmd & "extB: " & OFF2 & vbCrLf
        sCmd = sCmd & "End" & vbCrLf
        GEN3D_Strut = sCmd
    End Function


    ''' <summary>
    ''' Emits a "Strut" block for a row of members along two node paths. Every node of NN1 and NN2
    ''' is listed, so the row is laid out from the start offsets and the spacing rather than from
    ''' individual end points.
    ''' </summary>
    Public Function GEN3D_StrutLine(ByRef MyN As Integer, ByRef MyID As Integer, ByRef NN1() As NODE, ByRef NN2() As NODE, ByRef STR3D As Strut3D, ByRef OFF1 As Double, ByRef OFF2 As Double, ByVal BCutA As Boolean, ByVal BCutB As Boolean, ByRef MyU As Integer, ByRef P1 As Mod_Math.Plane, ByRef P2 As Mod_Math.Plane) As String
        Dim sCmd As String
        Dim sE As String = ";"
        Dim i As Integer
        Dim cutA As String = "no"
        Dim cutB As String = "no"
        Dim A, B, D, E1, ConvF As Double
        ConvF = 12
        If MyU >= 2 Then ConvF = GeneralInfo.ConvLD

        If BCutA Then cutA = "yes"
        If BCutB Then cutB = "yes"
        Dim Stype As String

        Dim Ddim As String
        Dim Bfunit As Double
        Dim tf, tw As Double
        If STR3D.IsConcrete = False Then
            If Struts(STR3D.SP_Index).IsPipe Then
                '2 check if pipe
                Stype = "Pipe"
                Ddim = "rad: " & Math.Round((Struts(STR3D.SP_Index).D * 0.5) / ConvF, 4) & vbCrLf
                Ddim = Ddim & "T: " & Math.Round(Struts(STR3D.SP_Index).tP / ConvF, 4) & vbCrLf
            End If
            If Struts(STR3D.SP_Index).IsBeam Then
                'case2 beam
                Stype = "Beam"
                tf = Math.Round(Struts(STR3D.SP_Index).tf / ConvF, 5)
                tw = Math.Round(Struts(STR3D.SP_Index).tw / ConvF, 5)
                Ddim = "Height: " & Math.Round((Struts(STR3D.SP_Index).D) / ConvF, 4) & vbCrLf
                Ddim = Ddim & "Width: " & Math.Round((Struts(STR3D.SP_Index).bf) / ConvF, 4) & vbCrLf
                Ddim = Ddim & "T: " & tw & sE & tf & vbCrLf
                If Struts(STR3D.SP_Index).IsFlat Then
                    Ddim = Ddim & "Angles: 0" & vbCrLf
                End If
                If Struts(STR3D.SP_Index).IsFlat = False Then
                    Ddim = Ddim & "Angles: 90" & vbCrLf
                End If
            End If

        Else
            ' Concrete rows write height and width on separate lines plus a fixed thickness of
            ' 0.01, unlike the single-strut block's "Size:" line.
            Stype = "Rect"
            Ddim = "Height: " & Math.Round((Slabs(STR3D.SP_Index).D) / ConvF, 4) & vbCrLf
            Ddim = Ddim & "Width: " & Math.Round((Slabs(STR3D.SP_Index).Bf) / ConvF, 4) & vbCrLf
            Ddim = Ddim & "T: " & 0.01 & vbCrLf
        End If
        sCmd = "Strut" & vbCrLf
        sCmd = sCmd & "ID: " & MyID & vbCrLf
        ' Each array entry becomes its own "Node:" or "NodeB:" line, in array order, so callers
        ' pass the paths already ordered from the strut's end.
        For i = 0 To NN1.GetUpperBound(0)
            sCmd = sCmd & "Node:  " & NN1(i).X & sE & NN1(i).Y & sE & NN1(i).Z & vbCrLf
        Next
        For i = 0 To NN2.GetUpperBound(0)
            sCmd = sCmd & "NodeB: " & NN2(i).X & sE & NN2(i).Y & sE & NN2(i).Z & vbCrLf
        Next
        sCmd = sCmd & "SType: " & Stype & vbCrLf
        sCmd = sCmd & Ddim
        ' Both paths use S as their spacing, with starts at OFFset1 and OFFset2. For example,
        ' OFFset1 2 and S 5 place members at 2, 7, 12 and so on along the first path.
        sCmd = sCmd & "s0: " & STR3D.OFFset1 & vbCrLf
        sCmd = sCmd & "sn: " & STR3D.S & vbCrLf
        sCmd = sCmd & "s0b: " & STR3D.OFFset2 & vbCrLf
        sCmd = sCmd & "snb: " & STR3D.S & vbCrLf
        sCmd = sCmd & "ext: " & OFF1 & vbCrLf
        sCmd = sCmd & "extB: " & OFF2 & vbCrLf
        sCmd = sCmd & "End" & vbCrLf
        GEN3D_StrutLine = sCmd
    End Function

End Module
