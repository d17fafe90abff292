' Draws support reaction arrows on a printed page and turns a Wall record into delimited text.
' Draw_SupportRP maps model coordinates to page pixels with the graph scales. For each support it
' picks a base rotation and corrects the support's angle for unequal X and Y scales. It then
' passes a length, a direction and a label to DrawLeaderP, and the global Show_Envelopes flag
' selects single-stage or envelope labels. WallToString appends the wall's lines to e in a fixed
' order; the slab layout and the trailing lines depend on MyVER, and slab, pile, beam and
' user-beam data are written through their own ToString helpers.
Partial Module ModMain
#Region "Drawings"
    Public Sub Draw_SupportRP(ByRef target As System.Drawing.Printing.PrintPageEventArgs, _
                             ByRef MyW As Wall, _
                             ByVal MyN As Integer, _
                             ByRef MySP() As Support, _
                             ByVal MyG As MODgraphs.GraphSetting, _
                             ByVal SCLDraw As Double, _
                             ByVal Xo As Double, _
                             ByVal Yo As Double, _
                             ByVal MyWidth As Integer, _
                             ByVal MyHeight As Integer, _
                             ByRef MyInfo As MODprojectInfo.ProjectInformation, _
                             ByRef DS As MOD_DesignSections.DesignSection)
        Dim G As Graphics = target.Graphics
        Dim B As Pen = New Pen(Drawing.Color.Green)
        Dim I As Integer
        Dim J As Integer
        Dim SCL As Double = 1.0
        B.Width = 2.0
        Dim TheFont As Font = New System.Drawing.Font("Arial", 8.0, FontStyle.Regular)
        Dim BB As SolidBrush = New SolidBrush(Color.Black)
        Dim FF As SolidBrush = New SolidBrush(Color.Black)
        Dim SCALEX As Double = MyG.ScaleX
        Dim SCALEY As Double = MyG.ScaleY
        Dim MyUn As String
        Dim myvalue As Double
        Dim y0 As Integer
        Dim x0 As Integer
        Dim k As Double, m As Double
        Dim U As Integer
        ' With autoscale on, the fixed scales are replaced by pixels per model unit, leaving 40 px
        ' of width and 50 px of height as margin. For example, MyWidth 840 over an X range of 20
        ' gives SCALEX = 40.
        If MyG.UseAutoScale = True Then
            SCALEX = (MyWidth - 40) / Math.Abs(MyG.Xmax - MyG.Xmin)
            SCALEY = (MyHeight - 50) / Math.Abs(MyG.Ymax - MyG.Ymin)
        End If
        Dim Angle As Double
        Dim MyLabel As String
        Dim A As Double, B1 As Double
        Try

            J = MySP.GetUpperBound(0)

            ' Arrows are drawn only when ReverseY is True; otherwise the page gets no reactions.
            If MyG.ReverseY = True Then

                For I = 0 To J
                    ' A support is drawn if it is active in stage MyN, or for every support when
                    ' envelopes are shown.
                    If MySP(I).IsActive(MyN) = True Or Show_Envelopes Then
                        ' A is a base rotation chosen by support type and angle. Any combination
                        ' not listed keeps A = 0, and −2π is a full turn, which points the same
                        ' way as 0.
                        A = 0
                        Select Case MySP(I).Type
                            Case enumSupportType.Strut
                                A = -Math.PI * 2
                            Case enumSupportType.Anchor
                                Select Case MySP(I).Angle
                                    Case -180
                                        A = Math.PI
                                    Case 0
                                        A = -Math.PI * 2
                                    Case 180
                                        A = Math.PI
                                End Select

                            Case enumSupportType.RakerBot
                                A = 0
                                If MySP(I).Angle = 90 Then A = Math.PI
                            Case enumSupportType.RakerTop
                                Select Case MySP(I).Angle
                                    Case -180
                                        A = Math.PI
                                    Case 0
                                        A = -Math.PI * 2
                                    Case 180
                                        A = Math.PI
                                End Select
                            Case enumSupportType.UserSpring
                            Case enumSupportType.Rankine
                        End Select

                        ' The angle in degrees becomes radians and is then skewed for the page
                        ' scales: atan(SCALEY·tan θ / SCALEX). For example, 45° with SCALEY =
                        ' 2·SCALEX becomes atan(2) ≈ 63.4°. Atan returns values only within ±90°,
                        ' and 0 and ±π are skipped so their direction is kept.
                        Angle = MySP(I).Angle * Math.PI / 180

                        Try
                            If Angle <> 0 And Angle <> Math.PI And Angle <> -Math.PI Then


                                Angle = Math.Atan(SCALEY * Math.Tan(Angle) / SCALEX)

                            End If
                        Catch ex As Exception

                        End Try

                        ' The stage reaction Fx is divided by the spacing S before it is drawn and
                        ' labelled.
                        myvalue = MySP(I).Fx(MyN) / MySP(I).S

                        m = MyW.W
                        ' The arrow starts on the wall's right face (X + W), and y grows downward
                        ' from Ymax. For example, Yo 20, Ymax 0, Z −5 and SCALEY 10 give y0 = 70.
                        y0 = CInt(Yo + (MyG.Ymax - MySP(I).Z) * SCALEY)
                        x0 = CInt(Xo + (MyW.X + m - MyG.Xmin) * SCALEX)
                        If Show_Envelopes = False Then


                            ' The arrow length is the value times SCLDraw, its direction is A + π
                            ' − Angle, and its label is the value rounded to two decimals with the
                            ' wall load unit.
                            DrawLeaderP(target, x0, y0, myvalue * SCLDraw, A + Math.PI - Angle, 10, 0, CStr(System.Math.Round(myvalue, 2)) & " " & DS.ProjectInfo.UnitWL, B, MyWidth, MyHeight)
                        Else

                            ' The envelope label starts with the stage value, but myvalue is then
                            ' overwritten, so the arrow's length comes from Rmax, not from the
                            ' stage reaction.
                            MyLabel = CStr(System.Math.Round(myvalue, 2)) & " " & DS.ProjectInfo.UnitWL
                            myvalue = MySP(I).Rmax / MySP(I).S
                            MyLabel = MyLabel & ",(Rmax= " & CStr(System.Math.Round(myvalue, 2)) & " " & DS.ProjectInfo.UnitWL & ", Rmin= " & CStr(System.Math.Round(MySP(I).Rmin / MySP(I).S, 2)) & " " & DS.ProjectInfo.UnitWL & ")"
                            DrawLeaderP(target, x0, y0, myvalue * SCLDraw, A + Math.PI - Angle, 10, 0, MyLabel, B, MyWidth, MyHeight)

                        End If

                        ' A nonzero Flat value gets a second arrow. A negative value gives
                        ' direction 0 with a −5 px shift, and a positive value gives direction π
                        ' with a +5 px shift, while the label shows the absolute value.
                        If MySP(I).Flat(MyN) <> 0 Then
                            myvalue = MySP(I).Flat(MyN) / MySP(I).S
                            MyLabel = CStr(System.Math.Round(Math.Abs(myvalue), 2)) & " " & DS.ProjectInfo.UnitWL
                            If myvalue <= 0 Then
                                Angle = -Math.PI
                                B1 = -5
                            Else
                                Angle = 0
                                B1 = +5
                            End If
                            DrawLeaderP(target, x0 + B1, y0, myvalue * SCLDraw, Math.PI + Angle, 10, 0, MyLabel, B, MyWidth, MyHeight)
                        End If


                    End If

                Next I
            End If
        Catch ex As Exception

        End Try
        ' Disposal sits after the Try, so it still runs when an exception has stopped the loop
        ' early and left the remaining supports undrawn.
        B.Dispose()
        TheFont.Dispose()
        BB.Dispose()
        FF.Dispose()
    End Sub
