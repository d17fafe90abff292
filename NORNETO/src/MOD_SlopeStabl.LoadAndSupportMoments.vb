' Computes the moments that applied loads, horizontal seismic inertia and supports exert about a
' trial slip centre SLP, for a sliding surface made of slices. MQX_Loads sums line-load and
' strip-surcharge moments, each scaled by a load factor and signed by -DR_Side. The footing,
' point-load and area routines divide their moments by the band width YlimMax - YlimMIN, and
' MQx_Building and MQx_Vehicle reduce to MQx_Footing and MQx_PointLoad. Loads are counted only
' inside the x extent from the first slice's Xs1 to the last slice's Xs2. Mresist_Supports sums
' Mresist_Support over active supports, which for tiebacks may instead write forces into the
' slices' tBtiebacks, FsupX and FsupY fields.
Partial Module MOD_SlopeStabl


    Partial Class SlidingSurface


#Region "GENERAL LOADING"

        ''' <summary>
        ''' Sums the horizontal-load moments of every active line load and strip surcharge in DS for
        ''' stage MyN. Each term is its load factor times the lever arm about SLP.Y, with the sign
        ''' flipped by -DR_Side. Loads that are missing or inactive add nothing, so the result
        ''' starts from 0.
        ''' </summary>
        Function MQX_Loads(ByRef DS As DesignSection, ByRef MyN As Integer,
                           ByRef tempUserCode As General_SoilCode,
                           ByRef S As SlidingSurface, ByRef SLP As SlopePoint,
                           ByRef UseSoilCode As Boolean,
                           ByRef SoilCase1 As Integer,
                           ByRef UseStandardFactor As Boolean, ByRef StandardFactor As Double,
                           ByRef y3Dmin As Double, ByRef y3Dmax As Double) As Double

            MQX_Loads = 0.0
            Dim Q As Double
            Dim i As Integer

            'QUESTI VALORI NON SERKONO
            Dim LoadFactorNormal As Double = 1.0
            Dim LoadFactorBraking As Double = 1.0
            Dim LF As Double
            Dim SoilCase As String

            ' Each Try block covers its whole loop, so an exception on one load ends that loop.
            ' The total keeps what was summed before it, and the other group is still processed.
            If DS.LineLoads IsNot Nothing Then
                Try
                    Dim UB As Integer = DS.LineLoads.GetUpperBound(0)
                    For i = 0 To UB
                        ' The stage index is clamped to the last IsActive entry, so a later stage
                        ' reuses the last stored activity flag.
                        If DS.LineLoads(i).IsActive(Math.Min(MyN, DS.LineLoads(i).IsActive.GetUpperBound(0))) = True Then

                            ' The load factor is worked out first, from the code settings or the
                            ' standard factor, and then passed into the moment routine as LF.
                            LF = LoadFactorSlope_LineLoad(MyN, DS.LineLoads(i), i, DS, UseSoilCode, tempUserCode, SoilCase1, SoilCase,
                                                          DR_Side, UseStandardFactor, StandardFactor, SLP.X, SLP.Y)
                            Q = MQx_LineLoad(MyN, DS.LineLoads(i), S, SLP, DS, LF)
                            MQX_Loads += (-DR_Side) * Q
                        End If
                    Next
                Catch ex As Exception
                End Try
            End If

            If (DS.Surcharges Is Nothing) = False Then
                Try
                    Dim UB As Integer = DS.Surcharges.GetUpperBound(0)
                    For i = 0 To UB
                        ' Unlike the line loads, the stage index is not clamped here. An
                        ' out-of-range MyN raises an exception, which the Catch takes, leaving the
                        ' surcharge sum at what was already added.
                        If DS.Surcharges(i).IsActive(MyN) = True Then

                            LF = LoadFactorSlope_StripSurcharge(MyN, DS.Surcharges(i), i, UseSoilCode, DS, tempUserCode, SoilCase1, SoilCase,
                                                                DR_Side, UseStandardFactor, StandardFactor, SLP.X, SLP.Y)

                            Q = MQx_StripLoad(MyN, DS.Surcharges(i), S, SLP, DS, LF)
                            MQX_Loads += (-DR_Side) * Q
                        End If
                    Next
                Catch ex As Exception
                End Try
            End If

        End Function
        ''' <summary>
        ''' Returns Px(k) * LF * DX3 for one line load, where DX3 is the vertical lever arm SLP.Y -
        ''' Z(k). DX3 stays 0, and so does the result, when the load is inactive, lies outside the
        ''' slices' x extent, or is buried at or below the slip base.
        ''' </summary>
        Function MQx_LineLoad(ByRef MyN As Integer, ByRef L As LineLoad, ByRef S As SlidingSurface, SLP As SlopePoint, ByRef DS As DesignSection,
                              ByRef LF As Double) As Double
            Dim i As Integer
            Dim DX3 As Double = 0.0
            Dim yhtemp As Double = 0.0
            Dim ySup As Double
            Dim Ytemp As Double

            MQx_LineLoad = 0.0
            ' Stages beyond the last IsActive entry use that entry.
            Dim k As Integer = Math.Min(MyN, L.IsActive.GetUpperBound(0))

            If L.IsActive(k) = True Then
                ' A load on a wall always gets its lever arm, with no check against the sliding
                ' surface or the ground.
                If L.IsOnWall = False Then
                    Dim JJ As Integer = S.Slices.GetUpperBound(0)
                    ' Only the outer bounds are tested here: the first slice's left edge and the
                    ' last slice's right edge.
                    If L.X >= S.Slices(0).Xs1 And L.X <= S.Slices(JJ).Xs2 Then
                        ' A surface load is taken as lying on the sliding mass, so no depth test
                        ' is needed.
                        If L.IsSurface = True Then
                            DX3 = SLP.Y - L.Z(k)
                        Else
                            ySup = Y_SurfaceGeneral(MyN, L.X, DS)
                            ' A buried load above the ground line at L.X contributes nothing.
                            If L.Z(k) <= ySup Then
                                For i = 0 To JJ
                                    If L.X >= S.Slices(i).Xs1 And L.X <= S.Slices(i).Xs2 Then
                                        ' Interpolates the slip base under L.X within the slice
                                        ' that holds it. Example: Xs1=2, Zs1=1, Zs2=2, DX=2, L.X=3
                                        ' gives Ytemp = 1 + 1*1/2 = 1.5.
                                        Ytemp = S.Slices(i).Zs1 + (L.X - S.Slices(i).Xs1) * (S.Slices(i).Zs2 - S.Slices(i).Zs1) / (S.Slices(i).DX)
                                        ' The load counts only when it is strictly above the slip
                                        ' base, that is, inside the sliding mass. Exit For stops
                                        ' at the first slice that contains L.X, so on a shared
                                        ' edge the left slice decides.
                                        If L.Z(k) > Ytemp Then DX3 = SLP.Y - L.Z(k)
                                        Exit For
                                    End If
                                Next i
                            Else
                                DX3 = 0.0
                            End If
                        End If
                    End If
                Else
                    DX3 = SLP.Y - L.Z(k)
                End If
            End If

            MQx_LineLoad = L.Px(k) * DX3 * LF

        End Function
        ''' <summary>
        ''' Returns the horizontal moment about SLP.Y of a strip surcharge whose intensity varies
        ''' linearly from qX(0) to qX(1), times LF. Wall loads are handled as one trapezoid. Other
        ''' strips are cut into 40 trapezoids, and each one adds force times (SLP.Y minus its
        ''' centroid elevation) when it falls inside the sliding mass.
        ''' </summary>
        Function MQx_StripLoad(ByRef MyN As Integer, ByRef S As Surcharge, ByRef SF As SlidingSurface, ByRef SLP As SlopePoint, ByRef DS As DesignSection,
                               ByRef LF As Double) As Double

            MQx_StripLoad = 0.0
            Dim j As Integer
            Dim i As Integer
            Dim ZS As Double
            Dim Xav As Double
            Dim Zav As Double
            Dim X2 As Double
            Dim Xc As Double
            Dim DX As Double
            Dim DZ As Double
            Dim DZstep As Double
            Dim DX2 As Double
            Dim DZ2 As Double
            Dim Zbase As Double
            Dim Zslide As Double
            Dim Ysup As Double
            Dim IsZero As Boolean
            Dim qav As Double
            Dim Mrx As Double
            Dim DX3 As Double
            Dim IsOK As Boolean
            Dim JJ As Integer
            ' Number of sub-trapezoids per strip. More steps give a finer centroid at a higher
            ' cost.
            Dim steps As Integer = 40
            JJ = SF.Slices.GetUpperBound(0)

            Try

                If S.IsActive(MyN) = True Then
                    If S.IsOnWall = True Then
                        ' Resultant of the trapezoidal load along the wall height. Example: qX =
                        ' 10 and 20 over Z = 5 to 3 gives (10+20)*2/2 = 30.
                        DZ = (S.qX(0, MyN) + S.qX(1, MyN)) * Math.Abs(S.Z(1, MyN) - S.Z(0, MyN)) / 2.0
                        ' A zero resultant skips straight to the scaling label, which returns 0.
                        If DZ = 0.0 Then GoTo Line1000
                        ' The centroid offset from TrapezoidRight_Center is taken down from the
                        ' higher end. The intensities are passed in an order that matches which
                        ' end is on top.
                        If S.Z(1, MyN) <= S.Z(0, MyN) Then
                            DX = Mod_Math.TrapezoidRight_Center(S.Z(0, MyN) - S.Z(1, MyN), S.qX(0, MyN), S.qX(1, MyN))
                            ZS = S.Z(0, MyN) - DX
                        Else
                            DX = Mod_Math.TrapezoidRight_Center(S.Z(1, MyN) - S.Z(0, MyN), S.qX(1, MyN), S.qX(0, MyN))
                            ZS = S.Z(1, MyN) - DX
                        End If
                        MQx_StripLoad = DZ * (SLP.Y - ZS)
                    Else
                        ' A surface strip follows the ground line. Each sub-segment ends at
                        ' Y_SurfaceGeneral for its right x, while the first segment starts at the
                        ' stored Z(0).
                        If S.IsSurface = True Then
                            DX = (S.X(1) - S.X(0)) / steps
                            Xav = S.X(0)
                            Zav = S.Z(0, MyN)
                            DZ = S.qX(0, MyN)
                            ' DZ2 becomes the intensity gradient per unit x. Example: q from 10 to
                            ' 18 over x 0 to 4 gives 2 per unit, so each 0.1 step adds 0.2.
                            DZ2 = S.qX(1, MyN) - S.qX(0, MyN)
                            ' A strip with equal end x-values has no width on the surface, and
                            ' this branch leaves the result at 0.
                            If S.X(1) <> S.X(0) Then
                                DZ2 = DZ2 / (S.X(1) - S.X(0))

                                For j = 1 To steps
                                    X2 = Xav + DX
                                    qav = DZ + DZ2 * DX
                                    Zbase = ModMain.Y_SurfaceGeneral(MyN, X2, DS)
                                    ' The segment length runs along the sloping ground, not its
                                    ' horizontal projection, so steeper ground takes more load per
                                    ' step.
                                    DX2 = Math.Sqrt(DX ^ 2 + (Zbase - Zav) ^ 2)
                                    ' Despite its name, Mrx holds the force of this sub-trapezoid:
                                    ' mean intensity times segment length.
                                    Mrx = (DZ + qav) * DX2 / 2.0
                                    IsOK = Mod_Math.Find_Centroid_TrapezoidVals(Xav, Zav, X2, DZ, Zbase, qav, Xc, ZS)
                                    If IsOK = True Then
                                        ' Only the centroid's x is tested against the slice
                                        ' extent. The depth test is not needed for a load on the
                                        ' surface.
                                        If Xc >= SF.Slices(0).Xs1 And Xc <= SF.Slices(JJ).Xs2 Then
                                            DX3 = SLP.Y - ZS
                                            MQx_StripLoad += DX3 * Mrx
                                        End If
                                    End If
                                    ' The end of this segment becomes the start of the next,
                                    ' carrying the running intensity forward.
                                    Xav = X2
                                    Zav = Zbase
                                    DZ = qav
                                Next
                            End If
                        Else
                            ' A buried strip runs straight from (X(0),Z(0)) to (X(1),Z(1)), with
                            ' elevation stepping evenly by DZstep.
                            DX = (S.X(1) - S.X(0)) / steps
                            DZstep = (S.Z(1, MyN) - S.Z(0, MyN)) / steps
                            Xav = S.X(0)
                            Zav = S.Z(0, MyN)
                            DZ = S.qX(0, MyN)
                            If S.X(1) <> S.X(0) Then
                                DZ2 = S.qX(1, MyN) - S.qX(0, MyN)
                                DZ2 = DZ2 / (S.X(1) - S.X(0))

                                For j = 1 To steps
                                    X2 = Xav + DX
                                    qav = DZ + DZ2 * DX
                                    Zbase = Zav + DZstep
                                    DX2 = Math.Sqrt(DX ^ 2 + (Zbase - Zav) ^ 2)
                                    Mrx = (DZ + qav) * DX2 / 2.0
                                    IsOK = Mod_Math.Find_Centroid_TrapezoidVals(Xav, Zav, X2, DZ, Zbase, qav, Xc, ZS)
                                    ' A centroid counts only if it lies within the slice extent
                                    ' and Y_SlidingSurfaceBase finds a base under it. Its
                                    ' elevation must also sit between that base and the ground
                                    ' line.
                                    If Xc >= SF.Slices(0).Xs1 And Xc <= SF.Slices(JJ).Xs2 Then
                                        Ysup = ModMain.Y_SurfaceGeneral(MyN, Xc, DS)
                                        IsZero = Y_SlidingSurfaceBase(SF, Xc, Zslide)
                                        If IsZero = True And IsOK = True Then
                                            If ZS <= Ysup And ZS >= Zslide Then
                                                DX3 = SLP.Y - ZS
                                                MQx_StripLoad += (DX3) * Mrx
                                            End If
                                        End If
                                    End If
                                    Xav = X2
                                    Zav = Zbase
                                    DZ = qav
                                Next

                            Else
                                ' Vertical buried strip: all sub-trapezoids share x = X(0), so
                                ' each segment's length is just |DZstep|.
                                DZstep = (S.Z(1, MyN) - S.Z(0, MyN)) / steps
                                Xav = S.X(0)
                                X2 = Xav
                                Zav = S.Z(0, MyN)
                                DZ = S.qX(0, MyN)
                                DX2 = Math.Abs(DZstep)
                                For j = 1 To steps
                                    ' Intensity rises by one fortieth of the end difference per
                                    ' step, since there is no x span to spread a gradient over.
                                    qav = DZ + (S.qX(1, MyN) - S.qX(0, MyN)) / steps
                                    Zbase = Zav + DZstep
                                    Mrx = (DZ + qav) * DX2 / 2.0
                                    IsOK = Mod_Math.Find_Centroid_TrapezoidVals(Xav, Zav, X2, DZ, Zbase, qav, Xc, ZS)
                                    If Xc >= SF.Slices(0).Xs1 And Xc <= SF.Slices(JJ).Xs2 Then
                                        Ysup = ModMain.Y_SurfaceGeneral(MyN, Xc, DS)
                                        IsZero = Y_SlidingSurfaceBase(SF, Xc, Zslide)
                                        If IsZero = True And IsOK = True Then
                                            If ZS <= Ysup And ZS >= Zslide Then
                                                DX3 = SLP.Y - ZS
                                                MQx_StripLoad += DX3 * Mrx
                                            End If
                                        End If
                                    End If
                                    ' Only elevation and intensity advance. Xav and X2 stay at
                                    ' X(0) for the vertical strip.
                                    Zav = Zbase
                                    DZ = qav

                                Next
                            End If
                        End If
                    End If
                End If

            Catch ex As Exception
                ' Any exception resets the partial sum, so a failed strip adds nothing.
                MQx_StripLoad = 0.0
            End Try
Line1000:
            ' Every path that gets here, including the zero-resultant jump and the caught
            ' exception, applies the load factor once at the end.
            MQx_StripLoad = MQx_StripLoad * LF
        End Function
        ''' <summary>
        ''' Moment of a footing's vertical force P(mn) about SLP.Y, divided by the band width
        ''' YlimMax - YlimMIN. It counts only when the footing's Y lies in that band and its X lies
        ''' within the slices. Buried footings must also sit above the slip base and at or below the
        ''' ground.
        ''' </summary>
        Function MQx_Footing(ByRef MyN1 As Integer, ByRef L As Footing, ByRef S As SlidingSurface, SLP As SlopePoint, ByRef DS As DesignSection,
                              ByRef LF As Double) As Double
            Dim JJ As Integer
            Dim i As Integer
            Dim DX3 As Double = 0.0
            Dim yhtemp As Double = 0.0

            Dim ySup As Double

            Dim Ytemp As Double
            Dim mn As Integer

            ' The stage is clamped to the last IsActive entry, and the clamped index mn is used
            ' for every stage-dependent read below, including the ground line.
            mn = Math.Min(MyN1, L.IsActive.GetUpperBound(0))

            Dim DY As Double

            MQx_Footing = 0.0

            If L.IsActive(mn) = True Then

                DY = YlimMax - YlimMIN

                JJ = S.Slices.GetUpperBound(0)
                If L.Y >= YlimMIN And L.Y <= YlimMax Then
                    If L.X >= S.Slices(0).Xs1 And L.X <= S.Slices(JJ).Xs2 Then
                        If L.IsSurface = True Then
                            DX3 = SLP.Y - L.Z(mn)
                        Else
                            ySup = Y_SurfaceGeneral(mn, L.X, DS)
                            If L.Z(mn) <= ySup Then
                                For i = 0 To JJ
                                    If L.X >= S.Slices(i).Xs1 And L.X <= S.Slices(i).Xs2 Then
                                        ' Same linear interpolation of the slip base under L.X as
                                        ' in MQx_LineLoad.
                                        Ytemp = S.Slices(i).Zs1 + (L.X - S.Slices(i).Xs1) * (S.Slices(i).Zs2 - S.Slices(i).Zs1) / (S.Slices(i).DX)
                                        If L.Z(mn) > Ytemp Then DX3 = SLP.Y - L.Z(mn)
                                        Exit For
                                    End If
                                Next i
                            Else
                                DX3 = 0.0
                            End If
                        End If
                    End If
                End If

            End If



            ' A footing outside the band or the slices keeps DX3 = 0, but the division by DY still
            ' runs.
            MQx_Footing = L.P(mn) * DX3 * LF / (DY)


        End Function
        ''' <summary>
        ''' Sums MQx_Footing over every entry of the two-dimensional Foot grid. The caller's load
        ''' factor is passed to each footing unchanged.
        ''' </summary>
        Function MQx_Building(ByRef MyN1 As Integer, ByRef L As Building, ByRef S As SlidingSurface, SLP As SlopePoint, ByRef DS As DesignSection,
                              ByRef LF As Double) As Double
            Dim i, J As Integer
            Dim TempForce As Double


            Try
                ' An inactive building exits before the loop, returning the function's default of
                ' 0.
                Dim mn As Integer = Math.Min(MyN1, L.IsActive.GetUpperBound(0))

                If L.IsActive(mn) = False Then Exit Function

                Dim [sUB], TUB As Integer
                [sUB] = L.Foot.GetUpperBound(0)
                TUB = L.Foot.GetUpperBound(1)

                For i = 0 To [sUB]
                    For J = 0 To TUB
                        ' Each footing receives the already clamped stage, which MQx_Footing
                        ' clamps again against its own IsActive array.
                        TempForce = MQx_Footing(mn, L.Foot(i, J), S, SLP, DS, LF)
                        MQx_Building += TempForce
                    Next
                Next

            Catch ex As Exception
            End Try




        End Function
        ''' <summary>
        ''' Same scheme as MQx_Footing, using the vertical force Pz(mn). There is no surface
        ''' shortcut: every point load must be within the band and the slices, not above the ground,
        ''' and strictly above the slip base.
        ''' </summary>
        Function MQx_PointLoad(ByRef MyN1 As Integer, ByRef L As PointLoad, ByRef S As SlidingSurface, SLP As SlopePoint, ByRef DS As DesignSection,
                                             ByRef LF As Double) As Double
            Dim JJ As Integer
            Dim i As Integer
            Dim DX3 As Double = 0.0
            Dim yhtemp As Double = 0.0
            Dim DY As Double
            Dim ySup As Double
            Dim mn As Integer
            Dim Ytemp As Double

            MQx_PointLoad = 0.0
            mn = Math.Min(MyN1, L.IsActive.GetUpperBound(0))
            If L.IsActive(mn) = True Then
                DY = YlimMax - YlimMIN
                JJ = S.Slices.GetUpperBound(0)
                If L.Y >= YlimMIN And L.Y <= YlimMax Then
                    If L.X >= S.Slices(0).Xs1 And L.X <= S.Slices(JJ).Xs2 Then
                        ySup = Y_SurfaceGeneral(mn, L.X, DS)
                        If L.Z(mn) <= ySup Then
                            For i = 0 To JJ
                                If L.X >= S.Slices(i).Xs1 And L.X <= S.Slices(i).Xs2 Then
                                    Ytemp = S.Slices(i).Zs1 + (L.X - S.Slices(i).Xs1) * (S.Slices(i).Zs2 - S.Slices(i).Zs1) / (S.Slices(i).DX)
                                    If L.Z(mn) > Ytemp Then DX3 = SLP.Y - L.Z(mn)
                                    Exit For
                                End If
                            Next i
                        Else
                            DX3 = 0.0
                        End If
                    End If
                End If
            End If

            MQx_PointLoad = L.Pz(mn) * DX3 * LF / DY


        End Function
        ''' <summary>
        ''' Splits each axle into two wheel loads of half AxleLoad, placed at the axle's two wheel
        ''' positions xA/yA/zA(i, 0 or 1, mn). Each wheel is evaluated as a point load, and the sum
        ''' is returned.
        ''' </summary>
        Function MQx_Vehicle(ByRef MyN1 As Integer, ByRef U As Vehicle, ByRef S As SlidingSurface, SLP As SlopePoint, ByRef DS As DesignSection,
                             ByRef LF As Double) As Double
            Dim i As Integer
            Dim mn As Integer
            Dim tempPointLoad As PointLoad
            Dim a As Double
            mn = Math.Min(MyN1, U.IsActive.GetUpperBound(0))

            MQx_Vehicle = 0.0


            If U.IsActive(mn) = False Then Exit Function

            ' One temporary point load is built for stage mn and reused for every wheel. Only that
            ' stage's entries are overwritten.
            tempPointLoad = New PointLoad(mn, "TEMP")

            ' The loop bound comes from AxleOffset, so xA, yA, zA and AxleLoad need at least as
            ' many axle entries.
            For i = 0 To U.AxleOffset.GetUpperBound(0)
                tempPointLoad.X = U.xA(i, 0, mn)
                tempPointLoad.Y = U.yA(i, 0, mn)
                tempPointLoad.Z(mn) = U.zA(i, 0, mn)
                tempPointLoad.Pz(mn) = U.AxleLoad(i) * 0.5
                ' The flag is set on the first wheel and stays set for all later wheels, because
                ' the same object is reused.
                tempPointLoad.IsActive(mn) = True
                a = MQx_PointLoad(mn, tempPointLoad, S, SLP, DS, LF)
                MQx_Vehicle += a

                tempPointLoad.X = U.xA(i, 1, mn)
                tempPointLoad.Y = U.yA(i, 1, mn)
                tempPointLoad.Z(mn) = U.zA(i, 1, mn)
                tempPointLoad.Pz(mn) = U.AxleLoad(i) * 0.5
                a = MQx_PointLoad(mn, tempPointLoad, S, SLP, DS, LF)
                MQx_Vehicle += a
            Next

        End Function
        ''' <summary>
        ''' Moment of a uniform area load about SLP.X, per unit band width. The load polygon is
        ''' clipped to the rectangle spanning the slices' x extent and YlimMIN to YlimMax. The
        ''' clipped area times qZ(mn) times LF acts at the clipped centroid xm.
        ''' </summary>
        Function MQx_UniformAreaSurcharge(ByRef MyN1 As Integer, ByRef L As UniformAreaSurcharge, ByRef S As SlidingSurface,
                                          SLP As SlopePoint, ByRef DS As DesignSection,
                                          ByRef LF As Double) As Double

            'calcola l'area con Green e la moltiplica per il carico verticale
            Dim JJ As Integer
            Dim aTEMP As Double
            Dim mn As Integer
            mn = Math.Min(MyN1, L.IsActive.GetUpperBound(0))

            ' An inactive load exits early, returning the default 0.
            If L.IsActive(mn) = False Then Exit Function

            JJ = S.Slices.GetUpperBound(0)
            Try
                Dim DeltaY As Double = Math.Abs(YlimMax - YlimMIN)
                Dim xm As Double
                Dim ym As Double
                ' Passes the x bounds as maximum then minimum and the y bounds as maximum then
                ' minimum. The clipped centroid comes back in xm and ym.
                aTEMP = Mod_Math.Path_Area_WithinBoundaries(L.X, L.Y, S.Slices(JJ).Xs2, S.Slices(0).Xs1, YlimMax, YlimMIN, xm, ym)

                If aTEMP > 0.0 Then
                    ' The lever arm is horizontal, since the load is vertical. Example: area 6, qZ
                    ' 10, LF 1.5, SLP.X - xm = 4, band width 3 gives 6*10*1.5*4/3 = 120.
                    MQx_UniformAreaSurcharge = aTEMP * L.qZ(mn) * LF * (SLP.X - xm) / DeltaY
                End If

            Catch ex As Exception
                MQx_UniformAreaSurcharge = 0.0
            End Try
        End Function

