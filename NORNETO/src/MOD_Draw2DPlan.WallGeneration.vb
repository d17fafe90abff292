' Turns a wall's perimeter segments into keyed text records, one block per wall run, each ending
' with END. GEN3D_WallPerimeter groups connected segments into node chains with a length for each
' node, then hands each chain to GEN3D_WallSequence. That function lifts the nodes and lengths by
' a small Z step and picks a writer by WallType. The writers emit Node lines as X;Y;Z;length plus
' section data, divided by 12 when MyU is below 2 and by ConvLD otherwise.
' WallOffset_forExcavation gives a per-type offset under the same unit rule, and
' GEN3D_SupportIsActive reads a support's active flag for a phase index.
Partial Module MOD_Draw2DPlan
#Region "Geo3D general functions"
    ''' <summary>
    ''' Joins consecutive segments of WP.SEGS into chains as long as each segment starts at the end
    ''' node of the one before; a mismatch starts a new chain. A chain is written when a mismatch
    ''' starts a new chain and when the last segment is reached. Each record gets the ID MyID_i,
    ''' with i counting from 0 (e.g. "W1_0").
    ''' The return type is Object, and it stays Nothing if no record is written.
    ''' </summary>
    Function GEN3D_WallPerimeter(ByRef MyN As Integer, ByVal MyID As String, ByRef WP As WallPerimeter, ByRef NN() As NODE, ByRef DS() As DesignSection, ByRef MyU As Integer)
        '********************************************************
        ' DITACTUS FOR GEO3D MODULE
        ' ROUTINE TO PRINT IDEALIZED NODAL FRAME DEFINITION COMAPTIBLE WITH GEO3D MODULE
        '********************************************************
        Dim MyT As String = ""
        Dim BWrong As Boolean = False
        Dim rc As Integer = 0
        Dim ry As Double = 0
        ' ss holds the node indices of the chain being built and ll the length for each of those
        ' nodes; the two arrays are always resized together with ReDim Preserve, so they stay the
        ' same size.
        Dim ss(-1) As Integer
        Dim ll(-1) As Double
        Dim ic As Integer
        Dim MyNL() As NODE
        Dim Myi, MyN1, MyN2, MyU1 As Integer
        Dim IDP As String
        ' Starts at -1 because it is incremented before every write.
        Dim i As Integer = -1

        ' MyN1 picks the design section and MyN2 the wall inside it; every wall property used
        ' below comes from DS(MyN1).MyWall(MyN2).
        MyN1 = WP.DS_Index
        MyN2 = WP.W_Index
        ReDim Preserve ss(1)
        ReDim Preserve ll(1)
        ' SEGS must hold at least one segment: this read sits outside the Try, so an empty or
        ' missing SEGS raises to the caller.
        ss(0) = WP.SEGS(0).N1
        ss(1) = WP.SEGS(0).N2
        ' The first segment's toe type sets both end lengths; a FIXED toe uses the wall's L at
        ' each node.
        Select Case WP.SEGS(0).ToeType
            Case TOE_TYPE.FIXED
                ll(0) = DS(MyN1).MyWall(MyN2).L
                ll(1) = DS(MyN1).MyWall(MyN2).L
            Case TOE_TYPE.DISTANCE
                ' MyU1 has not been assigned yet and is 0, so this reads SEGS(0).L2.
                ll(0) = WP.SEGS(MyU1).L2
                ll(1) = WP.SEGS(0).L2
        End Select
        ' ic is the upper index of ss and ll; a fresh chain of one segment has two nodes, so ic =
        ' 1.
        ic = 1
        ' A single segment is handled apart: for a DISTANCE toe its bases are reset to L1 at the
        ' start node and L2 at the end, while the multi-segment path uses L2 for both ends of a
        ' chain's first segment.
        If WP.SEGS.GetUpperBound(0) = 0 Then
            'set the bases 
            Select Case WP.SEGS(0).ToeType
                Case TOE_TYPE.FIXED
                    ll(0) = DS(MyN1).MyWall(MyN2).L
                    ll(1) = DS(MyN1).MyWall(MyN2).L
                Case TOE_TYPE.DISTANCE
                    ll(0) = WP.SEGS(0).L1
                    ll(1) = WP.SEGS(0).L2
            End Select
            '
            ReDim Preserve MyNL(ic)
            i = i + 1
            For Myi = 0 To ic
                ' Nodes are copied out of the module-level NODES array by the indices held in ss.
                MyNL(Myi) = NODES(ss(Myi))
            Next
            ' Half the wall width is passed on and each writer prints it as the record's Offset.
            ry = DS(MyN1).MyWall(MyN2).W / 2
            ' Find_Hexc's result reaches only the soldier-pile writer, which prints it as
            ' Basedepth; the POS orientation is printed only by the sheet-pile writer.
            MyT = GEN3D_WallSequence(DS(MyN1).MyWall(MyN2), MyID & "_" & CStr(i), MyNL, ll, ry, "POS", MyU, Find_Hexc(MyN2, MyN, DS(MyN1)))
            GEN3D_WallPerimeter = GEN3D_WallPerimeter & MyT
            GEN3D_WallPerimeter = GEN3D_WallPerimeter & vbCrLf
        Else
            ' Example: segments 1→2, 2→3, 5→6. The chain starts as [1,2]; 2→3 links because its N1
            ' equals ss(ic) = 2, so ss becomes [1,2,3]; 5→6 breaks the link, so [1,2,3] is written
            ' as _0 and the chain restarts as [5,6]; being the last segment, it is then written as
            ' _1.
            For MyU1 = 1 To WP.SEGS.GetUpperBound(0)
                ' An exception inside one segment's step is caught and dropped, and the loop goes
                ' on with ss and ll as they were left at that point.
                Try
                    ' A segment extends the chain only when it starts exactly at the chain's last
                    ' node index; reversed or disjoint segments start a new chain.
                    If WP.SEGS(MyU1).N1 = ss(ic) Then
                        'add new segment
                        ic = ic + 1
                        ReDim Preserve ss(ic)
                        ReDim Preserve ll(ic)
                        ss(ic) = WP.SEGS(MyU1).N2
                        ' Each added node gets the wall L for a FIXED toe or the segment's own L2
                        ' for DISTANCE; any other toe type leaves the new entry at 0 from ReDim
                        ' Preserve.
                        Select Case WP.SEGS(MyU1).ToeType
                            Case TOE_TYPE.FIXED
                                ll(ic) = DS(MyN1).MyWall(MyN2).L
                            Case TOE_TYPE.DISTANCE
                                ll(ic) = WP.SEGS(MyU1).L2
                        End Select

                        ' A linked last segment closes the chain here, since no later mismatch
                        ' will trigger the write.
                        If MyU1 = WP.SEGS.GetUpperBound(0) Then
                            'print segment
                            i = i + 1
                            ReDim Preserve MyNL(ic)
                            For Myi = 0 To ic
                                MyNL(Myi) = NODES(ss(Myi))
                            Next
                            ry = DS(MyN1).MyWall(MyN2).W / 2
                            MyT = GEN3D_WallSequence(DS(MyN1).MyWall(MyN2), MyID & "_" & CStr(i), MyNL, ll, ry, "POS", MyU, Find_Hexc(MyN2, MyN, DS(MyN1)))
                            GEN3D_WallPerimeter = GEN3D_WallPerimeter & MyT
                            GEN3D_WallPerimeter = GEN3D_WallPerimeter & vbCrLf
                        End If
                    Else
                        'print the chain built so far
                        i = i + 1
                        ' MyNL is resized to the current chain size before filling, so a shorter
                        ' chain carries no leftover nodes from a longer one.
                        ReDim Preserve MyNL(ic)
                        For Myi = 0 To ic
                            MyNL(Myi) = NODES(ss(Myi))
                        Next
                        ry = DS(MyN1).MyWall(MyN2).W / 2
                        ' GEN3D_WallSequence adds DZ into ll in place, so ll no longer holds the
                        ' raw lengths after this call; the restart below overwrites both entries
                        ' for FIXED and DISTANCE toes.
                        MyT = GEN3D_WallSequence(DS(MyN1).MyWall(MyN2), MyID & "_" & CStr(i), MyNL, ll, ry, "POS", MyU, Find_Hexc(MyN2, MyN, DS(MyN1)))
                        GEN3D_WallPerimeter = GEN3D_WallPerimeter & MyT
                        GEN3D_WallPerimeter = GEN3D_WallPerimeter & vbCrLf
                        ' The new chain keeps just the mismatched segment: its two nodes and, for
                        ' a DISTANCE toe, its L2 at both ends.
                        ReDim Preserve ss(1)
                        ReDim Preserve ll(1)
                        ss(0) = WP.SEGS(MyU1).N1
                        ss(1) = WP.SEGS(MyU1).N2
                        Select Case WP.SEGS(MyU1).ToeType
                            Case TOE_TYPE.FIXED
                                ll(0) = DS(MyN1).MyWall(MyN2).L
                                ll(1) = DS(MyN1).MyWall(MyN2).L
                            Case TOE_TYPE.DISTANCE
                                ll(0) = WP.SEGS(MyU1).L2
                                ll(1) = WP.SEGS(MyU1).L2
                        End Select
                        ic = 1
                        ' If the mismatched segment is also the last one, it forms a one-segment
                        ' chain that must be written now, or it would be lost when the loop ends.
                        If MyU1 = WP.SEGS.GetUpperBound(0) Then
                            'print segment
                            i = i + 1
                            ReDim Preserve MyNL(ic)
                            For Myi = 0 To ic
                                MyNL(Myi) = NODES(ss(Myi))
                            Next
                            ry = DS(MyN1).MyWall(MyN2).W / 2
                            MyT = GEN3D_WallSequence(DS(MyN1).MyWall(MyN2), MyID & "_" & CStr(i), MyNL, ll, ry, "POS", MyU, Find_Hexc(MyN2, MyN, DS(MyN1)))
                            GEN3D_WallPerimeter = GEN3D_WallPerimeter & MyT
                            GEN3D_WallPerimeter = GEN3D_WallPerimeter & vbCrLf
                        End If
                    End If
                Catch ex As Exception
                End Try
            Next
        End If

    End Function
    ''' <summary>
    ''' Adds a vertical lift DZ to every node Z and every length, then chooses a writer by WallType.
    ''' DZ is 0.25 when MyU is below 2 and 0.05 otherwise; for MyU = 1, a node at Z = 10 with length
    ''' 6 becomes 10.25 and 6.25. A WallType not listed, such as CFA_FORM, leaves the result
    ''' Nothing, which the caller's concatenation treats as empty.
    ''' </summary>
    Function GEN3D_WallSequence(ByRef MyW As Wall, ByRef MyID As String, ByRef NN1() As NODE, ByRef LL() As Double, offSet As Double, Orient As String, ByVal MyU As Integer, ByRef Hexc As Double) As String
        Dim i As Integer
        Dim DZ As Double = 0.25
        If MyU >= 2 Then DZ = 0.05
        For i = 0 To NN1.GetUpperBound(0)
            NN1(i).Z += DZ
        Next
        ' LL is the caller's ll array, so the caller sees the lifted lengths.
        For i = 0 To LL.GetUpperBound(0)
            LL(i) += DZ
        Next
        Select Case MyW.WallType
            Case WALL_TYPE.SPILE
                GEN3D_WallSequence = GEN3D_WALL_SoldierPile(MyW, MyID, NN1, LL, offSet, Orient, MyU, Hexc)
            Case WALL_TYPE.SHEET_PILE
                ' Sheet piles get offset type 3, which makes the writer print offSet unchanged,
                ' and only the Sheet part of the wall is passed.
                GEN3D_WallSequence = GEN3D_WALL_SheetPile(MyW.Sheet, MyID, NN1, LL, offSet, 3, Orient, MyU)
            Case WALL_TYPE.SECANT_PILE
                GEN3D_WallSequence = GEN3D_WALL_SecantPile(MyW, MyID, NN1, LL, offSet, Orient, MyU)
            Case WALL_TYPE.TANGENT_PILE
                GEN3D_WallSequence = GEN3D_WALL_TangentPile(MyW, MyID, NN1, LL, offSet, Orient, MyU)
            Case WALL_TYPE.DIAPHRAGM
                GEN3D_WallSequence = GEN3D_WALL_Diaphragm(MyW, MyID, NN1, LL, offSet, Orient, MyU)
            ' Soldier beams share the diaphragm writer, which branches on WallType to write beam
            ' data instead of rebar.
            Case WALL_TYPE.SOLDIER_BEAM
                GEN3D_WallSequence = GEN3D_WALL_Diaphragm(MyW, MyID, NN1, LL, offSet, Orient, MyU)
        End Select
    End Function
    ''' <summary>
    ''' Writes a SoldiersPileWall block. Without reinforcement the fill is a Wood-material steel
    ''' section, with Height, Width and flange;web thickness from Beam. With reinforcement it is a
    ''' Concrete rebar cage whose count and clear cover come from the first Diaphragm entry, and lp
    ''' doubles from 0.2 to 0.4.
    ''' </summary>
    Function GEN3D_WALL_SoldierPile(ByRef MyW As Wall, ByRef MyID As String, ByRef NN1() As NODE, ByRef LL() As Double, offSet As Double, Orient As String, ByVal MyU As Integer, ByRef Hexc As Double) As String
        ' Chr(59) is the semicolon that separates values within a line.
        Dim MyN As Char = Chr(59)
        Dim ry As Double = offSet
        Dim MyFT As String = "Pile"
        Dim DM As Integer = 12
        ' Section sizes are divided by DM; with DM = 12, a flange tf of 0.5 rounds to 0.04167.
        If MyU >= 2 Then DM = MODprojectInfo.GeneralInfo.ConvLD

        Dim MyT As String
        Dim MyL As String
        Dim Myi, Ntot As Integer
        Dim rr As Double
        Dim MyAlign As String = "Side"
        Dim MyMat As String = "Normal"
        Dim tf, tw, rad, lp, MyWall, d1, b1 As Double
        Dim H As Double = MyW.S
        Dim rc As Double
        '
        Dim lpR As Double = 0.33
        Dim MyOfft As Double = 0.2
        Dim MyW_Offset As Double = 0.1


        Ntot = NN1.GetUpperBound(0)
        ' rr is half the wall width W and is printed as the pile radius.
        rr = MyW.W * 0.5
        If Not MyW.UseReinforcement Then
            MyFT = "Pile"
            tf = Math.Round(MyW.Beam.tf / DM, 5)
            tw = Math.Round(MyW.Beam.tw / DM, 5)
            MyL = "rad: " & CStr(rr) & vbCrLf
            MyT = "FillType: " & MyFT & vbCrLf
            MyT = MyT & "Height: " & (Math.Round(MyW.Beam.D / DM, 4)) & vbCrLf
            MyT = MyT & "Width: " & (Math.Round(MyW.Beam.bf / DM, 4)) & vbCrLf
            MyT = MyT & "T: " & CStr(tf) & MyN & CStr(tw) & vbCrLf
            MyMat = "Wood"
            If MyU = 1 Then
                ' thickness's 6 to 10 c
                MyW_Offset = 0.25
            ElseIf MyU >= 2 Then
                MyW_Offset = 0.1
            End If
            ' WallOffset = -ry + tf + MyW_Offset/2; ry = 0.5, tf = 0.04 and MyU = 1 (MyW_Offset
            ' 0.25) give -0.335. For MyU of 0 or below, MyW_Offset keeps its initial 0.1.
            MyT = MyT & "WallOffset: " & CStr(-ry + tf + MyW_Offset / 2) & vbCrLf

        Else
            MyFT = "Rebar"
            rad = Math.Round(MyW.Diaphragm(0).RTop(0).D * 0.5 / DM, 5)
            ' With reinforcement the rad line carries the pile radius and the bar radius,
            ' separated by a semicolon.
            MyL = "rad: " & CStr(rr) & MyN & CStr(rad) & vbCrLf
            rc = Math.Round(MyW.Diaphragm(0).Ctop(0) / DM, 5)
            MyT = MyT & "FillType: " & MyFT & vbCrLf
            MyT = MyT & "count: " & CStr(MyW.Diaphragm(0).NRtop(0)) & vbCrLf
            MyT = MyT & "clear: " & CStr(rc) & vbCrLf
            ' MyT is still unset when this branch starts appending, and VB concatenation treats it
            ' as empty.
            MyT = MyT & "WallOffset: " & "0" & vbCrLf
            MyMat = "Concrete"
            MyOfft = MyOfft * 2
            If MyU = 1 Then
                ' thickness's 15 c
                MyW_Offset = 0.5
                If MyW.S > 8 Then
                    MyW_Offset *= (MyW.S / 8) ^ 2
                    MyW_Offset = Math.Round(MyW_Offset, 2)
                End If
            ElseIf MyU >= 2 Then
                ' thickness's 15 c
                MyW_Offset = 0.15
                If MyW.S > 2 Then
                    MyW_Offset *= (MyW.S / 2) ^ 2
                    MyW_Offset = Math.Round(MyW_Offset, 2)
                End If
            End If

        End If

        ' Spacing is written as S without scaling, while the section sizes below are divided by
        ' DM.
        GEN3D_WALL_SoldierPile = GEN3D_WALL_SoldierPile & "SoldiersPileWall" & vbCrLf
        GEN3D_WALL_SoldierPile = GEN3D_WALL_SoldierPile & "ID: " & MyID & vbCrLf
        GEN3D_WALL_SoldierPile = GEN3D_WALL_SoldierPile & "Spacing: " & CStr(MyW.S) & vbCrLf
        GEN3D_WALL_SoldierPile = GEN3D_WALL_SoldierPile & "Basedepth: " & CStr(Hexc) & vbCrLf
        ' Depth is a twentieth of the radius but never below 0.1: rr = 1 gives 0.1, and rr = 3
        ' gives 0.15.
        MyW_Offset = Math.Max(rr / 20, 0.1)
        GEN3D_WALL_SoldierPile = GEN3D_WALL_SoldierPile & "Depth: " & CStr(MyW_Offset) & vbCrLf
        GEN3D_WALL_SoldierPile = GEN3D_WALL_SoldierPile & MyL
        ' One Node line per chain node, as X;Y;Z;length, using the values already lifted by
        ' GEN3D_WallSequence.
        For Myi = 0 To Ntot
            GEN3D_WALL_SoldierPile = GEN3D_WALL_SoldierPile & "Node: " & CStr(NN1(Myi).X) & MyN & CStr(NN1(Myi).Y) & MyN & CStr(NN1(Myi).Z) & MyN & CStr(LL(Myi)) & vbCrLf
        Next
        GEN3D_WALL_SoldierPile = GEN3D_WALL_SoldierPile & MyT
        GEN3D_WALL_SoldierPile = GEN3D_WALL_SoldierPile & "FillMaterial: " & MyMat & vbCrLf
        GEN3D_WALL_SoldierPile = GEN3D_WALL_SoldierPile & "lp: " & CStr(MyOfft) & vbCrLf
        GEN3D_WALL_SoldierPile = GEN3D_WALL_SoldierPile & "Offset: " & CStr(ry) & vbCrLf
        GEN3D_WALL_SoldierPile = GEN3D_WALL_SoldierPile & "Align: " & MyAlign & vbCrLf
        GEN3D_WALL_SoldierPile = GEN3D_WALL_SoldierPile & "END" & vbCrLf
    End Function
    ''' <summary>
    ''' Writes a SheetPileWall block from the sheet section alone: Width is b, Depth is h and T is
    ''' Tf, each divided by DM, ZigZag is fixed at 0.33, and Orient is printed as given.
    ''' </summary>
    Function GEN3D_WALL_SheetPile(ByRef MySheet As SheetPile, ByRef MyID As String, ByRef NN1() As NODE, ByRef LL() As Double, ByVal offSet As Double, ByVal offSetType As Integer, Orient As String, ByVal MyU As Integer) As String
        Dim MyN As Char = Chr(59)
        Dim ry As Double = 0.0
        Dim DM As Integer = 12
        If MyU >= 2 Then DM = MODprojectInfo.GeneralInfo.ConvLD
        Dim Myi, Ntot As Integer
        Dim w, h, thk As Double
        Dim MyOfft As Double = 0.33
        Ntot = NN1.GetUpperBound(0)
        ' offSetType 3 uses offSet as it is; any other value scales the section depth, so
        ' offSetType 1 with h = 24 and DM = 12 gives 2.
        If offSetType = 3 Then
            ry = offSet
        Else
            ry = offSetType * MySheet.h / DM
        End If
        h = MySheet.h / DM
        w = MySheet.b / DM
        thk = MySheet.Tf / DM
        '
        GEN3D_WALL_SheetPile = GEN3D_WALL_SheetPile & "SheetPileWall" & vbCrLf
        GEN3D_WALL_SheetPile = GEN3D_WALL_SheetPile & "ID: " & MyID & vbCrLf
        For Myi = 0 To Ntot
            GEN3D_WALL_SheetPile = GEN3D_WALL_SheetPile & "Node: " & CStr(NN1(Myi).X) & MyN & CStr(NN1(Myi).Y) & MyN & CStr(NN1(Myi).Z) & MyN & CStr(LL(Myi)) & vbCrLf
        Next
        GEN3D_WALL_SheetPile = GEN3D_WALL_SheetPile & "Offset: " & CStr(ry) & vbCrLf
        GEN3D_WALL_SheetPile = GEN3D_WALL_SheetPile & "Width: " & CStr(w) & vbCrLf
        GEN3D_WALL_SheetPile = GEN3D_WALL_SheetPile & "Depth: " & CStr(h) & vbCrLf
        GEN3D_WALL_SheetPile = GEN3D_WALL_SheetPile & "T: " & CStr(thk) & vbCrLf
        GEN3D_WALL_SheetPile = GEN3D_WALL_SheetPile & "ZigZag: " & CStr(MyOfft) & vbCrLf
        GEN3D_WALL_SheetPile = GEN3D_WALL_SheetPile & "Orientation: " & Orient & vbCrLf
        GEN3D_WALL_SheetPile = GEN3D_WALL_SheetPile & "END" & vbCrLf

    End Function
    ''' <summary>
    ''' Writes a SecantPileWall block aligned on the Center. The fill is a steel section when
    ''' unreinforced and rebar when reinforced but not plain concrete. Plain concrete gives Empty,
    ''' which adds no fill lines. Both reinforced cases double lp to 0.4.
    ''' </summary>
    Function GEN3D_WALL_SecantPile(ByRef MyW As Wall, ByRef MyID As String, ByRef NN1() As NODE, ByRef LL() As Double, offSet As Double, Orient As String, ByVal MyU As Integer) As String
        Dim MyN As Char = Chr(59)
        Dim ry As Double = offSet
        Dim MyFT As String = "Pile"
        Dim DM As Integer = 12
        If MyU >= 2 Then DM = MODprojectInfo.GeneralInfo.ConvLD
        Dim MyT As String
        Dim MyL As String
        Dim MyAlign As String = "Center"
        Dim Myi, Ntot As Integer
        Dim tf, tw, rad, lp As Double
        Dim H As Double = MyW.S
        Dim rc As Double
        '
        Dim lpR As Double = 0.33
        Dim MyOfft As Double = 0.2

        Dim rr As Double

        Ntot = NN1.GetUpperBound(0)
        rr = MyW.W * 0.5
        If Not MyW.UseReinforcement Then
            MyFT = "Pile"
            ' Thicknesses and the bar radius are written here without rounding, so 0.5 / 12 prints
            ' all its digits.
            tf = MyW.Beam.tf / DM
            tw = MyW.Beam.tw / DM
            MyL = "rad: " & CStr(rr) & vbCrLf
            MyT = "FillType: " & MyFT & vbCrLf
            MyT = MyT & "Height: " & (Math.Round(MyW.Beam.D / DM, 4)) & vbCrLf
            MyT = MyT & "Width: " & (Math.Round(MyW.Beam.bf / DM, 4)) & vbCrLf
            MyT = MyT & "T: " & CStr(tf) & MyN & CStr(tw) & vbCrLf
        Else
            If Not MyW.UsePlainConcrete Then
                MyFT = "Rebar"
                rad = MyW.Diaphragm(0).RTop(0).D * 0.5 / DM
                MyL = "rad: " & CStr(rr) & MyN & CStr(rad) & vbCrLf
                rc = Math.Round(MyW.Diaphragm(0).Ctop(0) / DM, 5)
                MyT = MyT & "Count: " & CStr(MyW.Diaphragm(0).NRtop(0)) & vbCrLf
                MyT = MyT & "Clear: " & CStr(rc) & vbCrLf
            Else
                MyFT = "Empty"
                MyL = "rad: " & CStr(rr) & vbCrLf
            End If
            MyOfft *= 2
        End If

        GEN3D_WALL_SecantPile = GEN3D_WALL_SecantPile & "SecantPileWall" & vbCrLf
        GEN3D_WALL_SecantPile = GEN3D_WALL_SecantPile & "ID: " & MyID & vbCrLf
        GEN3D_WALL_SecantPile = GEN3D_WALL_SecantPile & MyL
        For Myi = 0 To Ntot
            GEN3D_WALL_SecantPile = GEN3D_WALL_SecantPile & "Node: " & CStr(NN1(Myi).X) & MyN & CStr(NN1(Myi).Y) & MyN & CStr(NN1(Myi).Z) & MyN & CStr(LL(Myi)) & vbCrLf
        Next
        GEN3D_WALL_SecantPile = GEN3D_WALL_SecantPile & "FillType: " & MyFT & vbCrLf
        GEN3D_WALL_SecantPile = GEN3D_WALL_SecantPile & MyT
        GEN3D_WALL_SecantPile = GEN3D_WALL_SecantPile & "lp: " & CStr(MyOfft) & vbCrLf
        GEN3D_WALL_SecantPile = GEN3D_WALL_SecantPile & "Offset: " & CStr(ry) & vbCrLf
        GEN3D_WALL_SecantPile = GEN3D_WALL_SecantPile & "Align: " & MyAlign & vbCrLf
        ' The Spacing written is half the wall's S, so S = 3 prints 1.5.
        GEN3D_WALL_SecantPile = GEN3D_WALL_SecantPile & "Spacing: " & CStr(MyW.S / 2) & vbCrLf
        GEN3D_WALL_SecantPile = GEN3D_WALL_SecantPile & "END" & vbCrLf
    End Function
    ''' <summary>
    ''' Writes a TangentPileWall block aligned to the Side. It has the same three fill choices as
    ''' the secant writer, but rounds the section values and writes no Spacing line.
    ''' </summary>
    Function GEN3D_WALL_TangentPile(ByRef MyW As Wall, ByRef MyID As String, ByRef NN1() As NODE, ByRef LL() As Double, offSet As Double, Orient As String, ByVal MyU As Integer) As String
        Dim MyN As Char = Chr(59)
        Dim ry As Double = offSet
        Dim MyFT As String = "Pile"
        Dim DM As Integer = 12
        If MyU >= 2 Then DM = MODprojectInfo.GeneralInfo.ConvLD
        Dim MyT As String
        Dim MyL As String
        Dim MyAlign As String = "Side"
        Dim MyMat As String = "Normal"
        Dim Myi, Ntot As Integer
        Dim tf, tw, rad, lp As Double
        Dim H As Double = MyW.S
        Dim rc As Double
        '
        Dim lpR As Double = 0.33
        Dim MyOfft As Double = 0.2

        Dim rr As Double

        Ntot = NN1.GetUpperBound(0)
        rr = MyW.W * 0.5
        If Not MyW.UseReinforcement Then
            MyFT = "Pile"
            tf = Math.Round(MyW.Beam.tf / DM, 5)
            tw = Math.Round(MyW.Beam.tw / DM, 5)
            MyL = "rad: " & CStr(rr) & vbCrLf
            MyT = "FillType: " & MyFT & vbCrLf
            MyT = MyT & "Height: " & (Math.Round(MyW.Beam.D / DM, 4)) & vbCrLf
            MyT = MyT & "Width: " & (Math.Round(MyW.Beam.bf / DM, 4)) & vbCrLf
            MyT = MyT & "T: " & CStr(tf) & MyN & CStr(tw) & vbCrLf
        Else
            If Not MyW.UsePlainConcrete Then
                MyFT = "Rebar"
                rad = Math.Round(MyW.Diaphragm(0).RTop(0).D * 0.5 / DM, 5)
                MyL = "rad: " & CStr(rr) & MyN & CStr(rad) & vbCrLf
                rc = Math.Round(MyW.Diaphragm(0).Ctop(0) / DM, 5)
                MyT = MyT & "Count: " & CStr(MyW.Diaphragm(0).NRtop(0)) & vbCrLf
                MyT = MyT & "Clear: " & CStr(rc) & vbCrLf
            Else
                MyFT = "Empty"
                MyL = "rad: " & CStr(rr) & vbCrLf
            End If
            MyOfft *= 2
        End If
        GEN3D_WALL_TangentPile = GEN3D_WALL_TangentPile & "TangentPileWall" & vbCrLf
        GEN3D_WALL_TangentPile = GEN3D_WALL_TangentPile & "ID: " & MyID & vbCrLf
        GEN3D_WALL_TangentPile = GEN3D_WALL_TangentPile & "FillType: " & MyFT & vbCrLf
        GEN3D_WALL_TangentPile = GEN3D_WALL_TangentPile & MyL
        For Myi = 0 To Ntot
            GEN3D_WALL_TangentPile = GEN3D_WALL_TangentPile & "Node: " & CStr(NN1(Myi).X) & MyN & CStr(NN1(Myi).Y) & MyN & CStr(NN1(Myi).Z) & MyN & CStr(LL(Myi)) & vbCrLf
        Next
        GEN3D_WALL_TangentPile = GEN3D_WALL_TangentPile & MyT
        GEN3D_WALL_TangentPile = GEN3D_WALL_TangentPile & "lp: " & CStr(MyOfft) & vbCrLf
        GEN3D_WALL_TangentPile = GEN3D_WALL_TangentPile & "Offset: " & CStr(ry) & vbCrLf
        GEN3D_WALL_TangentPile = GEN3D_WALL_TangentPile & "Align: " & MyAlign & vbCrLf
        GEN3D_WALL_TangentPile = GEN3D_WALL_TangentPile & "END" & vbCrLf
    End Function
    ''' <summary>
    ''' Writes a DiaphragmWall block whose fill lines depend on WallType. A wall that is neither
    ''' DIAPHRAGM nor SOLDIER_BEAM gets only the ID, Offset and Node lines.
    ''' </summary>
    Function GEN3D_WALL_Diaphragm(ByRef MyW As Wall, ByRef MyID As String, ByRef NN1() As NODE, ByRef LL() As Double, offSet As Double, Orient As String, ByVal MyU As Integer) As String

        '********************************************************
        '    FUNCTION TO PRINT DIAPHRAGM WALLL DEFINITION INPUT FILES
        '********************************************************
        Dim MyN As Char = Chr(59)
        Dim ry As Double = offSet
        Dim MyFT As String = "Pile"
        Dim DM As Integer = 12
        If MyU >= 2 Then DM = MODprojectInfo.GeneralInfo.ConvLD
        Dim i, MaxSeg As Integer
        Dim MyT As String
        Dim MyL As String
        Dim MyAlign As String = "Side"
        Dim MyMat As String = "Normal"


        'CALCULATION/EVALUATION
        Dim Myi, Ntot As Integer
        Dim tf, d1, b1, tw, rad, lp As Double
        Dim rr, H As Double
        H = MyW.S

        Dim Nt, Nb As Integer

        Dim rc, rcb, rt, rb As Double
        Dim lpR As Double = 0.33
        Dim MyOfft As Double = 0.2
        Ntot = NN1.GetUpperBound(0)
        ' Bars per unit width: the bar count divided by the section width Bf/DM, then rounded;
        ' NRtop = 10, Bf = 24 and DM = 12 give 5. Math.Round rounds halves to even, so 2.5 becomes
        ' 2. This runs for soldier beams too, so Diaphragm(0) must exist for every wall sent here,
        ' and a Bf of 0 makes the conversion to Integer throw.
        Nt = Math.Round(MyW.Diaphragm(0).NRtop(0) / (MyW.Diaphragm(0).Bf / DM))
        Nb = Math.Round(MyW.Diaphragm(0).NRbot(0) / (MyW.Diaphragm(0).Bf / DM))
        ' At least one bar per side is written, even when the count rounds to 0.
        Nt = Math.Max(Nt, 1)
        Nb = Math.Max(Nb, 1)

        If MyW.WallType = WALL_TYPE.DIAPHRAGM Then
            MyFT = "Rebar"
            rt = Math.Round(MyW.Diaphragm(0).RTop(0).D * 0.5 / DM, 5)
            rb = Math.Round(MyW.Diaphragm(0).RBot(0).D * 0.5 / DM, 5)
            rc = MyW.Diaphragm(0).Ctop(0) / DM
            rcb = MyW.Diaphragm(0).Cbot(0) / DM
            MyT = MyT & "FillType: " & MyFT & vbCrLf
            MyT = MyT & "Depth: " & CStr(MyW.W) & vbCrLf
            ' lp is written as 0.2;0.05, the second value a quarter of the first.
            MyT = MyT & "lp: " & CStr(MyOfft) & MyN & CStr(MyOfft / 4) & vbCrLf
            ' clear lists the bottom cover before the top, while n and rad below list the top
            ' first.
            MyT = MyT & "clear: " & CStr(rcb) & MyN & CStr(rc) & vbCrLf
            MyT = MyT & "n: " & CStr(Nt) & MyN & CStr(Nb) & vbCrLf
            MyT = MyT & "rad: " & CStr(rt) & MyN & CStr(rb) & vbCrLf
            MyT = MyT & "Spacing: " & CStr(MyW.S) & vbCrLf
        End If
        If MyW.WallType = WALL_TYPE.SOLDIER_BEAM Then
            tf = Math.Round(MyW.Beam.tf / DM, 5)
            tw = Math.Round(MyW.Beam.tw / DM, 5)

            MyFT = "Pile"
            MyT = MyT & "FillType: " & MyFT & vbCrLf
            MyT = MyT & "Depth: " & CStr(MyW.W) & vbCrLf
            MyT = MyT & "Height: " & (Math.Round(MyW.Beam.D / DM, 4)) & vbCrLf
            MyT = MyT & "Width: " & (Math.Round(MyW.Beam.bf / DM, 4)) & vbCrLf
            MyT = MyT & "T: " & CStr(tf) & MyN & CStr(tw) & vbCrLf
            MyT = MyT & "lp: " & CStr(MyOfft) & vbCrLf
            ' Soldier beams write the reciprocal of S as Spacing, so S = 2 prints 0.5.
            MyT = MyT & "Spacing: " & CStr(1 / MyW.S) & vbCrLf


        End If

        GEN3D_WALL_Diaphragm = GEN3D_WALL_Diaphragm & "DiaphragmWall" & vbCrLf
        GEN3D_WALL_Diaphragm = GEN3D_WALL_Diaphragm & "ID: " & MyID & vbCrLf
        ' In this block Offset comes before the nodes, and the fill lines in MyT follow them.
        GEN3D_WALL_Diaphragm = GEN3D_WALL_Diaphragm & "Offset: " & CStr(ry) & vbCrLf

        For Myi = 0 To Ntot
            GEN3D_WALL_Diaphragm = GEN3D_WALL_Diaphragm & "Node: " & CStr(NN1(Myi).X) & MyN & CStr(NN1(Myi).Y) & MyN & CStr(NN1(Myi).Z) & MyN & CStr(LL(Myi)) & vbCrLf
        Next
        GEN3D_WALL_Diaphragm = GEN3D_WALL_Diaphragm & MyT
        GEN3D_WALL_Diaphragm = GEN3D_WALL_Diaphragm & "END" & vbCrLf
    End Function
