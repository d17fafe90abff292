Partial Module MOD_SlopeStabl
    Partial Public Class SlidingSurface
        Public Slices() As SlopeSlice               '------Array of slices (from leftXtoRightX)
        Public FSrot As Double                      '------ Factor of safety with respect to rotation
        Public FSrotExists As Boolean
        Public DR_Side As Integer                   '----1 for right, -1 for left, 0 for Line
        Public R As Double                          'Radius of sliding surface
        ''' <summary>
        ''' Set only by the wedge search, for each base before its analysis.
        ''' </summary>
        Public BLK1 As Dpoint               'Left end of the wedge base (for a block search)
        Public BLK2 As Dpoint               'Right end of the wedge base (for a block search)
        Public TypeDescribe As String               'Description of the case that generated the slope stability results

        ''' <summary>
        ''' Runs a circular slip search for stage MyN: every grid centre, every radius from R1
        ''' to R2, and every active and passive angle in the sweep ranges. Each analysed
        ''' surface's FS is kept per centre in SLP. The overall lowest is copied into SF, and
        ''' the nail and reinforcement forces of that surface are copied into DS.
        ''' </summary>
        Public Sub AnalyzeSlopeStabilityCircularIteration(ByRef MyN As Integer, ByRef DS As DesignSection, ByRef tempUserCode As General_SoilCode, ByRef DR_Side As Integer, ByRef MyB As Boring, ByRef MySoils() As Soil, ByRef SL As SlopeSearch, ByRef Windex As Integer, ByRef SLP(,) As SlopePoint, ByRef SF As SlidingSurface, ByRef TXT_Up As TextBox, ByRef UserSoilCase1 As Integer, ByRef UseCustomLineMode As Boolean, ByRef Xground() As Double, ByRef Zground() As Double, ByRef UseSlopeCodeB As Boolean, ByRef y3Dmin As Double, ByRef y3Dmax As Double)
            Dim ii As Integer, jj As Integer, hh As Integer, TempFS As Double, R1 As Double, R2 As Double, rmin As Double = 1000000, ShortBeam As Boolean
            Dim TempSF As New SurfaceLine, TempFS2 As Double, TempSign As Double
            Dim block1Exists As Boolean, block2Exists As Boolean                        '----the case of slope analysis does exists, that is, FS can be calculated
            Dim minTempFS As Double = 1000000
            Dim ST1 As Double, ST2 As Double, AvShear1 As Double, AvShear2 As Double, TSOIL1 As SoilStress, TSOIL2 As SoilStress, A1 As Double, A2 As Double, creturn1 As Double
            Dim DRact As Boolean
            Dim Xc As Double, Yc As Double, DX As Double, DZ As Double, DY As Double, distXtotopleftedge As Double, distYtotopleftedge As Double, anglefromxaxis As Double, AngleToRightEdge As Double, AngleToLeftEdge As Double, SurfaceTopWidth As Double
            Dim Xc2 As Double, Yc2 As Double, R2A As Double, rTemp As Double, DrL As Double, distTemp As Double, D1 As Double, D2 As Double
            Dim Rr1 As Double, Rr2 As Double, R1unf As Double, R2unf As Double                      'tests on radii of sliding surface
            Dim maxX As Integer, maxY As Integer, maxR As Integer
            Dim deltaX As Double, deltaY As Double
            Dim grx1 As Double, gry1 As Double, grx2 As Double, gry2 As Double                                                              '----corners of the search zone
            Dim AngleLine As Double, LineLength As Double
            Dim MessageString As String

            '========== LOOP for All Coordinates ==========
            Dim A_t As Double, a_tu As Double
            A_t = SL.A_act
            a_tu = SL.A_pas
            ' Stored on Me so that every surface analysed in this search carries the side
            ' passed in.
            Me.DR_Side = DR_Side        '----must be TRUE DR_Side
            Dim SliceArea As Double
            ' Loops run 0 To nX, so nX+1 centres are placed, including both edges of the
            ' search zone.
            maxX = SL.nX       '----Actually is the max index in 0-based arrays
            maxY = SL.nY
            maxR = SL.nR

            If SL.UseExactCoordinates = False Then
                'start new search
                grx1 = DS.MyWall(Windex).X + SL.xL                                                                                               '----lower left coordinate
                grx2 = DS.MyWall(Windex).X + SL.xR
                gry1 = DS.MyWall(Windex).Top + SL.yT
                gry2 = DS.MyWall(Windex).Top + SL.yB
                AngleLine = FindAnglefromX(grx2, gry2, grx1, gry1)                                                                              '-----The angle from the horizontal for a line inclined from left to right, positive if the lower end of the line is on the Right
                AngleLine = AngleLine - (270 * Math.PI / 180) + SL.Rotation * Math.PI / 180                                                                        '----Add 270 because the routine returns an angle that is counter clockwise from the horizontal
                LineLength = Math.Sqrt((grx2 - grx1) ^ 2 + (gry2 - gry1) ^ 2)
                DX = LineLength * Math.Sin(AngleLine)
                DY = -LineLength * Math.Cos(AngleLine)
                ' The side lengths are divided into nX and nY steps. A zero count gives an
                ' infinite or NaN increment.
                DX = DX / SL.nX                                                                                                               '----Increment along the first side of the search zone
                DY = DY / SL.nY                                                                                                               '----Increment along the second side of the search zone
            Else                                                                                                                    '----Exact coordinates of the search zone are supplied
                grx1 = SL.Xc
                grx2 = grx1 + SL.DXX
                gry1 = SL.Yc
                gry2 = gry1 + SL.DZZ
                ' For example, DXX=6 and nX=3 give DX=2, so centres lie at grx1, +2, +4 and
                ' +6. nX or nY of 0 gives an infinite or NaN increment.
                DX = (grx2 - grx1) / SL.nX
                DY = (gry2 - gry1) / SL.nY
            End If
            Dim BLP1 As Dpoint     '----Left point for a block search
            BLP1.X = SL.BL_PT1.X
            BLP1.Y = SL.BL_PT1.Y
            Dim BLP2 As Dpoint     '----Right point for a block search
            BLP2.X = SL.BL_PT2.X
            BLP2.Y = SL.BL_PT2.Y
            ' ReDim drops the previous contents. The array is sized from nX and nY before the
            ' single-centre reduction, but only the reduced range is filled and scanned.
            ReDim SLP(maxX, maxY)           '----Reset the array of slope points (it is a public object)

            Dim MySlopePoint As SlopePoint
            Dim TempSL As SlidingSurface
            Dim AngleRotation As Double = SL.Rotation * Math.PI / 180

            Dim A_t_L_start As Double = A_t
            Dim A_t_L_fin As Double
            Dim A_t_U_start As Double
            Dim A_t_U_fin As Double
            Dim StepSameCenter As Integer                           '----Counter of the active angle values for a same center
            Dim I_A_t_Local As Integer                              '----Counter of the passive angle values for a same center
            Dim NumberofintervalsA As Integer = 0
            Dim NumberofintervalsP As Integer = 0

            MessageString = "Circle"
            If SL.IncludeAct Then MessageString = MessageString & "+ACT"
            If SL.Sweep_ActUse = True Then
                NumberofintervalsA = SL.Sweep_ActN
                A_t_L_start = A_t - SL.Sweep_Act
                A_t_L_fin = A_t + SL.Sweep_Act
            End If
            ' Without a passive sweep, start and end are both the passive angle from SL.
            A_t_U_start = a_tu
            A_t_U_fin = a_tu
            If SL.Sweep_PasUse = True Then
                NumberofintervalsP = SL.Sweep_PasN
                A_t_U_start = a_tu - SL.Sweep_Pas
                A_t_U_fin = a_tu + SL.Sweep_Pas
            End If
            If SL.IncludePas Then MessageString = MessageString & "+PAS"
            TypeDescribe = MessageString
            ' Cleared before the search and set only when at least one surface yields an FS.
            ' The final scan and SLPcrit depend on it.
            DS.Stages(MyN).SlopeStabIsCalculated = False              '----Most general ending point logic statement
            '----Do all FS without destroying the array 
            rmin = 1000000
            ' A single centre collapses the grid to SLP(0,0), which is (grx1, gry1) since
            ' ii=jj=0.
            If SL.UseSingleCenter Then
                maxX = 0
                maxY = 0
            End If
            If SL.UseSingleRadius Then maxR = 0
            If DS.Stages(MyN).OptionStoreIntermediateSlopes Then
                ' One slot per innermost iteration, so the count has to match the loops
                ' exactly. For example, maxX=2, maxY=1, maxR=3 with no sweeps gives 3*2*4*1*1
                ' = 24 surfaces, so hh=23. This must come after the single-centre and
                ' single-radius reductions above.
                hh = (maxX + 1) * (maxY + 1) * (maxR + 1) * (NumberofintervalsA + 1) * (NumberofintervalsP + 1) - 1
                ReDim DS.Stages(MyN).SlopeSurfaceIntermediate(hh)
            End If
            ' Starts at -1 so the first increment gives index 0.
            Dim Hhi As Integer = -1

            For ii = 0 To maxX
                '-----------------------------------------------------------------Count Loop on ii for X points
                For jj = 0 To maxY     'for increasing the vertical
                    '-----Center of circle (XC2,YC2)
                    Xc2 = grx1 + DX * ii * Math.Cos(AngleRotation) + DY * jj * Math.Sin(AngleRotation)
                    ' The grid offsets (DX*ii, DY*jj) are rotated by AngleRotation. With
                    ' Rotation=0 the centre is simply (grx1 + DX*ii, gry1 + DY*jj).
                    Yc2 = gry1 + jj * DY * Math.Cos(AngleRotation) - DX * ii * Math.Sin(AngleRotation)

                    If SL.UseRadiiPoints = True Then
                        '----Take values supplied for radius
                        R1 = Math.Sqrt((SL.RPstart.X - Xc2) ^ 2 + (SL.RPstart.Y - Yc2) ^ 2)
                        R2 = Math.Sqrt((SL.RPfinish.X - Xc2) ^ 2 + (SL.RPfinish.Y - Yc2) ^ 2)
                        ' For example, R1=5, R2=11, nR=3 gives radii 5, 7, 9, 11. R2 smaller
                        ' than R1 gives a negative step, and the radii then decrease.
                        DrL = (R2 - R1) / SL.nR
                    ElseIf SL.UseSingleRadius = False And SL.UseExactRadius = False Then
                        Select Case SL.R_StartType
                            Case 0          '----from wall bottom
                                ' The distance from the centre to a point on the wall line,
                                ' Rs_FromBot below the wall tip.
                                R1 = Math.Sqrt((Xc2 - DS.MyWall(Windex).X) ^ 2 + (Yc2 - (DS.MyWall(Windex).Top - DS.MyWall(Windex).L - SL.Rs_FromBot)) ^ 2)
                            Case 1          '----from Excavation 
                                ' The distance from the centre to a point on the wall line,
                                ' Rs_FromSub below the excavation level of this stage.
                                R1 = Math.Sqrt((Xc2 - DS.MyWall(Windex).X) ^ 2 + (Yc2 - (DS.MyWall(Windex).EL(DS.MyWall(Windex).iExc(MyN)) - SL.Rs_FromSub)) ^ 2)
                        End Select
                        Select Case SL.R_FinType
                            Case 0          '----to the model bottom
                                R2 = Math.Sqrt((Xc2 - DS.MyWall(Windex).X) ^ 2 + (Yc2 - DS.ProjectInfo.Bottom) ^ 2)
                            Case 1          '----Straight 
                                ' The final radius is the start radius plus a fixed length.
                                R2 = R1 + SL.Rf_StrP
                            Case 2
                                R2 = Math.Sqrt((Xc2 - DS.MyWall(Windex).X) ^ 2 + (Yc2 - SL.Rf_EL) ^ 2)
                        End Select
                        DrL = (R2 - R1) / SL.nR
                    ElseIf SL.UseExactRadius = True Then
                        'take values supplied for R
                        R1 = SL.R_Start
                        R2 = SL.R_Fin
                        DrL = (R2 - R1) / SL.nR
                    Else    '----SL.UseSingleRadius = True
                        'take values supplied for R 
                        R1 = SL.rSingle
                        ' A zero step keeps rTemp at rSingle. maxR was already set to 0 above.
                        DrL = 0
                    End If
                    SLP(ii, jj).X = Xc2
                    SLP(ii, jj).Y = Yc2
                    SLP(ii, jj).FSrotExists = False             '-----Start with no FSrot
                    ' Reset for each centre, so SLP(ii,jj).FSrot holds the lowest FS among
                    ' that centre's radii and angles only.
                    minTempFS = 1000000
                    For hh = 0 To maxR
                        rTemp = R1 + DrL * hh
                        For StepSameCenter = 0 To NumberofintervalsA
                            'Go to the new value of angle for this point
                            If SL.Sweep_ActUse = True And NumberofintervalsA > 0 Then
                                ' For example, A_act=45, Sweep_Act=5, Sweep_ActN=4 gives 40,
                                ' 42.5, 45, 47.5, 50. When the count is 0, the guard avoids a
                                ' divide by zero and A_t stays at the value it already has.
                                A_t = (A_t_L_start + 2 * SL.Sweep_Act * StepSameCenter / (NumberofintervalsA))
                            End If

                            For I_A_t_Local = 0 To NumberofintervalsP
                                'Go to the new value of angle for this point
                                If SL.Sweep_PasUse = True And NumberofintervalsP > 0 Then
                                    ' Same stepping for the passive angle. For example,
                                    ' A_pas=30, Sweep_Pas=6, Sweep_PasN=2 gives 24, 30, 36.
                                    a_tu = (A_t_U_start + 2 * SL.Sweep_Pas * I_A_t_Local / (NumberofintervalsP))
                                End If
                                ' Hhi advances before the analysis, so a surface that fails
                                ' still takes its slot. The storage array therefore stays
                                ' aligned with the iteration count.
                                If DS.Stages(MyN).OptionStoreIntermediateSlopes Then
                                    Hhi = Hhi + 1
                                    DS.Stages(MyN).SlopeSurfaceIntermediate(Hhi) = New SurfaceLine
                                    DS.Stages(MyN).SlopeSurfaceIntermediate(Hhi).ResetPropertyNamesIndexST(0)
                                    DS.Stages(MyN).SlopeSurfaceIntermediate(Hhi).Property1(0) = -1
                                    DS.Stages(MyN).SlopeSurfaceIntermediate(Hhi).Property2(0) = Xc2
                                    DS.Stages(MyN).SlopeSurfaceIntermediate(Hhi).Property3(0) = Yc2
                                    DS.Stages(MyN).SlopeSurfaceIntermediate(Hhi).MyName = "Slope search surface, Xc = " & Math.Round(Xc2, 3) & ", Zc= " & Math.Round(Yc2, 3) & ", R= " & Math.Round(rTemp, 3)
                                End If
                                '---------------------------
                                '----Must Try statement to test if the surface of sliding slices is positive, and to calculate a possible FS
                                '---------------------------
                                Try
                                    '-------------------------------------------------------------------------------------------------------------
                                    '----FSrot is calculated here only . Failed case does not have a SlopeStabIsCalculated=.true. value
                                    '-------------------------------------------------------------------------------------------------------------
                                    block1Exists = FSrotExists
                                    MySlopePoint = SLP(ii, jj)
                                    ' Reset for each surface, because the same flag is passed
                                    ' to both the analysis and the mobilization call.
                                    ShortBeam = False
                                    '----Then calculate the FSrot value

                                    AnalyzeSlopeStabilityCase(MyN, DS, tempUserCode, DR_Side, MyB, MySoils, SL, MySlopePoint, rTemp, Windex, UserSoilCase1, Xground, Zground, UseCustomLineMode, BLP1, BLP2, A_t, a_tu, TempSF, UseSlopeCodeB, y3Dmin, y3Dmax, 1, ShortBeam)

                                    'Remember the surface for which the minimum FS has been found
                                    '----FSrotExists changed after calling AnalyzeSlopeStabilityCase
                                    If FSrotExists = True Then
                                        ' FSrot is set on Me by the analysis just above. It is
                                        ' read before any later call can change it.
                                        TempFS = FSrot

                                        '----Calculate FSoverall for sliding surface with the TempFS value
                                        DS.Stages(MyN).SlopeStabIsCalculated = True

                                        ' Stores this surface's slices with its FS in the slot
                                        ' reserved for this iteration.
                                        If DS.Stages(MyN).OptionStoreIntermediateSlopes Then PassSlicesToTemporarySurface(Me, DS.Stages(MyN).SlopeSurfaceIntermediate(Hhi), TempFS)
                                        ' Mobilization runs for every surface that has an FS,
                                        ' not only the critical one. That way the forces held
                                        ' on Me always belong to the current surface when they
                                        ' are copied into DS below.
                                        CallSoilNailMobilization(MyN, DS, tempUserCode, DR_Side, MyB, MySoils, SL, MySlopePoint, rTemp, Windex, UserSoilCase1, Xground, Zground, UseCustomLineMode, BLP1, BLP2, A_t, a_tu, TempSF, UseSlopeCodeB, y3Dmin, y3Dmax, ShortBeam)

                                        ' A new per-centre minimum updates SLP and the
                                        ' progress message.
                                        If TempFS < minTempFS Then
                                            MessageString = "Stage " & MyN & ": Slope Stability => "
                                            MessageString = MessageString & "x= " & Math.Round(SLP(ii, jj).X, 2) & " , y= " & Math.Round(SLP(ii, jj).Y, 2) & " , r= " & Math.Round(rTemp, 2)
                                            MessageString = MessageString & ", FSrotation= " & Math.Round(TempFS, 3) & vbCrLf
                                            Calc_Message = MessageString
                                            ''----Is this result better than the best up to now ?
                                            SLP(ii, jj).FSrot = TempFS
                                            minTempFS = TempFS
                                            SLP(ii, jj).FSrotExists = True
                                            Try
                                                ' The newest lowest result is placed at the top.
                                                ' Display failures are swallowed so the search goes
                                                ' on, and Refresh forces a repaint during the long
                                                ' loop.
                                                TXT_Up.Text = MessageString & TXT_Up.Text
                                                TXT_Up.Refresh()
                                            Catch ex As Exception
                                            End Try
                                        End If


                                        ' rmin is never reset inside the loops, so SF ends
                                        ' with the lowest FS over all centres, radii and
                                        ' angles. minTempFS tracks the per-centre minimum
                                        ' only.
                                        If TempFS < rmin Then                                                                       '----Find minimize FSrot
                                            rmin = TempFS
                                            '----Copy the temporary slope to the final surface
                                            Copy(Me, SF)
                                            ' The copy order matters. SF, its slices and the
                                            ' forces in DS all come from Me at the same moment,
                                            ' while Me still holds this surface.
                                            CopySlices(Me, SF)

                                            CopySoilNailForceToSoilNails(MyN, Me, DS)
                                            CopySoilReinfForceToSoilReinfs(MyN, Me, DS)
                                            ' Set after the copy so that SF carries the side
                                            ' passed in, whatever the copy wrote.
                                            SF.DR_Side = DR_Side
                                        End If
                                    End If
                                Catch e111 As Exception
                                End Try
                            Next            '----End loop for the passive angle values
                        Next            '----End loop for the active angle values
                    Next
                Next            '----End loop for increasing IZ
            Next                '----End loop for increasing IX values
            ' A sentinel above any FS the search produces, so the first existing point is
            ' always taken.
            TempFS = 10000000000
            If DS.Stages(MyN).SlopeStabIsCalculated = True Then               '----Scroll the grid to find the minimum
                For ii = 0 To maxX
                    For jj = 0 To maxY
                        ' With the single-line If and its colon, both the assignment and the
                        ' TempFS update run only when the inner condition holds. The strict <
                        ' keeps the first centre found on a tie.
                        If SLP(ii, jj).FSrotExists = True Then If SLP(ii, jj).FSrot < TempFS Then DS.Stages(MyN).SLPcrit = SLP(ii, jj) : TempFS = SLP(ii, jj).FSrot       '----Array for point ii,jj
                    Next
                Next                    '----Loop for IZ increasing vertical coordinate
            End If
            '=================================================
        End Sub

        ''' <summary>
        ''' Runs a wedge search for stage MyN. Every pair of division points on the base line
        ''' BLP1-BLP2 forms a wedge base, and each base is analysed for every active and passive
        ''' sweep angle. The single slope point SLP(0,0) holds the best FS, and SF holds the
        ''' critical wedge.
        ''' </summary>
        Public Sub AnalyzeSlopeStabilityWedgeIteration(ByRef MyN As Integer, ByRef DS As DesignSection, ByRef tempUserCode As General_SoilCode, ByRef DR_Side As Integer, ByRef MyB As Boring, ByRef MySoils() As Soil, ByRef SL As SlopeSearch, ByRef Windex As Integer, ByRef SLP(,) As SlopePoint, ByRef SF As SlidingSurface, ByRef TXT_Up As TextBox, ByRef UserSoilCase1 As Integer, ByRef UseCustomLineMode As Boolean, ByRef Xground() As Double, ByRef Zground() As Double, ByRef UseSlopeCodeB As Boolean, ByRef y3Dmin As Double, ByRef y3Dmax As Double)
            Dim I1 As Integer, I2 As Integer, hh As Integer, TempFS As Double, R1 As Double, R2 As Double, rmin As Double = 1000000, ii As Integer, jj As Integer, ShortBeam As Boolean
            Dim TempSF As New SurfaceLine, TempFS2 As Double, TempSign As Double
            Dim block1Exists As Boolean, block2Exists As Boolean                         '----the case of slope analysis does exists, that is, FS can be calculated
            Dim minTempFS As Double = 1000000
            Dim ST1 As Double, ST2 As Double, AvShear1 As Double, AvShear2 As Double, TSOIL1 As SoilStress, TSOIL2 As SoilStress, A1 As Double, A2 As Double, creturn1 As Double, MySlopePoint As SlopePoint
            Dim TstX1 As Double, TstX2 As Double
            Dim Xc As Double, Yc As Double, DX As Double, DZ As Double, DY As Double, distXtotopleftedge As Double, distYtotopleftedge As Double, anglefromxaxis As Double, AngleToRightEdge As Double, AngleToLeftEdge As Double, SurfaceTopWidth As Double
            Dim Xc2 As Double, Yc2 As Double, R2A As Double, rTemp As Double, DrL As Double, distTemp As Double, D1 As Double, D2 As Double
            Dim Rr1 As Double, Rr2 As Double, R1unf As Double, R2unf As Double                      'tests on radii of sliding surface
            Dim maxX As Integer, maxY As Integer, maxR As Integer
            Dim TempBlock As SlidingSurface, TempSlopeBlockPoint(,) As SlopePoint
            Dim TempSlope As SlidingSurface, TempSlopePoint(,) As SlopePoint
            Dim deltaX As Double, deltaY As Double
            Dim DRact As Boolean
            Dim grx1 As Double, gry1 As Double, grx2 As Double, gry2 As Double                                                      '----corners of the search zone
            Dim AngleLine As Double, LineLength As Double, depthintersoil As Double         '----angle of line with the horizontal direction, length of the line
            Dim LineSoil1 As Double, LineSoil2 As Double
            Dim MessageString As String
            Dim A_t As Double, a_tu As Double
            Dim anglerotcosinemod As Double

            A_t = SL.A_act
            a_tu = SL.A_pas
            ' A wedge search keeps a single slope point. The grid sizes are forced to 0 again
            ' below, after the zone set-up.
            maxX = 0        '----This initial part is for lines only !
            maxY = 0
            Me.DR_Side = DR_Side
            maxR = SL.nR
            '----------------------------------------------------
            If SL.UseExactCoordinates = False Then
                Dim Xtp As Double, Ytp As Double, ForceLeftSlope As Double, ForceFact As Double, DefaultTableSpacing As Double
                'start new search
                grx1 = DS.MyWall(Windex).X + SL.xL                                                                                               '----lower left coordinate
                grx2 = DS.MyWall(Windex).X + SL.xR
                gry1 = DS.MyWall(Windex).Top + SL.yT
                gry2 = DS.MyWall(Windex).Top + SL.yB
                AngleLine = FindAnglefromX(grx2, gry2, grx1, gry1)                                                                              '-----The angle from the horizontal for a line inclined from left to right, positive if the lower end of the line is on the Right
                AngleLine = AngleLine - (270 * Math.PI / 180) + SL.Rotation * Math.PI / 180                                                                        '----Add 270 because the routine returns an angle that is counter clockwise from the horizontal
                LineLength = Math.Sqrt((grx2 - grx1) ^ 2 + (gry2 - gry1) ^ 2)
                DX = LineLength * Math.Sin(AngleLine)
                DY = -LineLength * Math.Cos(AngleLine)
                DX = DX / SL.nX                                                                                                               '----Increment along the first side of the search zone
                DY = DY / SL.nY                                                                                                               '----Increment along the second side of the search zone
            Else
                Dim isIn As String
                grx1 = SL.Xc
                grx2 = grx1 + SL.DXX
                gry1 = SL.Yc
                gry2 = gry1 + SL.DZZ
                DX = (grx2 - grx1) / SL.nX
                DY = (gry2 - gry1) / SL.nY
            End If
            maxX = 0
            maxY = 0
            '-------------------------------------------------------------------------------
            Dim BLP1 As Dpoint     '----Left point for a block search
            BLP1.X = SL.BL_PT1.X
            BLP1.Y = SL.BL_PT1.Y
            Dim BLP2 As Dpoint     '----Right point for a block search
            BLP2.X = SL.BL_PT2.X
            BLP2.Y = SL.BL_PT2.Y
            ' The points are swapped so that BLP1 is the left one. The division points then
            ' run left to right, and WedgeLeft is always to the left of WedgeRight.
            If SL.BL_PT2.X < SL.BL_PT1.X Then
                BLP2.X = SL.BL_PT1.X
                BLP2.Y = SL.BL_PT1.Y
                BLP1.X = SL.BL_PT2.X
                BLP1.Y = SL.BL_PT2.Y
            End If
            '========================================
            '----Reset or change the array of slope points
            '-----------
            ReDim SLP(maxX, maxY)           '----Reset the array of slope points (it is a public object)
            Dim AngleRotation As Double = SL.Rotation * Math.PI / 180
            DS.Stages(MyN).SlopeStabIsCalculated = False              '----Most general ending point logic statement
            '-----Do all FS without destroying the array 
            rmin = 1000000
            ' The number of divisions of the base line. A value of 0 or less becomes 0, the
            ' TXi loop then does not run, and SlopeStabIsCalculated stays False.
            maxR = SL.BL_Ndiv
            maxR = Math.Max(maxR, 0)
            '========================================================
            ' Block search
            '========================================================
            Dim WedgeLeft As Dpoint, WedgeRight As Dpoint                        '----end points of the wedge base
            Dim A_t_L_start As Double = A_t
            Dim A_t_L_fin As Double
            Dim A_t_U_start As Double
            Dim A_t_U_fin As Double
            Dim StepSameCenter As Integer                           '----Counter of the active angle values
            Dim I_A_t_Local As Integer                              '----Counter of the passive angle values
            Dim NumberofintervalsA As Integer = 0
            Dim NumberofintervalsP As Integer = 0

            MessageString = "Block"
            If SL.Sweep_ActUse = True Then
                NumberofintervalsA = SL.Sweep_ActN
                A_t_L_start = A_t - SL.Sweep_Act
                A_t_L_fin = A_t + SL.Sweep_Act
                MessageString = MessageString + "+ACTsweep"
            End If
            A_t_U_start = a_tu
            A_t_U_fin = a_tu
            If SL.Sweep_PasUse = True Then
                NumberofintervalsP = SL.Sweep_PasN
                A_t_U_start = a_tu - SL.Sweep_Pas
                A_t_U_fin = a_tu + SL.Sweep_Pas
                MessageString = MessageString + "+PASsweep"
            End If
            TypeDescribe = MessageString
            '-------------------------------------------------------------
            SLP(ii, jj).X = grx1
            SLP(ii, jj).Y = gry1
            SLP(ii, jj).FSrotExists = False                 '----Set to true when the calculations are completed
            Dim Hhi As Integer = -1
            Dim tHHI As Integer
            Dim TXi As Integer
            Dim TYi As Integer

            If DS.Stages(MyN).OptionStoreIntermediateSlopes Then
                '-----Evaluate first how many calculations are needed
                tHHI = -1
                ' Counts the same pairs the search loops visit, which is maxR*(maxR+1)/2. For
                ' example, BL_Ndiv=4 gives 10 bases.
                For TXi = 0 To maxR - 1
                    For TYi = TXi + 1 To maxR
                        tHHI = tHHI + 1
                    Next
                Next
                ' For example, 10 bases with Sweep_ActN=2 and Sweep_PasN=0 gives 10*3*1 = 30
                ' slots, so tHHI=29.
                tHHI = (tHHI + 1) * (NumberofintervalsA + 1) * (NumberofintervalsP + 1) - 1
                ReDim DS.Stages(MyN).SlopeSurfaceIntermediate(tHHI)
            End If

            minTempFS = 1000000
            Dim DXB2 As Double = (BLP2.X - BLP1.X)
            Dim DZB2 As Double = (BLP2.Y - BLP1.Y)

            For TXi = 0 To maxR - 1
                ' maxR is at least 1 inside this loop. For example, BLP1=(0,-10),
                ' BLP2=(8,-14), maxR=4 gives TXi=1 at (2,-11).
                WedgeLeft.X = BLP1.X + DXB2 * TXi / maxR
                WedgeLeft.Y = BLP1.Y + DZB2 * TXi / maxR

                ' Starting at TXi+1 gives every base a positive length and visits each pair of
                ' points once.
                For TYi = TXi + 1 To maxR

                    WedgeRight.X = BLP1.X + DXB2 * TYi / maxR
                    WedgeRight.Y = BLP1.Y + DZB2 * TYi / maxR
                    '----Variables before calling this procedure are set to appropriate values for the base surface
                    For StepSameCenter = 0 To NumberofintervalsA
                        If SL.Sweep_ActUse = True And NumberofintervalsA > 0 Then A_t = (A_t_L_start + 2 * SL.Sweep_Act * StepSameCenter / (NumberofintervalsA))
                        For I_A_t_Local = 0 To NumberofintervalsP
                            'Go to the new value of angle for this point
                            If SL.Sweep_PasUse = True And NumberofintervalsP > 0 Then a_tu = (A_t_U_start + 2 * SL.Sweep_Pas * I_A_t_Local / (NumberofintervalsP))

                            '---------------------------
                            '----Must Try statement to test if the surface of sliding slices is positive, and to calculate a possible FS
                            '---------------------------
                            Try
                                '-------------------------------------------------------------------------------------------------------------
                                '----FSrot is calculated here only . Failed case does not have a SlopeStabIsCalculated=.true. value
                                '-------------------------------------------------------------------------------------------------------------
                                block1Exists = FSrotExists
                                MySlopePoint = SLP(ii, jj)
                                If DS.Stages(MyN).OptionStoreIntermediateSlopes Then
                                    Hhi = Hhi + 1
                                    DS.Stages(MyN).SlopeSurfaceIntermediate(Hhi) = New SurfaceLine
                                    DS.Stages(MyN).SlopeSurfaceIntermediate(Hhi).ResetPropertyNamesIndexST(0)
                                    DS.Stages(MyN).SlopeSurfaceIntermediate(Hhi).Property1(0) = -1
                                    DS.Stages(MyN).SlopeSurfaceIntermediate(Hhi).Property2(0) = Xc2
                                    DS.Stages(MyN).SlopeSurfaceIntermediate(Hhi).Property3(0) = Yc2
                                    DS.Stages(MyN).SlopeSurfaceIntermediate(Hhi).MyName = "Slope search surface, Wedge xWL= " & Math.Round(WedgeLeft.X, 3) & ", zWL= " & Math.Round(WedgeLeft.Y, 3) & ", xWR= " & Math.Round(WedgeRight.X, 3) & ", zWR= " & Math.Round(WedgeRight.Y, 3)
                                End If
                                ' Stored on Me before the analysis so the result carries the
                                ' base that produced it. They reach SF through Copy when this
                                ' wedge is the critical one.
                                BLK1 = WedgeLeft
                                BLK2 = WedgeRight
                                '----Then calculate the FSrot value
                                ShortBeam = False
                                AnalyzeSlopeStabilityCase(MyN, DS, tempUserCode, DR_Side, MyB, MySoils, SL, MySlopePoint, rTemp, Windex, UserSoilCase1, Xground, Zground, UseCustomLineMode, WedgeLeft, WedgeRight, A_t, a_tu, TempSF, UseSlopeCodeB, y3Dmin, y3Dmax, 1, ShortBeam)

                                'Remember the surface for which the minimum FS has been found
                                '----FSrotExists changed after calling AnalyzeSlopeStabilityCase
                                If FSrotExists = True Then
                                    TempFS = FSrot
                                    '----Calculate FSoverall for sliding surface with the TempFS value
                                    DS.Stages(MyN).SlopeStabIsCalculated = True             '----False value can appear for one of the following points 

                                    If DS.Stages(MyN).OptionStoreIntermediateSlopes Then PassSlicesToTemporarySurface(Me, DS.Stages(MyN).SlopeSurfaceIntermediate(Hhi), TempFS)
                                    CallSoilNailMobilization(MyN, DS, tempUserCode, DR_Side, MyB, MySoils, SL, MySlopePoint, rTemp, Windex, UserSoilCase1, Xground, Zground, UseCustomLineMode, WedgeLeft, WedgeRight, A_t, a_tu, TempSF, UseSlopeCodeB, y3Dmin, y3Dmax, ShortBeam)

                                    If TempFS < minTempFS Then
                                        MessageString = "Stage " & MyN & ": Slope Stability => "
                                        ' hh is reused as the index of the last slice.
                                        ' Slices(0) and Slices(hh) give the left and right
                                        ' ends of the analysed wedge.
                                        hh = Slices.GetUpperBound(0)
                                        MessageString = "Wedge XL= " & Math.Round(Slices(0).Xs1, 3) & ", ZL= " & Math.Round(Slices(0).ZT1, 3) & " and XR= " & Math.Round(Slices(hh).Xs2, 3) & ", ZR= " & Math.Round(Slices(hh).ZT2, 3)
                                        MessageString = MessageString & ", FS= " & Math.Round(TempFS, 3) & vbCrLf
                                        Calc_Message = MessageString

                                        SLP(ii, jj).FSrot = TempFS
                                        minTempFS = TempFS
                                        SLP(ii, jj).FSrotExists = True
                                        Try
                                            ' Here the message is added at the end of the text.
                                            ' Invalidate only schedules a repaint, and display
                                            ' failures are swallowed.
                                            TXT_Up.Text = TXT_Up.Text & MessageString
                                            TXT_Up.Invalidate()
                                        Catch ex As Exception
                                        End Try
                                    End If
                                    '----------------------------------------------------------

                                    '----Copy the temporary slope to the final surface
                                    '==========================
                                    If TempFS < rmin Then                                                                       '----Find minimize FSrot
                                        ' rmin is not reset between bases, so SF ends with the
                                        ' lowest FS over all wedges and angles.
                                        rmin = TempFS

                                        Copy(Me, SF)
                                        CopySlices(Me, SF)
                                        CopySoilNailForceToSoilNails(MyN, Me, DS)
                                        CopySoilReinfForceToSoilReinfs(MyN, Me, DS)
                                        SF.DR_Side = DR_Side
                                    End If
                                End If
                            Catch e111 As Exception
                            End Try
                        Next            '----End loop for the passive angle values
                    Next            '----End loop for the active angle values
                Next
            Next
            '-----------------------------------------------------------
            '----Find the minimum in the entire XZ grid, do not overwrite values already calculated
            '-----------------------------------------------------------
            TempFS = 10000000000
            ' With maxX=maxY=0 this scan reads only SLP(0,0).
            If DS.Stages(MyN).SlopeStabIsCalculated = True Then               '----Scroll the grid to find the minimum
                For ii = 0 To maxX
                    For jj = 0 To maxY
                        If SLP(ii, jj).FSrotExists = True Then If SLP(ii, jj).FSrot < TempFS Then DS.Stages(MyN).SLPcrit = SLP(ii, jj) : TempFS = SLP(ii, jj).FSrot       '----Array for point ii,jj
                    Next
                Next                    '----Loop for IZ increasing vertical coordinate
            End If
            '=================================================
        End Sub
    End Class
End Module