#End Region
#Region "StringsVer8toVer9"
    Public Sub WallToString(ByRef e As String, _
                            ByRef W As Wall, _
                            ByRef DIVS As String, _
                            ByRef MyVER As Double)
        ' A Nothing name is written as a single space, so the name line is never empty.
        If W.Name Is Nothing Then
            W.Name = " "
        End If
        e &= W.Name & vbCrLf
        ' Each field is appended with VB's default string conversion and separated by DIVS. Each
        ' vbCrLf closes one record line, so the layout of fields per line must not change.
        e &= W.X & DIVS & W.Top & DIVS & W.Econc & DIVS & W.Esteel & DIVS

        e &= W.Fc & DIVS & W.FyRebar & DIVS & W.FySteel & DIVS


        e &= W.ELpass & DIVS & W.Nd & DIVS & W.L & DIVS & W.Lb & DIVS
        e &= W.S & DIVS & W.Sact & DIVS & W.Spass & DIVS
        e &= W.UseElPass & DIVS & W.WallType & DIVS & W.W & vbCrLf
        e &= W.DFrictionType & DIVS & W.DFR & DIVS & W.DFRP & vbCrLf
        e &= W.Y & vbCrLf
        e &= W.UseReinforcement & vbCrLf
        Dim U As Integer, I As Integer
        ' Version 8.136 and older hold a single slab. ReDim Preserve keeps the first slab, drops
        ' any others and writes it with a section length of 10.
        If MyVER <= 8.136 Then
            Try
                ' ReDim W.Lslabsection(0) discards any earlier section lengths before the length
                ' 10 is set.
                ReDim Preserve W.Diaphragm(0)
                ReDim W.Lslabsection(0)
                W.Lslabsection(0) = 10
                If W.Diaphragm(0).Name = "" Then W.Diaphragm(0).Name = " "
                SlabToString(e, W.Diaphragm(0), DIVS, MyVER)
            Catch ex As Exception
                ' If writing the slab fails, the slab is rebuilt with a blank name, the wall's
                ' concrete modulus, rebar yield and fc, and reset reinforcement layers, and then
                ' written again.
                ReDim Preserve W.Diaphragm(0)
                W.Diaphragm(0).Name = " "
                W.Diaphragm(0).E = W.Econc
                W.Diaphragm(0).Fy = W.FyRebar
                W.Diaphragm(0).Fc = W.Fc
                SlabResetReinforcementLayers(W.Diaphragm(0), 0, 0)
                SlabToString(e, W.Diaphragm(0), DIVS, MyVER)
            End Try

            ' The spiral flag, the Rv bar fields and the Sh and Sv spacings follow each slab on a
            ' line of their own.
            e &= W.Diaphragm(0).IsSpiral & DIVS & W.Diaphragm(0).Rv.Name & DIVS & W.Diaphragm(0).Rv.Ast & DIVS & W.Diaphragm(0).Rv.D & DIVS & W.Diaphragm(0).Sh & DIVS & W.Diaphragm(0).Sv & vbCrLf
        Else
            Dim J As Integer
            ' The first line holds the upper bound J, not the count, so a single slab is written
            ' as 0. Lslabsection is resized to match, and any new entries are 0.
            J = W.Diaphragm.GetUpperBound(0)
            ReDim Preserve W.Lslabsection(J)
            e &= J & DIVS & W.UseMultipleSlabs & vbCrLf
            For I = 0 To J
                e &= CStr(W.Lslabsection(I)) & vbCrLf
                Try
                    If W.Diaphragm(I).Name = "" Then W.Diaphragm(I).Name = " "
                    SlabToString(e, W.Diaphragm(I), DIVS, MyVER)
                Catch ex As Exception
                    ' This fallback sets the name and materials from the wall but does not reset
                    ' the reinforcement layers, unlike the single-slab case.
                    ReDim Preserve W.Diaphragm(J)
                    W.Diaphragm(I).Name = " "
                    W.Diaphragm(I).E = W.Econc
                    W.Diaphragm(I).Fy = W.FyRebar
                    W.Diaphragm(I).Fc = W.Fc
                    SlabToString(e, W.Diaphragm(I), DIVS, MyVER)
                End Try

                e &= W.Diaphragm(I).IsSpiral & DIVS & W.Diaphragm(I).Rv.Name & DIVS & W.Diaphragm(I).Rv.Ast & DIVS & W.Diaphragm(I).Rv.D & DIVS & W.Diaphragm(I).Sh & DIVS & W.Diaphragm(I).Sv & vbCrLf
            Next I

        End If


        SheetPileToString(e, W.Sheet, DIVS, MyVER)

        SteelBeamToString(e, W.Beam, DIVS, MyVER)

        Try
            ' When UserBeams is Nothing, GetUpperBound throws, so a one-element array is created
            ' and at least one user beam is always written.
            U = W.UserBeams.GetUpperBound(0)
        Catch ex As Exception
            ReDim Preserve W.UserBeams(0)
            U = 0
        End Try
        ' As with slabs, the upper bound is written here instead of a count.
        e &= U & vbCrLf
        If U >= 0 Then
            For I = 0 To U
                ModMain.UserBeamToString(e, W.UserBeams(I), DIVS, MyVER)
            Next I
        End If
        ' Each version threshold adds one line, in ascending order, as StringToWall reads them.
        If MyVER >= 7.06 Then e &= W.SP_ClaysIgnore & DIVS & W.SP_ClaysM & vbCrLf
        If MyVER >= 8.06 Then e &= W.DELTA & vbCrLf

        ' This threshold is strictly greater than 8.062, unlike the >= tests around it.
        If MyVER > 8.062 Then e &= W.gConc & DIVS & W.gSteel & vbCrLf


        If MyVER >= 8.065 Then e &= W.adhesionPer & vbCrLf
        If MyVER >= 8.07 Then e &= W.FcTP & DIVS & W.UsePlainConcrete & vbCrLf

        If MyVER >= 8.0743 Then e &= W.FillWConcrete & vbCrLf
        If MyVER >= 8.0744 Then e &= W.UsePipeThread & DIVS & W.ThreadReduce & vbCrLf
        If MyVER >= 8.08 Then e &= W.SteelMatIndex & DIVS & W.ConcMatIndex & DIVS & W.ConcSteelIndex & vbCrLf
        If MyVER >= 8.081 Then e &= W.FIX_ROT_bot & DIVS & W.FIX_ROT_top & DIVS & W.FIX_TR_bot & DIVS & W.FIX_TR_top & vbCrLf
        If MyVER >= 8.1 Then e &= W.LagType & DIVS & W.LagPosition & DIVS & W.LagIndex_Conc & DIVS & W.LagIndex_Timber & DIVS & W.LagPositionUser & vbCrLf
        If MyVER >= 8.119 Then e &= W.ConcreteEffectI & vbCrLf
        If MyVER >= 8.128 Then e &= W.LxUnbraced_Subgrade & vbCrLf
        If MyVER >= 8.144 Then e &= W.UsePileOffset & DIVS & W.PileOffset & DIVS & W.PileOffsetRigidBehavior & DIVS & W.PileOffsetStiffnessFactor & vbCrLf
        If MyVER >= 8.145 Then e &= W.adhesionPerSu & vbCrLf
        If MyVER >= 8.147 Then e &= W.UseCover & vbCrLf
        If MyVER >= 8.161 Then
            Try
                ' A Nothing IsActive array writes −1 and no stage lines; otherwise the upper bound
                ' is written, then one Boolean per stage.
                U = W.IsActive.GetUpperBound(0)
            Catch ex As Exception
                U = -1
            End Try
            e &= U & vbCrLf
            If U >= 0 Then
                For I = 0 To U
                    e &= W.IsActive(I) & vbCrLf
                Next I
            End If

        End If
        If MyVER >= 8.165 Then e &= W.UseDoubleChannel & DIVS & W.ChannelOffset & vbCrLf
        If MyVER >= 8.183 Then e &= W.IsSlave & vbCrLf
        ' The newest fields go last, so output for an older MyVER is the same as the newer layout
        ' with its trailing lines dropped.
        If MyVER >= 9.046 Then e &= W.WallTypeClassIndex & DIVS & W.PipeIsCustom & DIVS & W.PileType & vbCrLf
        If MyVER >= 9.047 Then e &= W.Swater & vbCrLf
        If MyVER >= 9.057 Then e &= W.PipesIncludeConcreteCap & vbCrLf


    End Sub


#End Region

End Module
