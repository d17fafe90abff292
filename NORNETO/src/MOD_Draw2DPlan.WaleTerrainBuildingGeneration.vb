' Turns wales, fixed reactions, topographic surfaces, vertical cuts and buildings into plain-text
' blocks for a 3D scene, one block per call. Each block starts with a keyword line and an ID line,
' continues with key: value lines whose numbers are separated by semicolons, and closes with an
' End line. GEN3D_Wale3D works out a wale's node path, offset, angle and paired-beam shift, then
' hands them to GEN3D_Wale, which formats the section; the other methods format their own input.
' The wale, topographic and vertical-cut methods read stage data at index MyN, clamped to each
' array's last entry, so later stages reuse the final value. Several methods return Nothing
' instead of text when the element is inactive or an exception is caught.
Partial Module MOD_Draw2DPlan

#Region "Compute 3D"

#Region "3D GEN"

    ''' <summary>
    ''' Builds the wale block for stage MyN. It decides whether the wale exists at this stage,
    ''' collects its node path at elevation WL.Z, and works out the plan offset, the section angle
    ''' and a vertical shift for paired beams. It then formats the result through GEN3D_Wale.
    ''' </summary>
    Public Function GEN3D_Wale3D(ByRef MyN As Integer, _
                               ByVal MyID As String, _
                               ByRef WL As WaleSegment, ByRef WS() As WaleSection, ByRef NN() As NODE, ByRef NV() As NODE_VAR, _
                               ByRef WP() As WallPerimeter, ByRef DS() As DesignSection, ByVal MyU As Integer, ByVal PER() As Perimeter3D) As String

        Dim s As String : Dim sAll As String

        Dim i As Integer
        Dim LoopN As Integer
        Dim j As Integer

        Dim N2 As Integer
        Dim Nup As Integer
        Dim M1 As Integer
        Dim N1A() As NODE
        Dim Is3D As Boolean
        Dim iWP As Integer

        ' Section dimensions are divided by this factor: 12 by default, or ConvLD when the project
        ' unit system is 2 or higher. The setting is read from the project here, whereas
        ' GEN3D_Wale uses its MyU argument.
        Dim UnitFact1 As Double = 12
        If MODprojectInfo.GeneralInfo.UnitSystem >= 2 Then UnitFact1 = MODprojectInfo.GeneralInfo.ConvLD

        ' Activity comes from the wale's own stage flags when user-set, else from its wall
        ' perimeter's flags, else the wale is assumed active. The stage index is clamped: if
        ' IsActive holds entries 0..2 and MyN = 5, entry 2 is read.
        If WL.UserActive Then
            Nup = Math.Min(MyN, WL.IsActive.GetUpperBound(0))
            Is3D = WL.IsActive(Nup)
        Else
            If WL.UseWallSegment Then
                i = WL.WP_Index
                If WP(i).UserActive Then
                    Nup = Math.Min(MyN, WP(i).IsActive.GetUpperBound(0))
                    Is3D = WP(i).IsActive(Nup)
                Else
                    Is3D = True
                End If
            Else
                Is3D = True
            End If
        End If

        ' Exit Function here returns Nothing, the default of a String result, not empty text.
        If Is3D = False Then Exit Function

        ' The default path has two nodes, the segment or wale end points; the perimeter branch
        ' resizes it.
        N2 = 2
        ReDim N1A(N2 - 1)

        ' There are three node sources: one wall segment's two ends, the whole wall perimeter, or
        ' the wale's own N1/N2. Every node's Z is replaced by WL.Z, so the wale is drawn level.
        If WL.UseWallSegment = True Then
            If WP(WL.WP_Index).UsePerimeterOnly = False Then
                If WP(WL.WP_Index).SEGS(WL.WS_Index).IsVar1 = False Then
                    N1A(0) = NN(WP(WL.WP_Index).SEGS(WL.WS_Index).N1)
                Else
                    ' For variable nodes only X and Y are copied; the other NODE fields keep their
                    ' defaults.
                    N1A(0).X = NV(WP(WL.WP_Index).SEGS(WL.WS_Index).N1).X
                    N1A(0).Y = NV(WP(WL.WP_Index).SEGS(WL.WS_Index).N1).Y
                End If
                N1A(0).Z = WL.Z

                If WP(WL.WP_Index).SEGS(WL.WS_Index).IsVar2 = False Then
                    N1A(1) = NN(WP(WL.WP_Index).SEGS(WL.WS_Index).N2)
                Else
                    N1A(1).X = NV(WP(WL.WP_Index).SEGS(WL.WS_Index).N2).X
                    N1A(1).Y = NV(WP(WL.WP_Index).SEGS(WL.WS_Index).N2).Y
                End If
                N1A(1).Z = WL.Z
            Else
                ' Perimeter-only walls take every perimeter node, in perimeter order.
                iWP = WL.WP_Index
                M1 = PER(WP(iWP).PER_Index).N1.GetUpperBound(0)
                ReDim N1A(M1)
                For LoopN = 0 To M1
                    If PER(WP(iWP).PER_Index).IsVAR(LoopN) = False Then
                        N1A(LoopN) = NN(PER(WP(iWP).PER_Index).N1(LoopN))
                    Else
                        N1A(LoopN).X = NV(PER(WP(iWP).PER_Index).N1(LoopN)).X
                        N1A(LoopN).Y = NV(PER(WP(iWP).PER_Index).N1(LoopN)).Y
                    End If
                    N1A(LoopN).Z = WL.Z
                Next
                ' A closed perimeter repeats its first node at the end, so a 4-node loop yields 5
                ' points and the wale path returns to its start.
                If PER(WP(iWP).PER_Index).IsOpen = False Then
                    ReDim Preserve N1A(M1 + 1)
                    LoopN = 0
                    If PER(WP(iWP).PER_Index).IsVAR(LoopN) = False Then
                        N1A(M1 + 1) = NN(PER(WP(iWP).PER_Index).N1(LoopN))
                    Else
                        N1A(M1 + 1).X = NV(PER(WP(iWP).PER_Index).N1(LoopN)).X
                        N1A(M1 + 1).Y = NV(PER(WP(iWP).PER_Index).N1(LoopN)).Y
                    End If
                    N1A(M1 + 1).Z = WL.Z
                End If
            End If

        Else
            N1A(0) = NN(WL.N1)
            N1A(1) = NN(WL.N2)

            N1A(0).Z = WL.Z
            N1A(1).Z = WL.Z
        End If

        Dim OffSet As Double = 0.0#
        Dim BETAdeg As Double = 90.0#

        i = WL.WL_Index

        Try
            ' The offset is minus half the plan width in scaled units; for example, a plan width
            ' of 24 with factor 12 gives -1. Any exception in the width lookup leaves 0.
            OffSet = -0.5 * WaleSegment_PlanWidth(WL, WS, DS, WP) / UnitFact1

        Catch ex As Exception
            OffSet = 0

        End Try

        Try
            iWP = WL.WP_Index
        Catch ex As Exception

        End Try

        ' The angle defaults to 90 degrees. For beam sections with auto angle, it copies the
        ' support's angle only when that support is a beam line, and a failed lookup keeps 90. A
        ' manual Beta becomes 90 - Beta, so Beta = 30 gives 60. Concrete sections keep 90.
        If WS(i).Type = enWaleSectionType.ST_W_BeamSection Then
            If WS(i).Auto_Angle Then
                Try
                    iWP = WL.WP_Index
                    If DS(WP(iWP).DS_Index).Supports(WL.SP_Index).Type = enElementType.Eltype_BeamLine Then
                        BETAdeg = DS(WP(iWP).DS_Index).Supports(WL.SP_Index).Angle
                    End If
                Catch ex As Exception

                End Try
            Else
                BETAdeg = 90 - WS(i).Beta
            End If
        End If

        ' Clear spacing between beams counts only when multiple beams are enabled.
        Dim Cc As Double = 0.0#
        If WS(i).UseMultipleBeams Then Cc = WS(i).Cclear

        ' Cc becomes half of (flange width + clear spacing), projected by cos(angle) and scaled.
        ' Example: bf = 12, clear 0, angle 0 and factor 12 give 0.5; at 90 degrees the cosine is
        ' near zero, and so is the shift. The channel and non-channel branches use the same
        ' formula.
        Select Case WS(i).Type
            Case enWaleSectionType.ST_W_BeamSection
                If WS(i).IsChannel = False Then
                    Cc = 0.5 * (WS(i).BM.bf + Cc) * Math.Cos(BETAdeg * Math.PI / 180) / UnitFact1

                Else
                    Cc = 0.5 * (WS(i).BM.bf + Cc) * Math.Cos(BETAdeg * Math.PI / 180) / UnitFact1
                End If


            Case enWaleSectionType.ST_W_RectangularConcreteSection
                Cc = 0.5 * (WS(i).SL.Bf + Cc) * Math.Cos(BETAdeg * Math.PI / 180) / UnitFact1

        End Select
        ' Only an exact pair of beams raises every node by Cc. The test is on nBeams alone,
        ' regardless of UseMultipleBeams.
        If WS(i).nBeams = 2 Then
            For j = 0 To N1A.GetUpperBound(0)
                N1A(j).Z += Cc
            Next
        End If

        ' WS(WL.WL_Index) is the same section as WS(i). A blank-line result from GEN3D_Wale,
        ' returned for zero sizes, is still appended.
        s = GEN3D_Wale(WS(WL.WL_Index), MyID, N1A, OffSet, MyU, BETAdeg)
        If s <> "" Then sAll += s & vbCrLf

        ' If nothing was appended, the function returns Nothing.
        If sAll <> "" Then GEN3D_Wale3D = sAll
    End Function

    ''' <summary>
    ''' Formats one wale section as a WALE text block along the given node path. Sizes are divided
    ''' by 12 when MyU is below 2, else by ConvLD, and rounded to 5 decimals.
    ''' </summary>
    Public Function GEN3D_Wale(ByRef WS As WaleSection, ByVal MyID As String, ByRef N1() As NODE, ByRef OFFset As Double, ByVal MyU As Integer, ByVal BETAdeg As Double) As String

        Dim s As String

        Dim nCopy As Integer = 1

        Dim ScrP As String
        Dim Sdelim As String = ";"

        Dim tw As Double
        Dim tf As Double
        Dim bf As Double
        Dim hW As Double

        Dim i As Integer 'loop

        Dim s1 As String 'text
        Dim Cc As Double
        Dim UnitFact1 As Double = 12
        Dim bReverseAngle As String = "No"
        If MyU >= 2 Then UnitFact1 = MODprojectInfo.GeneralInfo.ConvLD


        Select Case WS.Type

            Case enWaleSectionType.ST_W_BeamSection
                tf = Math.Round(WS.BM.tf / UnitFact1, 5)
                tw = Math.Round(WS.BM.tw / UnitFact1, 5)
                bf = Math.Round(WS.BM.bf / UnitFact1, 5)
                hW = Math.Round(WS.BM.D / UnitFact1, 5)
                ' Channels used as a pair of beams get a Reverse: Yes line; beams and single
                ' channels get no Reverse line.
                If WS.IsChannel = False Then
                    ScrP = "Beam"
                Else
                    ScrP = "Channel"
                    If WS.UseMultipleBeams And WS.nBeams = 2 Then
                        bReverseAngle = "Yes"
                    End If

                End If
                ' The T line carries flange then web thickness for steel sections; concrete
                ' sections write the constant 0.02.
                s1 = tf & Sdelim & tw


            Case enWaleSectionType.ST_W_RectangularConcreteSection
                ScrP = "RectConcrete"
                bf = Math.Round(WS.SL.Bf / UnitFact1, 5)
                hW = Math.Round(WS.SL.D / UnitFact1, 5)
                s1 = 0.02
        End Select

        ' Spacing is the flange width plus the scaled clear distance: bf 12 and Cclear 6 with
        ' factor 12 give 1 + 0.5 = 1.5. It is written even when only one copy is drawn.
        Cc = bf + Math.Round(WS.Cclear / UnitFact1, 5)

        ' Count stays 1 unless multiple beams are enabled.
        If WS.UseMultipleBeams Then nCopy = WS.nBeams

        s = "WALE" & vbCrLf
        s &= "ID: " & MyID & vbCrLf
        s &= "SType: " & ScrP & vbCrLf
        ' The Width line receives the section depth D and the Height line the flange width bf.
        ' Numbers are turned into text with the current culture's number format.
        s &= "Width: " & hW & vbCrLf
        s &= "Height: " & bf & vbCrLf
        s &= "T: " & s1 & vbCrLf
        s &= "Count:" & nCopy & vbCrLf
        s &= "Offset: " & OFFset & vbCrLf
        If bReverseAngle = "Yes" Then
            s &= "Reverse: " & bReverseAngle & vbCrLf

        End If
        s &= "angles: " & BETAdeg & vbCrLf
        s &= "Spacing: " & Cc & vbCrLf

        ' One Nodes line is written per path point, as X;Y;Z.
        For i = 0 To N1.GetUpperBound(0)
            s &= "Nodes: " & N1(i).X & Sdelim & N1(i).Y & Sdelim & N1(i).Z & vbCrLf
        Next i

        s &= "End" & vbCrLf
        ' A zero depth or width discards the block and returns a single line break instead. This
        ' includes a section type matched by neither Case, which leaves both at 0.
        If hW = 0 Or bf = 0 Then
            s = vbCrLf
        End If

        GEN3D_Wale = s
    End Function
    ''' <summary>
    ''' Writes a FixedReaction block: one Node line per point, a fixed Size line, the XY and Z
    ''' angles, width, height and offset; the thick argument is not written. An empty node array
    ''' exits before the result is assigned, and any exception is swallowed; both cases return
    ''' Nothing.
    ''' </summary>
    Public Function GEN3D_FixedReaction(ByVal MyID As String, ByVal N1A() As NODE, ByRef AngleXY As Double, ByRef AngleZ As Double, ByRef Width As Double, ByRef Height As Double, ByRef thick As Double, ByRef OffSet As Double) As String

        Dim s As String

        Dim Sdelim As String = ";"
        Try

            s = "FixedReaction" & vbCrLf
            s &= "ID: " & MyID & vbCrLf

            Dim i As Integer
            If N1A.GetUpperBound(0) < 0 Then Exit Try
            For i = 0 To N1A.GetUpperBound(0)

                s &= "Node: " & N1A(i).X & Sdelim & N1A(i).Y & Sdelim & N1A(i).Z & vbCrLf
            Next i
            s &= "Size:  1 ; 5; 0.5 " & vbCrLf
            s &= "Angles: " & AngleXY & Sdelim & AngleZ & vbCrLf
            s &= "Width: " & Width & vbCrLf
            s &= "Height: " & Height & vbCrLf
            s &= "Offset: " & OffSet & vbCrLf
            s &= "End" & vbCrLf

            GEN3D_FixedReaction = s
        Catch
        End Try

    End Function
    ''' <summary>
    ''' Uses the same layout as GEN3D_FixedReaction under a FixedReactionLine keyword, adding s0 and
    ''' sN lines before End. Empty or failing input likewise returns Nothing.
    ''' </summary>
    Public Function GEN3D_FixedReactionLine(ByVal MyID As String, ByVal N1A() As NODE, ByRef AngleXY As Double, ByRef AngleZ As Double, ByRef Width As Double, ByRef Height As Double, ByRef thick As Double, ByRef OffSet As Double, ByRef s0 As Double, ByRef sN As Double) As String

        Dim s As String

        Dim Sdelim As String = ";"
        Try

            s = "FixedReactionLine" & vbCrLf
            s &= "ID: " & MyID & vbCrLf

            Dim i As Integer
            If N1A.GetUpperBound(0) < 0 Then Exit Try
            For i = 0 To N1A.GetUpperBound(0)

                s &= "Node: " & N1A(i).X & Sdelim & N1A(i).Y & Sdelim & N1A(i).Z & vbCrLf
            Next i
            s &= "Size:  1 ; 5; 0.5 " & vbCrLf
            s &= "Angles: " & AngleXY & Sdelim & AngleZ & vbCrLf
            s &= "Width: " & Width & vbCrLf
            s &= "Height: " & Height & vbCrLf
            s &= "Offset: " & OffSet & vbCrLf
            s &= "s0: " & s0 & vbCrLf
            s &= "sN: " & sN & vbCrLf

            s &= "End" & vbCrLf

            GEN3D_FixedReactionLine = s
        Catch
        End Try

    End Function
    ''' <summary>
    ''' Writes a Topographical block for stage MyN. It lists perimeter nodes, fixed nodes, variable
    ''' nodes and, for natural surfaces, every surface-flagged node, all as Node lines. It returns
    ''' Nothing when the surface is inactive or an error occurs outside the inner Try blocks.
    ''' </summary>
    Public Function GEN3D_Topographical(ByRef MyN As Integer, _
                                ByVal MyID As String, _
                                ByRef NN() As NODE, ByRef NV() As NODE_VAR, _
                                ByRef S As Surface3D, _
                                ByRef PER() As Perimeter3D) As String

        Dim sOut As String
        Dim i As Integer
        Dim NI As Integer

        Dim Iup As Integer
        Dim sDel As String = ";"

        Dim X As Double
        Dim Y As Double

        Dim z As Double

        Try
            ' IsActive is read at MyN, clamped to its last entry; an inactive surface leaves sOut
            ' empty.
            Iup = S.IsActive.GetUpperBound(0)
            If S.IsActive(Math.Min(MyN, Iup)) = False Then Exit Try

            sOut &= "Topographical" & vbCrLf
            sOut &= "ID: " & MyID & vbCrLf

            If S.UsePerimeter Then
                For i = 0 To PER(S.iPER).N1.GetUpperBound(0)
                    If PER(S.iPER).IsVAR(i) = False Then

                        X = NN(PER(S.iPER).N1(i)).X
                        Y = NN(PER(S.iPER).N1(i)).Y
                        z = NN(PER(S.iPER).N1(i)).Z

                        ' For fixed perimeter nodes, Z is overridden in order: node Z, then the
                        ' stage's user Z if UserZ is set, then S.Z if ForceZ is set, so ForceZ
                        ' wins. Zuser must be allocated even when UserZ is off, because its bound
                        ' is read first; otherwise the outer Catch clears the whole block.
                        Iup = S.Zuser.GetUpperBound(0)
                        If S.UserZ Then z = S.Zuser(Math.Min(MyN, Iup))
                        If S.ForceZ Then z = S.Z

                    Else

                        X = NV(PER(S.iPER).N1(i)).X
                        Y = NV(PER(S.iPER).N1(i)).Y

                        ' Variable nodes take their stage Z, clamped like IsActive, then
                        ' ForceZper, and finally ForceZ.
                        Iup = NV(PER(S.iPER).N1(i)).Z.GetUpperBound(0)
                        z = NV(PER(S.iPER).N1(i)).Z(Math.Min(MyN, Iup))

                        If S.ForceZper Then z = S.Zper
                        If S.ForceZ Then z = S.Z

                    End If
                    sOut &= "Node: " & X & sDel & Y & sDel & z & vbCrLf
                Next i
            End If


            ' Each node list has its own Try, so a missing NFIX or NVAR array skips only that
            ' list. A failure partway through keeps the lines already appended.
            Try
                Dim IFix As Integer = S.NFIX.GetUpperBound(0)
                For i = 0 To IFix
                    NI = S.NFIX(i)
                    X = NN(NI).X
                    Y = NN(NI).Y
                    z = NN(NI).Z

                    If S.ForceZfix Then z = S.Zfix
                    If S.ForceZ Then z = S.Z

                    sOut &= "Node: " & X & sDel & Y & sDel & z & vbCrLf
                Next i
            Catch
            End Try

            Try
                Dim IFix As Integer = S.NVAR.GetUpperBound(0)
                For i = 0 To IFix
                    NI = S.NVAR(i)
                    X = NV(NI).X
                    Y = NV(NI).Y

                    Iup = NV(NI).Z.GetUpperBound(0)
                    z = NV(NI).Z(Math.Min(MyN, Iup))

                    If S.ForceZvar Then z = S.Zvar
                    If S.ForceZ Then z = S.Z

                    sOut &= "Node: " & X & sDel & Y & sDel & z & vbCrLf
                Next i
            Catch
            End Try

            Try

                ' Natural surfaces add every node flagged IsSurface with its own Z; no Force
                ' override applies here.
                If S.IsNatural Then 'topo
                    For i = 0 To NN.GetUpperBound(0)
                        If NN(i).IsSurface Then
                            X = NN(i).X
                            Y = NN(i).Y
                            z = NN(i).Z


                            sOut &= "Node: " & X & sDel & Y & sDel & z & vbCrLf
                        End If
                    Next i

                End If
            Catch

            End Try

            sOut &= "End" & vbCrLf


        Catch
            ' Any error in the outer block drops all text, so the function returns Nothing rather
            ' than a partial block.
            sOut = ""
        End Try

        If sOut <> "" Then GEN3D_Topographical = sOut

    End Function

    ''' <summary>
    ''' Writes a VerticalCut block: the perimeter as Node lines, optionally shifted sideways by
    ''' Offset, then fixed and variable nodes as NodeB lines. It returns Nothing when the surface is
    ''' inactive or nothing was written.
    ''' </summary>
    Public Function GEN3D_VerticalCut(ByRef MyN As Integer, ByVal MyID As String, _
                               ByRef NN() As NODE, ByRef NV() As NODE_VAR, _
                               ByRef S As Surface3D, _
                               ByRef PER() As Perimeter3D, ByRef Offset As Double) As String

        Dim sOut As String ' vertical cut string
        Dim sDel As String = ";" ' delimeter

        Dim Nup As Integer
        Dim Nf As Integer
        Dim NV2 As Integer
        Dim i As Integer

        Dim Xf As Double
        Dim Yf As Double
        Dim Zf As Double

        Dim X() As Double
        Dim Y() As Double
        Dim Z() As Double

        Try

            Nup = S.IsActive.GetUpperBound(0)
            If S.IsActive(Math.Min(MyN, Nup)) = False Then Exit Try
            If S.UsePerimeter Then

                sOut &= "VerticalCut" & vbCrLf
                sOut &= "ID: " & MyID & vbCrLf
                If Offset <> 0 Then
                    ' With a nonzero offset, the perimeter is first converted to coordinate
                    ' arrays. X and Y are then passed to Offset_Path as both source and
                    ' destination.
                    PassPerimeter3D_ToPoints(MyN, PER(S.iPER), NN, NV, X, Y, Z)

                    Offset_Path(X, Y, X, Y, Offset, PER(S.iPER).IsOpen)

                    NV2 = X.GetUpperBound(0)
                    ' If the first and last points coincide, the closing duplicate is dropped from
                    ' X, Y and Z alike.
                    If X(0) = X(NV2) And Y(0) = Y(NV2) Then
                        NV2 -= 1
                        ReDim Preserve X(NV2)
                        ReDim Preserve Y(NV2)
                        ReDim Preserve Z(NV2)
                    End If

                    ' Z is then recomputed per perimeter node with the same override order as the
                    ' zero-offset path. Indices beyond the possibly shortened arrays are skipped.
                    Nf = PER(S.iPER).N1.GetUpperBound(0)
                    For i = 0 To Nf
                        If i <= X.GetUpperBound(0) Then


                            If PER(S.iPER).IsVAR(i) = False Then
                                Zf = NN(PER(S.iPER).N1(i)).Z
                                Nup = S.Zuser.GetUpperBound(0)
                                If S.UserZ Then Zf = S.Zuser(Math.Min(MyN, Nup))
                                If S.ForceZ Then Zf = S.Z

                            Else
                                Nup = NV(PER(S.iPER).N1(i)).Z.GetUpperBound(0)
                                Zf = NV(PER(S.iPER).N1(i)).Z(Math.Min(MyN, Nup))

                                If S.ForceZper Then Zf = S.Zper
                                If S.ForceZ Then Zf = S.Z
                            End If

                            Z(i) = Zf

                        End If
                    Next


                    For i = 0 To X.GetUpperBound(0)
                        Xf = X(i)
                        Yf = Y(i)
                        Zf = Z(i)

                        sOut &= "Node: " & Xf & sDel & Yf & sDel & Zf & vbCrLf


                    Next i

                Else  'if offset is zero do the default way
                    ' A zero offset writes the perimeter nodes directly, using the same Z override
                    ' rules as GEN3D_Topographical.
                    If Offset = 0 Then
                        For i = 0 To PER(S.iPER).N1.GetUpperBound(0)
                            If PER(S.iPER).IsVAR(i) = False Then
                                Xf = NN(PER(S.iPER).N1(i)).X
                                Yf = NN(PER(S.iPER).N1(i)).Y
                                Zf = NN(PER(S.iPER).N1(i)).Z

                                Nup = S.Zuser.GetUpperBound(0)
                                If S.UserZ Then Zf = S.Zuser(Math.Min(MyN, Nup))
                                If S.ForceZ Then Zf = S.Z

                            Else
                                Xf = NV(PER(S.iPER).N1(i)).X
                                Yf = NV(PER(S.iPER).N1(i)).Y

                                Nup = NV(PER(S.iPER).N1(i)).Z.GetUpperBound(0)
                                Zf = NV(PER(S.iPER).N1(i)).Z(Math.Min(MyN, Nup))

                                If S.ForceZper Then Zf = S.Zper
                                If S.ForceZ Then Zf = S.Z
                            End If
                            sOut &= "Node: " & Xf & sDel & Yf & sDel & Zf & vbCrLf
                        Next i
                        ' The last point is written a second time, so a 4-node perimeter yields 5
                        ' Node lines, the last two equal.
                        sOut &= "Node: " & Xf & sDel & Yf & sDel & Zf & vbCrLf

                    End If
                    ' This Offset line is written only on the zero-offset path, so it always reads
                    ' 0; the offset path writes no Offset line.
                    sOut &= "Offset: " & Offset & vbCrLf
                End If

            End If

            ' A Nothing NFIX or NVAR array throws on GetUpperBound and is counted as -1, meaning
            ' empty.
            Try
                Nf = S.NFIX.GetUpperBound(0)
            Catch
                Nf = -1
            End Try

            Try
                NV2 = S.NVAR.GetUpperBound(0)
            Catch
                NV2 = -1
            End Try
            If NV2 >= 0 Or Nf >= 0 Then
                ' A surface without a perimeter still gets the header when it has fixed or
                ' variable nodes.
                If sOut = "" Then
                    sOut &= "VerticalCut" & vbCrLf
                    sOut &= "ID: " & MyID & vbCrLf
                End If

                Try
                    For i = 0 To S.NFIX.GetUpperBound(0)
                        Xf = NN(S.NFIX(i)).X
                        Yf = NN(S.NFIX(i)).Y
                        Zf = NN(S.NFIX(i)).Z

                        If S.ForceZfix Then Zf = S.Zfix
                        If S.ForceZ Then Zf = S.Z

                        ' Fixed and variable nodes use the NodeB keyword, which sets them apart
                        ' from the perimeter's Node lines.
                        sOut &= "NodeB: " & Xf & sDel & Yf & sDel & Zf & vbCrLf
                    Next i
                Catch
                End Try

                Try
                    For i = 0 To S.NVAR.GetUpperBound(0)

                        Xf = NV(S.NVAR(i)).X
                        Yf = NV(S.NVAR(i)).Y

                        Nup = NV(S.NVAR(i)).Z.GetUpperBound(0)
                        Zf = NV(S.NVAR(i)).Z(Math.Min(MyN, Nup))

                        If S.ForceZvar Then Zf = S.Zvar
                        If S.ForceZ Then Zf = S.Z

                        sOut &= "NodeB: " & Xf & sDel & Yf & sDel & Zf & vbCrLf
                    Next i
                Catch
                End Try

            End If



        Catch
            ' An error clears everything, so no End line is added and the result is Nothing.
            sOut = ""
        End Try

        ' End is appended to whatever was built.
        If sOut <> "" Then sOut &= "End" & vbCrLf
        If sOut <> "" Then GEN3D_VerticalCut = sOut
    End Function

    ''' <summary>
    ''' Writes a Building block with base and top elevations (top = GradeEL + H, e.g. 100 + 30 =
    ''' 130), floor count and floor depth. It then writes the footprint outline from the border of
    ''' the Foot grid at stage MyN. Each Node line carries a trailing 0 field, and the block ends
    ''' with upper-case END.
    ''' </summary>
    Public Function GEN3D_Building(ByRef MyN As Integer, ByRef MyID As String, ByRef B As Building) As String
        Dim Sdelim As String = ";"

        Dim s As String

        Dim i As Integer
        Dim Nx As Integer

        Dim Ny As Integer
        Dim j As Integer
        Dim N As NODE
        Dim Ztop As Double
        Ztop = B.H + B.GradeEL

        s = "Building" & vbCrLf
        s &= "ID: " & MyID & vbCrLf
        s &= "Zbottom: " & B.GradeEL & vbCrLf
        s &= "Ztop: " & Ztop & vbCrLf
        s &= "Count: " & B.nFloors & vbCrLf
        s &= "Depth: " & B.FloorT & vbCrLf
        ' The border is walked along the bottom row left to right, up the right column, along the
        ' top row right to left, down the left column, then back to Foot(0,0) to close. For Nx =
        ' 2, Ny = 1 this gives (0,0),(1,0),(2,0),(2,1),(1,1),(0,1),(0,0). Inactive border points
        ' are skipped. MyN indexes IsActive and z without clamping, so it must lie within both
        ' arrays.
        Nx = B.Foot.GetUpperBound(0)
        Ny = B.Foot.GetUpperBound(1)
        j = 0
        For i = 0 To Nx
            If B.Foot(i, j).IsActive(MyN) = True Then
                N.X = B.Foot(i, j).x
                N.Y = B.Foot(i, j).y
                N.Z = B.Foot(i, j).z(MyN)
                s &= "Node: " & N.X & Sdelim & N.Y & Sdelim & N.Z & Sdelim & "0" & vbCrLf
            End If
        Next i
        i = Nx
        For j = 1 To Ny
            If B.Foot(i, j).IsActive(MyN) = True Then
                N.X = B.Foot(i, j).x
                N.Y = B.Foot(i, j).y
                N.Z = B.Foot(i, j).z(MyN)
                s &= "Node: " & N.X & Sdelim & N.Y & Sdelim & N.Z & Sdelim & "0" & vbCrLf
            End If
        Next j

        ' With Ny = 0 the right column is empty, and this row revisits the bottom row in reverse;
        ' for example, Nx = 2 adds (1,0),(0,0).
        j = Ny
        For i = Nx - 1 To 0 Step -1
            If B.Foot(i, j).IsActive(MyN) = True Then
                N.X = B.Foot(i, j).x
                N.Y = B.Foot(i, j).y
                N.Z = B.Foot(i, j).z(MyN)
                s &= "Node: " & N.X & Sdelim & N.Y & Sdelim & N.Z & Sdelim & "0" & vbCrLf
            End If
        Next i
        i = 0
        For j = Ny - 1 To 1 Step -1
            If B.Foot(i, j).IsActive(MyN) = True Then
                N.X = B.Foot(i, j).x
                N.Y = B.Foot(i, j).y
                N.Z = B.Foot(i, j).z(MyN)
                s &= "Node: " & N.X & Sdelim & N.Y & Sdelim & N.Z & Sdelim & "0" & vbCrLf
            End If
        Next j
        i = 0
        j = 0
        ' The closing node is written even if Foot(0,0) is inactive at this stage.
        N.X = B.Foot(i, j).x
        N.Y = B.Foot(i, j).y
        N.Z = B.Foot(i, j).z(MyN)
        s &= "Node: " & N.X & Sdelim & N.Y & Sdelim & N.Z & Sdelim & "0" & vbCrLf
        s &= "END" & vbCrLf
        GEN3D_Building = s

    End Function


#End Region

#End Region

End Module
