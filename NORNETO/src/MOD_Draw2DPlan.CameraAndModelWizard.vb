' Builds the text blocks and data records that turn a 2D design section into a 3D model.
' GEN3D_Footing and Gen3D_Camera each return a keyword block: a heading, "Key: value" lines with
' separated coordinates, and an end marker. SetCameraFromMyWall places such a camera at the
' average of a wall perimeter's segment ends. Gen3D_ModelWizard fills the passed and module-level
' arrays in order: it can reset node elevations, picks or appends a wall perimeter and an
' excavation surface, and rebuilds that perimeter's segments and wale segments. It then creates
' wales, anchors, rakers and slabs for each support of the chosen wall. Per-stage arrays are
' shifted by MyN0 leading stages, which the new items mark inactive.
Imports System.Windows.Forms

Partial Module MOD_Draw2DPlan
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining Or System.Runtime.CompilerServices.MethodImplOptions.NoOptimization)>
    Function GEN3D_Footing(ByRef MyN As Integer, ByRef MyID As String, ByRef F As Footing) As String
        ' Separator between the three node coordinates; Gen3D_Camera takes its separator from the
        ' caller instead.
        Dim MyD As String = ";"
        Dim s As String = "Footing" + vbCrLf
        s = s & "Node: " & CStr(F.x) + MyD + CStr(F.y) + MyD + CStr(F.z(MyN) + F.L + F.T) & vbCrLf
        s = s & "Height: " & CStr(F.L) & vbCrLf
        Dim AA As Double = 0.75
        If MODprojectInfo.GeneralInfo.UnitSystem >= 2 Then AA = 0.25
        s = s & "Width: " & CStr(Math.Max(F.Bx / 5, AA)) & vbCrLf
        s = s & "Depth: " & CStr(Math.Max(F.By / 5, AA)) & vbCrLf

        s = s & "BaseWidth: " & CStr(F.Bx) & vbCrLf
        s = s & "BaseHeight: " & CStr(F.T) & vbCrLf
        s = s & "BaseDepth: " & CStr(F.By) & vbCrLf

        ' The rotation is written with its sign flipped.
        s = s & "Angles: " & CStr(-F.THETA) & vbCrLf
        ' A blank line follows "End" so that consecutive blocks stay apart when they are
        ' concatenated.
        s = s & "End" & vbCrLf & vbCrLf

        GEN3D_Footing = s
    End Function
    ''' <summary>
    ''' Averages both end nodes of every segment of MyW to find a camera position. The camera is
    ''' raised by 1 and looks horizontally towards +Y, 10 units away. Each segment adds two points,
    ''' so the divisor is 2 × (upper bound + 1); a wall with segments 0 and 1 sums 4 points and
    ''' divides by 4. Nodes flagged as variable are read from NODES_VAR, using their first stage
    ''' elevation Z(0). Fixed nodes are read from NODES.
    ''' </summary>
    Function SetCameraFromMyWall(ByRef MyW As WallPerimeter, ByVal DIVS As String) As String
        Dim MyNODES As Integer = MyW.SEGS.GetUpperBound(0)
        Dim MyCamera As String
        Dim ICOUNT As Integer
        Dim XC As Double
        Dim YC As Double
        Dim ZC As Double
        For ICOUNT = 0 To MyNODES
            If MyW.SEGS(ICOUNT).IsVar1 = False Then
                XC += NODES(MyW.SEGS(ICOUNT).N1).X
                YC += NODES(MyW.SEGS(ICOUNT).N1).Y
                ZC += NODES(MyW.SEGS(ICOUNT).N1).Z
            Else
                XC += NODES_VAR(MyW.SEGS(ICOUNT).N1).X
                YC += NODES_VAR(MyW.SEGS(ICOUNT).N1).Y
                ZC += NODES_VAR(MyW.SEGS(ICOUNT).N1).Z(0)
            End If
            If MyW.SEGS(ICOUNT).IsVar2 = False Then
                XC += NODES(MyW.SEGS(ICOUNT).N2).X
                YC += NODES(MyW.SEGS(ICOUNT).N2).Y
                ZC += NODES(MyW.SEGS(ICOUNT).N2).Z
            Else
                XC += NODES_VAR(MyW.SEGS(ICOUNT).N2).X
                YC += NODES_VAR(MyW.SEGS(ICOUNT).N2).Y
                ZC += NODES_VAR(MyW.SEGS(ICOUNT).N2).Z(0)
            End If
        Next ICOUNT
        ' Multiplying by the reciprocal gives the mean of all 2·(MyNODES+1) endpoints added in the
        ' loop.
        XC = XC * (1 / (2 * MyNODES + 2))
        YC = YC * (1 / (2 * MyNODES + 2))
        ZC = ZC * (1 / (2 * MyNODES + 2))
        ZC = ZC + 1

        ' The look point differs from the eye only in Y, so the view direction stays level.
        MyCamera = Gen3D_Camera(XC, YC, ZC, XC, YC + 10, ZC, DIVS)

        SetCameraFromMyWall = MyCamera
    End Function
    ''' <summary>
    ''' Formats a "Camera" block with eye and look positions, joining coordinates with DIVS. Unlike
    ''' the footing block, it ends with "END" and no trailing blank line.
    ''' </summary>
    Function Gen3D_Camera(ByVal Xeye As Double, ByVal Yeye As Double, ByVal Zeye As Double, ByVal Xlook As Double, _
                          ByVal Ylook As Double, ByVal Zlook As Double, ByVal DIVS As String) As String
        Dim s As String = "Camera" + vbCrLf
        s = s & "EyePos: " & CStr(Xeye) + DIVS + CStr(Yeye) + DIVS + CStr(Zeye) & vbCrLf
        s = s & "LookPos: " & CStr(Xlook) + DIVS + CStr(Ylook) + DIVS + CStr(Zlook) & vbCrLf
        s = s + "END" + vbCrLf
        Gen3D_Camera = s
    End Function



    ''' <summary>
    ''' Turns design section DS and its wall iWall into 3D records. iWP and iSur are in/out: a
    ''' negative value appends a new wall perimeter or surface and returns its index. WP, SUR and
    ''' WLS are grown in place. Anchors, struts, slabs and wale segments go into the module-level
    ''' arrays. MyN0 is the number of stages placed before the design-section stages, so stage k of
    ''' DS lands at index k + MyN0 in every IsActive or Z array built here. Most steps sit in their
    ''' own Try blocks, so a failing step is skipped and the later steps still run.
    ''' </summary>
    Sub Gen3D_ModelWizard(ByRef iPER As Integer, _
                         ByRef iSur As Integer, _
                         ByRef iWP As Integer, _
                         ByRef DS As DesignSection, _
                         ByRef DS_Index As Integer, _
                         ByRef iWall As Integer, _
                         ByRef PER() As Perimeter3D, _
                         ByRef NN() As NODE, _
                         ByRef NV() As NODE_VAR, _
                         ByRef WP() As WallPerimeter, _
                         ByRef WLS() As WaleSegment, _
                         ByRef SUR() As Surface3D, _
                         ByVal ResetNodeEL As Boolean, _
                         ByRef MyN0 As Integer, _
                         ByRef IsRectB As Boolean, _
                         ByRef GenAllWalesB As Boolean)
        Dim ICOUNT1 As Integer
        Dim ICOUNT3 As Integer
        Dim iN1() As Integer
        Dim iN2() As Integer
        Dim iN3() As Integer
        Dim iN4() As Integer
        Dim iN5() As Integer
        Dim iN6() As Integer
        Dim SEGS As Integer
        Dim iSeg As Integer
        Dim NODs2 As Integer
        Dim NODs3 As Integer
        Dim NODs4 As Integer
        Dim NODs5 As Integer
        Dim NODs6 As Integer
        Dim NODs7 As Integer
        Dim iItem As Integer

        Try
            ' The index arrays filled here are later passed to Examine3D_Items. iN6 is also
            ' trimmed alongside WaleSegments before that call.
            Call Examine3D_PassOriginalIndexes(iN1, iN2, iN3, iN4, iN5, iN6)
        Catch ex As Exception

        End Try


        ' The reset puts every fixed node at the wall top. It also rebuilds each variable node's
        ' per-stage elevations from the left ground surface of each stage.
        If ResetNodeEL = True Then

            Try
                NODs2 = NN.GetUpperBound(0)
                For ICOUNT1 = 0 To NODs2
                    NN(ICOUNT1).Z = DS.MyWall(iWall).Top
                Next
            Catch ex As Exception

            End Try
            Try
                NODs3 = DS.Stages.GetUpperBound(0)
                NODs4 = NV.GetUpperBound(0)
                For ICOUNT1 = 0 To NODs4
                    ' The array is sized stages + MyN0. For example, MyN0 = 2 and stage upper
                    ' bound 3 give indexes 0..5.
                    ReDim Preserve NV(ICOUNT1).Z(NODs3 + MyN0)
                    If MyN0 > 0 Then
                        For ICOUNT3 = 0 To MyN0 - 1
                            ' Leading stages before the design section copy the first stage's left
                            ' surface level.
                            NV(ICOUNT1).Z(ICOUNT3) = DS.Stages(0).SurfaceL(0).Y
                        Next
                    End If
                    For ICOUNT3 = MyN0 To NODs3 + MyN0
                        ' Index ICOUNT3 maps back to design stage ICOUNT3 − MyN0; in the example
                        ' above, indexes 2..5 take stages 0..3.
                        NV(ICOUNT1).Z(ICOUNT3) = DS.Stages(ICOUNT3 - MyN0).SurfaceL(0).Y
                    Next
                Next ICOUNT1
            Catch ex As Exception

            End Try
        End If


        NODs2 = PER(iPER).N1.GetUpperBound(0)
        ' GetUpperBound throws when WP holds no array yet, and -1 then marks it as empty.
        Try
            NODs3 = WP.GetUpperBound(0)
        Catch ex As Exception
            NODs3 = -1
        End Try
        ' If no perimeters exist, WP(0) is created and used whatever iWP was. A negative iWP
        ' appends a new one. Otherwise iWP is clamped to the last existing index.
        If NODs3 < 0 Then
            NODs3 = 0
            ReDim Preserve WP(NODs3)
            WP(NODs3).Name = "Wall Perimeter " & NODs3
            iWP = 0
        Else
            If iWP < 0 Then
                NODs3 = NODs3 + 1
                iWP = NODs3
                ReDim Preserve WP(NODs3)
                WP(NODs3).Name = "Wall Perimeter " & NODs3
            Else
                iWP = Math.Min(iWP, NODs3)
            End If
        End If

        WP(iWP).UsePerimeterOnly = True
        WP(iWP).PER_Index = iPER
        WP(iWP).DS_Index = DS_Index
        WP(iWP).W_Index = iWall

        WP(iWP).UserActive = True
        ' IsActive gets indexes 0..MyN0 and is fully cleared, so the wall perimeter is active only
        ' at the first design stage.
        ReDim Preserve WP(iWP).IsActive(MyN0)
        For ICOUNT3 = 0 To WP(iWP).IsActive.GetUpperBound(0)
            WP(iWP).IsActive(ICOUNT3) = False
        Next
        WP(iWP).IsActive(MyN0) = True


        ' The wall perimeter's segments are rebuilt from perimeter iPER. Segment i joins node i to
        ' node i+1, and each end keeps its fixed/variable flag.
        Try
            iSeg = WP(iWP).PER_Index
            ' SEGS is the last node index, so the loop below creates SEGS segments and slot SEGS
            ' is kept for a closing segment.
            SEGS = PER(WP(iWP).PER_Index).N1.GetUpperBound(0)
            ReDim Preserve WP(iWP).SEGS(SEGS)
            For ICOUNT1 = 0 To SEGS - 1
                WP(iWP).SEGS(ICOUNT1).Name = "WN" & ICOUNT1
                WP(iWP).SEGS(ICOUNT1).N1 = PER(iSeg).N1(ICOUNT1)
                WP(iWP).SEGS(ICOUNT1).IsVar1 = PER(iSeg).IsVAR(ICOUNT1)
                WP(iWP).SEGS(ICOUNT1).N2 = PER(iSeg).N1(ICOUNT1 + 1)
                WP(iWP).SEGS(ICOUNT1).IsVar2 = PER(iSeg).IsVAR(ICOUNT1 + 1)
                WP(iWP).SEGS(ICOUNT1).ToeType = 0
            Next


            ' The open/closed flag is read from the module-level Perimeters3D, not from PER. With
            ' nodes 0..3, a closed perimeter gets 4 segments, the last one joining node 3 back to
            ' node 0. An open perimeter is trimmed to 3 segments.
            If Perimeters3D(iSeg).IsOpen = False Then
                ICOUNT1 = SEGS
                WP(iWP).SEGS(ICOUNT1).Name = "WN" & ICOUNT1
                WP(iWP).SEGS(ICOUNT1).N1 = PER(iSeg).N1(SEGS)
                WP(iWP).SEGS(ICOUNT1).IsVar1 = PER(iSeg).IsVAR(SEGS)
                WP(iWP).SEGS(ICOUNT1).N2 = PER(iSeg).N1(0)
                WP(iWP).SEGS(ICOUNT1).IsVar2 = PER(iSeg).IsVAR(0)
                WP(iWP).SEGS(ICOUNT1).ToeType = 0
            Else
                ReDim Preserve WP(iWP).SEGS(SEGS - 1)
            End If

        Catch ex As Exception

        End Try


        Dim MyCol As System.Drawing.Color
        MyCol = System.Drawing.Color.Khaki

        NODs3 = DS.Stages.GetUpperBound(0)
        Try
            NODs4 = SUR.GetUpperBound(0)
        Catch ex As Exception
            NODs4 = -1
        End Try

        ' The excavation surface is built from the perimeter and offset by the wall perimeter. Its
        ' point lists are cleared so that the per-stage levels in Zuser are used.
        Try
            If iSur < 0 Then
                NODs4 = NODs4 + 1
                ReDim Preserve SUR(NODs4)
                iSur = NODs4
            End If
            SUR(iSur).IsExcavation = True
            SUR(iSur).UserZ = True
            SUR(iSur).IsNatural = False
            SUR(iSur).MyColor = MyCol
            SUR(iSur).Name = "Excavation Surface " & iSur
            Try
                SUR(iSur).NFIX = Nothing
            Catch ex As Exception

            End Try
            Try
                SUR(iSur).NVAR = Nothing
            Catch ex As Exception

            End Try
            SUR(iSur).iPER = iPER
            SUR(iSur).UsePerimeter = True
            SUR(iSur).UseWallOffset = True
            SUR(iSur).WP_Index = iWP
            SUR(iSur).ForceZ = False
            SUR(iSur).ForceZfix = False
            SUR(iSur).ForceZper = True
            NODs3 = DS.Stages.GetUpperBound(0)
            ReDim Preserve SUR(iSur).IsActive(NODs3 + MyN0)
            ReDim Preserve SUR(iSur).Zuser(NODs3 + MyN0)
            ' Leading stages are inactive and hold the first stage's right surface level.
            If MyN0 > 0 Then
                For ICOUNT3 = 0 To MyN0 - 1
                    SUR(iSur).IsActive(ICOUNT3) = False
                    SUR(iSur).Zuser(ICOUNT3) = DS.Stages(0).SurfaceR(0).Y
                Next
            End If
            ' Each design stage is active at its own right surface level (first point of
            ' SurfaceR).
            For ICOUNT3 = MyN0 To NODs3 + MyN0
                SUR(iSur).IsActive(ICOUNT3) = True
                SUR(iSur).Zuser(ICOUNT3) = DS.Stages(ICOUNT3 - MyN0).SurfaceR(0).Y
            Next
            ' The first design stage is switched off when its excavation level equals the level of
            ' the last point of the first stage's left surface.
            If SUR(iSur).Zuser(MyN0) = DS.Stages(0).SurfaceL(DS.Stages(0).SurfaceL.GetUpperBound(0)).Y Then SUR(iSur).IsActive(MyN0) = False


        Catch ex As Exception

        End Try

        ' Old wale segments of this wall perimeter are removed, walking backwards so the indexes
        ' still to be visited stay valid. iN6 loses the same slot so it stays aligned with
        ' WaleSegments.
        Try
            NODs7 = WaleSegments.GetUpperBound(0)
            For ICOUNT1 = NODs7 To 0 Step -1
                If WaleSegments(ICOUNT1).WP_Index = iWP Then
                    Call Delete_WaleSegment3D(WaleSegments, ICOUNT1)
                    Call Array_RemoveItem(iN6, ICOUNT1)
                End If
            Next
        Catch ex As Exception

        End Try

        Try
            ' This call works on the module-level arrays, not on the passed NN, NV, PER, WP and
            ' SUR arrays.
            Call Examine3D_Items(NODES, NODES_VAR, iN1, iN2, iN3, iN5, iN4, iN6,
                                 Perimeters3D, Surfaces3D, Struts3D, WallPerimeters, WaleSegments)
        Catch ex As Exception

        End Try


        Dim ip As Integer = -1
        Dim iW As Integer = -1

        Dim iJ1() As Integer

        NODs7 = -1
        ' The upper bounds of Anchors3D, Struts3D and Slabs3D are the last used indexes. New items
        ' are appended after them, and -1 stands for an empty array.
        Try
            NODs5 = Anchors3D.GetUpperBound(0)
        Catch ex As Exception
            NODs5 = -1
        End Try
        Try
            NODs6 = Struts3D.GetUpperBound(0)
        Catch ex As Exception
            NODs6 = -1
        End Try
        Try
            NODs7 = Slabs3D.GetUpperBound(0)
        Catch ex As Exception
            NODs7 = -1
        End Try


        Try
            NODs4 = WLS.GetUpperBound(0)
        Catch ex As Exception
            NODs4 = -1
        End Try

        ' iW tracks the last wale index in WLS. It is reread after each helper call because the
        ' helpers may append several wales.
        iW = NODs4
        Try
            SEGS = DS.Supports.GetUpperBound(0)
            For ICOUNT1 = 0 To SEGS
                ' Only non-pile supports whose start or end wall is iWall are collected into iJ1,
                ' in their original order.
                If DS.Supports(ICOUNT1).IsPile = False And (DS.Supports(ICOUNT1).WallIndex = iWall Or _
                    DS.Supports(ICOUNT1).WallIndexEnd = iWall) Then
                    ip += 1
                    ReDim Preserve iJ1(ip)
                    iJ1(ip) = ICOUNT1
                End If
            Next

            If ip >= 0 Then
                SEGS = WP(iWP).SEGS.GetUpperBound(0)
                For ICOUNT1 = 0 To ip
                    ' NODs4 is the support's last stage index, so the helpers below receive NODs4
                    ' + MyN0 as the last stage in model indexing.
                    NODs4 = DS.Supports(iJ1(ICOUNT1)).IsActive.GetUpperBound(0)
                    If DS.Supports(iJ1(ICOUNT1)).Type = 1 And IsRectB = True Then
                        ' Type 1 on a rectangular layout is built by the rectangle helper.
                        ' Supports are lettered by their position in iJ1: the first is "A", the
                        ' second "B".
                        Call Gen3D_RectShapeWalesAndStruts(NN, NV, WP(iWP), WLS, iW, 0, Struts3D, MyN0, NODs4 + MyN0, DS.Supports(iJ1(ICOUNT1)).Z, DS.Supports(iJ1(ICOUNT1)).Index, iWP, DS.Supports(iJ1(ICOUNT1)).S / 2, DS.Supports(iJ1(ICOUNT1)).S, DS.Supports(iJ1(ICOUNT1)).IsActive, Chr(Asc("A") + ICOUNT1))
                        iW = WLS.GetUpperBound(0)

                    Else
                        ' Type 1 reaches this branch only when IsRectB is False. Type 3 fails this
                        ' test and falls to the slab branch below.
                        If GenAllWalesB = True AndAlso (DS.Supports(iJ1(ICOUNT1)).Type <= 2 Or DS.Supports(iJ1(ICOUNT1)).Type = 2 Or DS.Supports(iJ1(ICOUNT1)).Type = 4 Or DS.Supports(iJ1(ICOUNT1)).Type = 5) Then
                            Dim rANGLE As Double = DS.Supports(iJ1(ICOUNT1)).Angle
                            Call Gen3D_FullShapeWalesAndSupports(NN, NV, WP(iWP), WLS, iW, 0, Struts3D, Anchors3D, DS.Supports(iJ1(ICOUNT1)).Type, MyN0, NODs4 + MyN0, DS.Supports(iJ1(ICOUNT1)).Z, DS.Supports(iJ1(ICOUNT1)).Index, iWP, DS.Supports(iJ1(ICOUNT1)).S / 2, DS.Supports(iJ1(ICOUNT1)).S, DS.Supports(iJ1(ICOUNT1)).IsActive, Chr(Asc("A") + ICOUNT1), DS.Supports(iJ1(ICOUNT1)).Lfree, DS.Supports(iJ1(ICOUNT1)).Lfix, rANGLE)
                            iW = WLS.GetUpperBound(0)
                        ElseIf DS.Supports(iJ1(ICOUNT1)).Type <= 2 Or DS.Supports(iJ1(ICOUNT1)).Type = 2 Or DS.Supports(iJ1(ICOUNT1)).Type = 4 Or DS.Supports(iJ1(ICOUNT1)).Type = 5 Then
                            ' Without the helpers a single wale is appended. It lies on the
                            ' perimeter's first wall segment between nodes 0 and 1, and its
                            ' elevation comes from the support.
                            iW = iW + 1
                            ReDim Preserve WLS(iW)
                            WLS(iW).Name = "Wale_" & iW
                            WLS(iW).SP_Index = iJ1(ICOUNT1)
                            WLS(iW).WP_Index = iWP
                            WLS(iW).WS_Index = 0
                            WLS(iW).UseWallSegment = True
                            WLS(iW).Z = DS.Supports(iJ1(ICOUNT1)).Z
                            WLS(iW).WL_Index = 0
                            WLS(iW).AutoZ = True
                            WLS(iW).N1 = 0
                            WLS(iW).N2 = 1

                            WLS(iW).UserActive = True
                            NODs4 = DS.Supports(iJ1(ICOUNT1)).IsActive.GetUpperBound(0)
                            ReDim Preserve WLS(iW).IsActive(NODs4 + MyN0)
                            For ICOUNT3 = 0 To NODs4
                                ' The support's stage flags are copied shifted by MyN0. With MyN0
                                ' = 1 and support flags [T, F], the wale gets [F, T, F].
                                WLS(iW).IsActive(ICOUNT3 + MyN0) = DS.Supports(iJ1(ICOUNT1)).IsActive(ICOUNT3)
                            Next
                            If MyN0 > 0 Then
                                For ICOUNT3 = 0 To MyN0 - 1
                                    WLS(iW).IsActive(ICOUNT3) = False
                                Next
                            End If

                            Select Case DS.Supports(iJ1(ICOUNT1)).Type
                                ' Type 0 adds an anchor on the new wale, at half the support
                                ' spacing S from its start. Its angles and free and fixed lengths
                                ' come from the support.
                                Case 0
                                    NODs5 = NODs5 + 1
                                    ReDim Preserve Anchors3D(NODs5)
                                    iItem = NODs5
                                    Anchors3D(iItem).Name = "Anchor: " & iJ1(ICOUNT1) & "@ EL" & (Math.Round(DS.Supports(iJ1(ICOUNT1)).Z, 2))

                                    Anchors3D(iItem).angleZ = DS.Supports(iJ1(ICOUNT1)).Angle
                                    Anchors3D(iItem).angleB = DS.Supports(iJ1(ICOUNT1)).AnglePlane

                                    Anchors3D(iItem).AutoGEN = True
                                    Anchors3D(iItem).Lfix = DS.Supports(iJ1(ICOUNT1)).Lfix
                                    Anchors3D(iItem).Lfree = DS.Supports(iJ1(ICOUNT1)).Lfree
                                    Anchors3D(iItem).TB_Index = DS.Supports(iJ1(ICOUNT1)).Index

                                    Anchors3D(iItem).UseWale1 = True
                                    Anchors3D(iItem).N1 = WLS(iW).N1
                                    Anchors3D(iItem).N2 = WLS(iW).N2

                                    Anchors3D(iItem).Xoff2 = 0
                                    Anchors3D(iItem).UseNode2 = False
                                    Anchors3D(iItem).UseWale2 = False
                                    Anchors3D(iItem).Xoff1 = DS.Supports(iJ1(ICOUNT1)).S / 2
                                    Anchors3D(iItem).WS_Index1 = iW
                                    Anchors3D(iItem).WS_Index2 = iW

                                    Anchors3D(iItem).AutoGEN = True
                                    Anchors3D(iItem).UserActive = True
                                    ReDim Preserve Anchors3D(iItem).IsActive(NODs4 + MyN0)
                                    For ICOUNT3 = 0 To NODs4
                                        Anchors3D(iItem).IsActive(ICOUNT3 + MyN0) = DS.Supports(iJ1(ICOUNT1)).IsActive(ICOUNT3)
                                    Next
                                    If MyN0 > 0 Then
                                        For ICOUNT3 = 0 To MyN0 - 1
                                            Anchors3D(iItem).IsActive(ICOUNT3) = False
                                        Next
                                    End If

                                ' Type 1 gets only the wale built above.
                                Case 1

                                ' Type 2 adds a raker strut on the new wale. Its length comes from
                                ' Lfree, it sits at S/2 along the wale, and GenMultiple is set.
                                Case 2
                                    NODs6 = NODs6 + 1
                                    ReDim Preserve Struts3D(NODs6)
                                    iItem = NODs6
                                    Struts3D(iItem).Name = "Raker3D: " & iJ1(ICOUNT1) & "@ EL" & (Math.Round(DS.Supports(iJ1(ICOUNT1)).Z, 2))

                                    Struts3D(iItem).AngleZ = DS.Supports(iJ1(ICOUNT1)).Angle
                                    Struts3D(iItem).AngleXY = DS.Supports(iJ1(ICOUNT1)).AnglePlane

                                    Struts3D(iItem).IsRaker = True
                                    Struts3D(iItem).Luser = DS.Supports(iJ1(ICOUNT1)).Lfree
                                    Struts3D(iItem).SP_Index = DS.Supports(iJ1(ICOUNT1)).Index

                                    Struts3D(iItem).UseWaleN1 = True
                                    Struts3D(iItem).N1 = WLS(iW).N1
                                    Struts3D(iItem).N2 = WLS(iW).N2

                                    Struts3D(iItem).OFFset2 = 0
                                    Struts3D(iItem).UseWaleN2 = False
                                    Struts3D(iItem).OFFset1 = DS.Supports(iJ1(ICOUNT1)).S / 2
                                    Struts3D(iItem).WL1_Index = iW
                                    Struts3D(iItem).WL2_Index = iW


                                    Struts3D(iItem).GenMultiple = True
                                    Struts3D(iItem).UserActive = True
                                    ReDim Preserve Struts3D(iItem).IsActive(NODs4 + MyN0)
                                    For ICOUNT3 = 0 To NODs4
                                        Struts3D(iItem).IsActive(ICOUNT3 + MyN0) = DS.Supports(iJ1(ICOUNT1)).IsActive(ICOUNT3)
                                    Next
                                    If MyN0 > 0 Then
                                        For ICOUNT3 = 0 To MyN0 - 1
                                            Struts3D(iItem).IsActive(ICOUNT3) = False
                                        Next
                                    End If
                            End Select
                        ElseIf DS.Supports(iJ1(ICOUNT1)).Type = 3 Then
                            ' Type 3 adds a slab over perimeter iPER, linked to the design section
                            ' and the excavation surface iSur. Its stage flags are shifted by MyN0
                            ' like the other items.
                            NODs7 = NODs7 + 1
                            ReDim Preserve Slabs3D(NODs7)
                            iItem = NODs7
                            Slabs3D(iItem).Name = "Slab: " & iJ1(ICOUNT1) & "@ EL" & (Math.Round(DS.Supports(iJ1(ICOUNT1)).Z, 2))
                            Slabs3D(iItem).PER_Index = iPER
                            Slabs3D(iItem).RelateToDS = True
                            Slabs3D(iItem).DS_Index = DS_Index
                            Slabs3D(iItem).SL_Index = DS.Supports(iJ1(ICOUNT1)).Index
                            Slabs3D(iItem).UserActive = True
                            Slabs3D(iItem).SP_Index = iJ1(ICOUNT1)

                            Slabs3D(iItem).Type = 0
                            Slabs3D(iItem).UserZ = True
                            Slabs3D(iItem).SUR_Index = iSur
                            Slabs3D(iItem).AutoSupZ = True
                            Slabs3D(iItem).Z = DS.Supports(iJ1(ICOUNT1)).Z
                            NODs4 = DS.Supports(iJ1(ICOUNT1)).IsActive.GetUpperBound(0)
                            ReDim Preserve Slabs3D(iItem).IsActive(NODs4 + MyN0)
                            For ICOUNT3 = 0 To NODs4
                                Slabs3D(iItem).IsActive(ICOUNT3 + MyN0) = DS.Supports(iJ1(ICOUNT1)).IsActive(ICOUNT3)
                            Next
                            If MyN0 > 0 Then
                                For ICOUNT3 = 0 To MyN0 - 1
                                    Slabs3D(iItem).IsActive(ICOUNT3) = False
                                Next
                            End If

                        End If
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub
End Module