#End Region

#Region "SLOPE WITH SEISMICS"

#Region "HORIZONTAL SEISMIC LOADS"
        ''' <summary>
        ''' Sums, over all slices, slice weight Wn times horizontal coefficient Ax times the
        ''' vertical lever ZC - Zcw. The DR_Side parameter shadows the class member of the same
        ''' name.
        ''' </summary>
        Function M_seismic_AX(ByRef S As SlidingSurface, ByRef ZC As Double, ByRef OptionReturnABS As Boolean, ByRef DR_Side As Integer) As Double
            Dim i As Integer
            Dim ius As Integer = S.Slices.GetUpperBound(0)

            M_seismic_AX = 0.0
            For i = 0 To ius
                ' Example: Wn=100, Ax=0.1, ZC=10, Zcw=4 adds 100*0.1*6 = 60.
                M_seismic_AX += (S.Slices(i).Wn * S.Slices(i).Ax * (ZC - S.Slices(i).Zcw))
            Next
            ' A negative total is flipped positive only when absolute values are requested and
            ' DR_Side is 1. Otherwise the sign is kept.
            If OptionReturnABS = True Then
                If DR_Side = 1 And M_seismic_AX < 0.0 Then M_seismic_AX = Math.Abs(M_seismic_AX)
            End If
        End Function
#End Region

#Region "MOMENT DUE TO SUPPORTS"
        ''' <summary>
        ''' Adds up Mresist_Support for every support active at stage MyN. If DS.Supports is Nothing
        ''' or any call throws, the Catch returns the total gathered so far, which is 0 in the
        ''' Nothing case.
        ''' </summary>
        Function Mresist_Supports(ByVal MyN As Integer, ByRef DS As DesignSection, ByRef DR_Side As Integer, ByRef S As SlidingSurface,
                                  ByRef SL As SlopeSearch, ByRef SLP As SlopePoint, ByRef MySoils() As Soil, ByRef MyB As Boring, ByRef tempUserCode As General_SoilCode,
                                  ByRef MyR As Double, ByRef UseCustomLineMode As Boolean, ByRef UseSlopeCodeB As Boolean)


            Dim i As Integer
            Mresist_Supports = 0.0

            Dim temp, Tot As Double

            Tot = 0.0
            Try
                For i = 0 To DS.Supports.GetUpperBound(0)
                    temp = 0.0
                    If DS.Supports(i).IsActive(MyN) = True Then
                        temp = Mresist_Support(DS.Supports(i), S, SL, MyN, MyB, SLP, DR_Side, MyR, DS.ProjectInfo.UnitSystem, MySoils, tempUserCode, DS, UseCustomLineMode, UseSlopeCodeB)
                        Tot += temp
                    End If
                Next

            Catch ex As Exception
            End Try

            Return Tot
        End Function
        ''' <summary>
        ''' Returns the resisting moment of one support about SLP, or 0 when the support is
        ''' inactive, when SL.SUP_Type is 3, or when its position rules it out. STRns is the chosen
        ''' force per unit spacing SP.S. The final block adds its horizontal component times the
        ''' vertical arm to Tot, unless the tieback was instead applied as slice forces.
        ''' </summary>
        Function Mresist_Support(ByRef SP As Support, ByRef S As SlidingSurface, ByRef SL As SlopeSearch, ByRef MyN As Integer, ByRef MyB As Boring, ByRef SLP As SlopePoint,
                                 ByRef DR_Side As Integer, ByRef R As Double, ByRef MyU As Integer, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode,
                                 ByRef DS As DesignSection, ByRef UseCustomLineMode As Boolean, ByRef UseSlopeCodeB As Boolean) As Double


            Dim XTBLS As Double
            Dim YTBLS As Double
            Dim F_STR As Double
            Dim F_SLS As Double
            Dim isTiebackNotAligned As Boolean
            Dim SliceRank As Integer
            Dim k As Integer
            Dim UB As Integer
            Dim temp1 As Double = 0.0
            Dim STRns As Double  ' FATTORE PER I CARICHI STRUTTURALI
            Dim Xray As Double
            Dim SlopeAlpha As Double
            Dim k2 As Integer
            Dim Resist As Boolean = False
            'STABILITA' DEL PENDIO    
            Mresist_Support = 0.0
            Dim Tot As Double
            Dim F As Double

            If SP.IsActive(MyN) = False Then Exit Function
            If SL.SUP_Type = 3 Then
                Exit Function
            Else
                STRns = 0.0
                F = 0.0
            End If

            ' x0 and x1 bound the sliding surface horizontally. All position checks below compare
            ' the support head SP.X, and the point Lfree along its axis, against them.
            UB = S.Slices.GetUpperBound(0)
            Dim x0 As Double = S.Slices(0).Xs1
            Dim x1 As Double = S.Slices(CInt(UB)).Xs2

            isTiebackNotAligned = False
            Tot = 0.0
            Select Case SP.Type
                Case 0  '' TIEBACK ANCHOR

                    ' EFF_Tieback fills in the capacities F_STR and F_SLS, the point XTBLS/YTBLS,
                    ' the slice index SliceRank and the not-aligned flag. All of these are used
                    ' below.
                    Dim MsupSTR As Double = EFF_Tieback(MyN, SP, S, MyB, Tiebacks, F_STR, F_SLS, DR_Side, MyU, MySoils, tempUserCode, DS, XTBLS, YTBLS, SliceRank, isTiebackNotAligned, UseCustomLineMode, UseSlopeCodeB)

                    ' With k2 = 1, the tieback keeps the sign that -DR_Side gives in the final
                    ' block.
                    k2 = 1.0 'SI FA COSI CHE LA STRUTTURA SIA SEMPRE PORTANTE

                    If MsupSTR > 0.0 Then
                        MsupSTR = MsupSTR  'aggiorno
                    End If


                    ' SUP_Type chooses which force governs: 0 the working force capped by F_STR, 1
                    ' the allowable structural value capped by F_STR, 2 the ultimate value capped
                    ' by F_SLS. Each is divided by spacing SP.S.
                    Select Case SL.SUP_Type
                        Case 0 'ANCHOR UTILIZATION %
                            STRns = Math.Min(Math.Abs(SP.Fx(MyN)), F_STR) / SP.S

                        Case 1 'ULTIMATE ANCHOR STRUCTURAL CAPACITY
                            STRns = Math.Min(SP.PallSTR(MyN), F_STR) / SP.S

                        Case 2 'ULTIMATE ANCHOR GEOTECNICAL CAPACITY
                            STRns = Math.Min(SP.PultSTR(MyN), F_SLS) / SP.S
                    End Select
                    If STRns > 0.0 Then
                        If isTiebackNotAligned = False Then

                            ' 180*π/180 is π, so SlopeAlpha is π minus the slice base angle an.
                            SlopeAlpha = 180.0 * Math.PI / 180.0 - S.Slices(SliceRank).an
                            ' By default the tieback becomes a moment term in Tot. The alternative
                            ' below adds its shear and force components to the slice and sets
                            ' Resist, so this function then returns 0 for it.
                            If SL.Option_IncreaseBaseShearDueToTiebacks = False Then
                                Xray = SP.Angle * Math.PI / 180
                                Tot = Moment_ForceShearAtSlice(STRns, Xray, XTBLS, YTBLS, SLP.X, SLP.Y, SlopeAlpha, S.Slices(SliceRank).FR)
                            Else
                                S.Slices(SliceRank).tBtiebacks += ForceShearAtSlice_DueToF(STRns, SP.Angle * Math.PI / 180, XTBLS, YTBLS, SLP.X, SLP.Y, SlopeAlpha, S.Slices(SliceRank).FR)

                                ' The force components use the support angle converted from
                                ' degrees. Example: STRns 50 at 30° adds about 43.3 to FsupX and
                                ' 25 to FsupY.
                                S.Slices(SliceRank).FsupX += STRns * Math.Cos(SP.Angle * Math.PI / 180)
                                S.Slices(SliceRank).FsupY += STRns * Math.Sin(SP.Angle * Math.PI / 180)
                                Resist = True
                                'aggiungo il termine che sottrae la parte della struttura che lavora in pressione
                                k = PverticalTiebackSupportAtPointOfApplication(MyN, SP, S, k, DS, SliceRank)

                            End If
                        Else
                            Dim tempS As MODsoils.Soil
                            Dim UseM As Boolean
                            Dim ALF As Double
                            ' For a tieback not aligned with a slice, the soil at the point of
                            ' action supplies FR. A zero FR leaves Tot at 0. The angle passed is
                            ' π/2 for rank 0 and 3π/2 for higher ranks; a negative rank leaves Tot
                            ' at 0.
                            If SliceRank = 0 Then
                                UseM = UseSoilMassParameters(XTBLS, YTBLS)

                                tempS = ModMain.SoilAt_XYZ(MyN, XTBLS, YTBLS, DS, MyB, MySoils, tempUserCode, True, UseCustomLineMode, UseSlopeCodeB, UseM)
                                If tempS.FR > 0.0 Then
                                    ALF = SP.Angle * Math.PI / 180
                                    Tot = Moment_ForceShearAtSlice(STRns, ALF, XTBLS, YTBLS, SLP.X, SLP.Y, 0.5 * 3.141592653589793, tempS.FR)
                                End If
                            ElseIf SliceRank > 0 Then
                                UseM = UseSoilMassParameters(XTBLS, YTBLS)
                                tempS = ModMain.SoilAt_XYZ(MyN, XTBLS, YTBLS, DS, MyB, MySoils, tempUserCode, True, UseCustomLineMode, UseSlopeCodeB, UseM)

                                If tempS.FR > 0.0 Then
                                    ALF = SP.Angle * Math.PI / 180
                                    Tot = Moment_ForceShearAtSlice(STRns, ALF, XTBLS, YTBLS, SLP.X, SLP.Y, 1.5 * 3.141592653589793, tempS.FR)
                                End If
                            End If


                        End If
                    End If

                    ' The tieback's moment term is stored as a magnitude before the final block
                    ' adds the signed horizontal part.
                    Tot = Math.Abs(Tot)


                Case 1  ''KORD ANCHOR

                    ' For a cord anchor, a non-negative cosine puts the Lfree point at SP.X -
                    ' Lfree*cos, left of the head. A negative cosine puts it right of the head.
                    If Math.Cos(SP.Angle * Math.PI / 180) < 0.0 Then
                        If SP.X < x0 Then
                            F = 0.0
                            Mresist_Support = 0.0
                            Exit Function

                        ElseIf SP.X > x1 Then
                            F = 0.0
                            Mresist_Support = 0.0
                            Exit Function
                        ElseIf SP.X >= x0 And (SP.X - SP.Lfree * Math.Cos(SP.Angle * Math.PI / 180)) <= x1 Then
                            F = 0.0
                            Mresist_Support = 0.0
                            Exit Function
                        End If
                    Else
                        If SP.X > x1 Then
                            F = 0.0
                            Mresist_Support = 0.0
                            Exit Function
                        ElseIf SP.X <= x1 And (SP.X - SP.Lfree * Math.Cos(SP.Angle * Math.PI / 180)) >= x0 Then
                            F = 0.0
                            Mresist_Support = 0.0
                            Exit Function
                        ElseIf SP.X < x0 Then
                            F = 0.0
                            Mresist_Support = 0.0
                            Exit Function
                        End If
                    End If

                    F = 1.0
                    ' Cord anchors start with k2 = -1, the opposite sign to tiebacks in the final
                    ' block.
                    k2 = -1.0

                    ' A SUP_Type value outside 0 to 2 leaves STRns at 0, so the final term
                    ' vanishes.
                    Select Case SL.SUP_Type
                        Case 0 'ANCHOR UTILIZATION
                            STRns = SP.Fx(MyN) / (SP.S)

                        Case 1 'ULTIMATE ANCHOR STRUCTURAL CAPACITY
                            STRns = SP.PallSTR(MyN) / (SP.S)

                        Case 2 'ULTIMATE ANCHOR GEOTECNICAL CAPACITY
                            STRns = SP.PultSTR(MyN) / (SP.S)
                    End Select


                Case 2  ''GROND ANCHOR
                    ' A ground anchor whose head is outside the sliding surface's x range gives 0.
                    If SP.X < x0 Then
                        F = 0.0
                        Mresist_Support = 0.0
                        Exit Function
                    ElseIf SP.X > x1 Then
                        F = 0.0
                        Mresist_Support = 0.0
                        Exit Function
                    ElseIf Math.Cos(SP.Angle * Math.PI / 180) < 0.0 Then
                        If SP.X >= x0 And (SP.X - SP.Lfree * Math.Cos(SP.Angle * Math.PI / 180)) <= x1 Then
                            F = 0.0
                            Mresist_Support = 0.0
                            Exit Function
                        End If
                        ' k2 depends on the axis direction: +1 when the cosine is negative, -1
                        ' otherwise.
                        k2 = 1.0
                    Else
                        If SP.X >= x1 And (SP.X - SP.Lfree * Math.Cos(SP.Angle * Math.PI / 180)) >= x0 Then
                            F = 0.0
                            Mresist_Support = 0.0
                            Exit Function
                        End If
                        k2 = -1.0
                    End If

                    F = 1.0
                    Select Case SL.SUP_Type
                        Case 0 'CHIODO UTILIZATION %
                            STRns = SP.Fx(MyN) / (SP.S)

                        Case 1 'SICUREZZA X CARICHI STRUTTURALI
                            STRns = SP.PallSTR(MyN) / (SP.S)

                        Case 2 'SICUREZZA X CARICHI GEOTECNICI
                            STRns = SP.PultSTR(MyN) / (SP.S)

                    End Select

                Case 3 ''MICROPALO
                    ' Micropiles use the same direction test on the cosine as the other anchors,
                    ' and end with k2 = -1.
                    If Math.Cos(SP.Angle * Math.PI / 180) < 0.0 Then
                        If SP.X < x0 Then
                            F = 0.0
                            Mresist_Support = 0.0
                            Exit Function
                        ElseIf SP.X >= x0 And (SP.X - SP.Lfree * Math.Cos(SP.Angle * Math.PI / 180)) <= x1 Then
                            F = 0.0
                            Mresist_Support = 0.0
                            Exit Function
                        End If

                    Else
                        If SP.X > x1 Then
                            F = 0.0
                            Mresist_Support = 0.0
                            Exit Function
                        ElseIf SP.X >= x1 And (SP.X - SP.Lfree * Math.Cos(SP.Angle * Math.PI / 180)) >= x0 Then
                            F = 0.0
                            Mresist_Support = 0.0
                            Exit Function
                        End If

                    End If

                    k2 = -1.0
                    F = 1.0
                    Select Case SL.SUP_Type
                        Case 0 'ANCHOR UTILIZATION
                            STRns = SP.Fx(MyN) / (SP.S)

                        Case 1 'CAPACITA' DELL'ANCORAGGIO PER I CARICHI STRUTTURALI
                            STRns = SP.PallSTR(MyN) / (SP.S)

                        Case 2 'SICUREZZA DEL SINGOLO ANCORAGGIO RISPETTO AI CARICHI GEOTECNICI
                            STRns = SP.PultSTR(MyN) / (SP.S)
                    End Select

                ' Type 4 and piles (type 5) count whenever the head lies within [x0, x1]. They
                ' always use the working force Fx regardless of SUP_Type, with k2 = 1.
                Case 4

                    If SP.X < x0 Then
                        F = 0.0
                        Mresist_Support = 0.0
                        Exit Function
                    ElseIf SP.X > x1 Then
                        F = 0.0
                        Mresist_Support = 0.0
                        Exit Function
                    Else
                        F = 1.0
                        k2 = 1.0
                        STRns = F * SP.Fx(MyN) / SP.S
                    End If

                Case 5 ''PALIFICATA
                    If SP.X < x0 Then
                        F = 0.0
                        Mresist_Support = 0.0
                        Exit Function
                    ElseIf SP.X > x1 Then
                        F = 0.0
                        Mresist_Support = 0.0
                        Exit Function
                    Else
                        k2 = 1.0
                        F = 1.0
                        STRns = F * SP.Fx(MyN) / SP.S
                    End If

            End Select

            ' Skipped when the tieback forces were written into the slice, so that support adds no
            ' moment here.
            If Resist = False Then
                ' The horizontal part counts only when the support elevation lies within R of the
                ' centre's elevation. Otherwise only Tot is returned.
                Dim distY As Double = Math.Abs(SLP.Y - SP.Z)
                If distY <= R Then
                    k2 = (-DR_Side) * k2
                    ' Example: SLP.Y 20, SP.Z 12, DR_Side 1, k2 -1 becomes 1; with STRns 100/2 =
                    ' 50 at angle 0, the term is 8*1*50*1 = 400.
                    temp1 = (SLP.Y - SP.Z) * k2 * STRns * Math.Cos(SP.Angle * Math.PI / 180)
                    Mresist_Support = temp1
                End If
                Mresist_Support = Mresist_Support + Tot
            End If

        End Function

#End Region

#End Region

    End Class

End Module