#End Region

    ''' <summary>
    ''' Returns a per-type offset: a fraction of W for most types, or, for an unreinforced soldier
    ''' pile, four flange thicknesses divided by DM (tf = 0.5 with DM = 12 gives about 0.1667).
    ''' Types not listed return 0.
    ''' </summary>
    Function WallOffset_forExcavation(ByRef MyW As Wall, ByVal MyU As Integer) As Double
        Dim DM As Double = 12
        If MyU >= 2 Then DM = MODprojectInfo.GeneralInfo.ConvLD
        Select Case MyW.WallType
            Case WALL_TYPE.SPILE
                If Not MyW.UseReinforcement Then
                    WallOffset_forExcavation = 4 * MyW.Beam.tf / DM
                Else
                    WallOffset_forExcavation = MyW.W / 2
                End If
            Case WALL_TYPE.SHEET_PILE
                WallOffset_forExcavation = MyW.W
            Case WALL_TYPE.SECANT_PILE
                WallOffset_forExcavation = 0.9 * MyW.W
            Case WALL_TYPE.TANGENT_PILE
                WallOffset_forExcavation = 0.6 * MyW.W
            Case WALL_TYPE.DIAPHRAGM
                WallOffset_forExcavation = 0.5 * MyW.W
            Case WALL_TYPE.SOLDIER_BEAM
                WallOffset_forExcavation = 0.5 * MyW.W
            Case WALL_TYPE.CFA_FORM
                WallOffset_forExcavation = 0.5 * MyW.W
        End Select

    End Function

    ''' <summary>
    ''' Returns the active flag for phase index MyN. A support the user has not set active but that
    ''' uses its first wale defers to that wale. If the wale is also not user-active and its
    ''' SP_Index is 0 or more, the flag comes from the linked design-section support; otherwise it
    ''' comes from the wale's own flags. All other supports read their own IsActive.
    ''' </summary>
    Function GEN3D_SupportIsActive(ByVal MyN As Integer, ByRef S As Anchor3D, ByRef WP() As WallPerimeter, ByRef WL As WaleSegment(), ByRef DS() As DesignSection) As Boolean
        '***************************************************
        'restituisce lo stato relativo al grado di fase slezionato (grado zero =tutte le fasi sono attive)
        '***************************************************
        Dim MyS, MyDS, MySS As Integer
        GEN3D_SupportIsActive = False
        Try
            If S.UserActive = False And S.UseWale1 Then
                MyDS = WP(WL(S.WS_Index1).WP_Index).DS_Index
                MyS = WL(S.WS_Index1).SP_Index
                If WL(S.WS_Index1).UserActive = False And MyS >= 0 Then
                    ' MyN is capped at the last stored phase, so with flags for phases 0 to 3 a
                    ' request for phase 5 reads phase 3. A negative MyN or any bad index throws,
                    ' and the Catch leaves the result False.
                    MySS = Math.Min(MyN, DS(MyDS).Supports(MyS).IsActive.GetUpperBound(0))
                    GEN3D_SupportIsActive = DS(MyDS).Supports(MyS).IsActive(MySS)
                Else
                    MySS = Math.Min(MyN, WL(S.WS_Index1).IsActive.GetUpperBound(0))
                    GEN3D_SupportIsActive = WL(S.WS_Index1).IsActive(MySS)
                End If
            Else
                MySS = Math.Min(MyN, S.IsActive.GetUpperBound(0))
                GEN3D_SupportIsActive = S.IsActive(MySS)
            End If
        Catch ex As Exception

        End Try
    End Function
End Module
