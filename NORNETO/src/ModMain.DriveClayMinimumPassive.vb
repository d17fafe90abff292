#Region "Imports"
Imports System.Math
Imports DEEPEX.USNGs.CONVERT
Imports System.Drawing.Color
Imports System.Runtime.InteropServices

#End Region

Partial Module ModMain

    ''' <summary>
    ''' Raises R at stage MyN for every active spring whose soil is clay to at least MinSh and at
    ''' least the vertical value times MinK, then repeats the check for boring layer boundaries that
    ''' sit exactly at a node. MyB, tempUserCode and MySoils are only read. Each soil's limits are
    ''' echoed into TempECHO with MySpaceS as the indent.
    ''' </summary>
    Sub Drive_ShMIN_Clays(ByVal MyN As Integer, _
                          ByRef MyW As Wall, _
                          ByVal DR_Side As Integer, _
                          ByRef ST As Stage, _
                          ByRef MyB As ModBorings.Boring,
                          ByVal CheckAboveSubgrade As Boolean, _
                          ByRef MySoils() As MODsoils.Soil, _
                          ByRef tempUserCode As MOD_SoilCodes.General_SoilCode, _
                          ByRef TempECHO As String, _
                          ByRef MySpaceS As String)


        Dim I, J, II, JJ As Integer
        Dim dElev, d_ShMIN, d_Kamin As Double
        Dim OneMult As Double = 1.0

        Dim OldSoilIndex As Integer = -1
        TempECHO &= vbCrLf

        'LEFT Side

        If DR_Side = -1 Then


            ' Reference elevation for the left side: the Y of the first point of SurfaceR. Nodes
            ' are classified against it as at or above, or below.
            dElev = ST.SurfaceR(0).Y

            ' SpLI sets the loop length, yet SpLJ, EL and SvL are indexed with the same I, so they
            ' must have at least as many entries.
            For I = 0 To MyW.SpLI.GetUpperBound(0)

                '(a) Soil Index 
                If MyW.SpLI(I).IsActive(MyN) Then

                    'When it starts check if it is to Include the Below Grade 
                    If MyW.EL(I) >= dElev And CheckAboveSubgrade Then
                        If MySoils(MyW.SpLI(I).SoilIndex).IsClay Then

                            MyW.SpLI(I).R(MyN) = Math.Max(MyW.SpLI(I).R(MyN), MySoils(MyW.SpLI(I).SoilIndex).MinSh)

                            ' The lower limit scales with depth. For example, SvL = 30 and MinK =
                            ' 0.25 give 7.5. With R = 5 and MinSh = 2, the first Max keeps 5 and
                            ' this step lifts R to 7.5.
                            d_Kamin = MyW.SvL(I, MyN) * MySoils(MyW.SpLI(I).SoilIndex).MinK

                            MyW.SpLI(I).R(MyN) = Math.Max(MyW.SpLI(I).R(MyN), d_Kamin)

                            ' Echoes only when the soil changes, so a run of nodes in one clay
                            ' layer prints its limits once.
                            If Not OldSoilIndex = MyW.SpLI(I).SoilIndex Then

                                TempECHO &= MySpaceS & "" & vbTab & "* Minimum Pressure for Clays: min sh' = " & Math.Round(MySoils(MyW.SpLI(I).SoilIndex).MinSh, 3) & MODprojectInfo.GeneralInfo.UnitS & vbCrLf
                                TempECHO &= MySpaceS & "" & vbTab & "* Minimum ka for Clays: ka = " & Math.Round(MySoils(MyW.SpLI(I).SoilIndex).MinK, 3) & vbCrLf
                                OldSoilIndex = MyW.SpLI(I).SoilIndex

                            End If
                        End If
                    ElseIf MyW.EL(I) < dElev Then

                        ' Below dElev the limits are applied regardless of CheckAboveSubgrade.
                        If MySoils(MyW.SpLI(I).SoilIndex).IsClay Then

                            MyW.SpLI(I).R(MyN) = Math.Max(MyW.SpLI(I).R(MyN), MySoils(MyW.SpLI(I).SoilIndex).MinSh)

                            d_Kamin = MyW.SvL(I, MyN) * MySoils(MyW.SpLI(I).SoilIndex).MinK

                            MyW.SpLI(I).R(MyN) = Math.Max(MyW.SpLI(I).R(MyN), d_Kamin)

                            If Not OldSoilIndex = MyW.SpLI(I).SoilIndex Then

                                TempECHO &= MySpaceS & "" & vbTab & "* Minimum Pressure for Clays: min sh' = " & Math.Round(MySoils(MyW.SpLI(I).SoilIndex).MinSh, 3) & MODprojectInfo.GeneralInfo.UnitS & vbCrLf
                                TempECHO &= MySpaceS & "" & vbTab & "* Minimum ka for Clays: ka = " & Math.Round(MySoils(MyW.SpLI(I).SoilIndex).MinK, 3) & vbCrLf
                                OldSoilIndex = MyW.SpLI(I).SoilIndex

                            End If
                        End If
                    End If
                End If

                '(b) Soil Index 
                If MyW.SpLJ(I).IsActive(MyN) Then

                    'When it starts check if it is to Include the Below Grade 
                    If MyW.EL(I) >= dElev And CheckAboveSubgrade Then
                        If MySoils(MyW.SpLJ(I).SoilIndex).IsClay Then

                            MyW.SpLJ(I).R(MyN) = Math.Max(MyW.SpLJ(I).R(MyN), MySoils(MyW.SpLJ(I).SoilIndex).MinSh)

                            d_Kamin = MyW.SvL(I, MyN) * MySoils(MyW.SpLJ(I).SoilIndex).MinK

                            MyW.SpLJ(I).R(MyN) = Math.Max(MyW.SpLJ(I).R(MyN), d_Kamin)

                            If Not OldSoilIndex = MyW.SpLJ(I).SoilIndex Then

                                TempECHO &= MySpaceS & "" & vbTab & "* Minimum Pressure for Clays: min sh' = " & Math.Round(MySoils(MyW.SpLJ(I).SoilIndex).MinSh, 3) & MODprojectInfo.GeneralInfo.UnitS & vbCrLf
                                TempECHO &= MySpaceS & "" & vbTab & "* Minimum ka for Clays: ka = " & Math.Round(MySoils(MyW.SpLJ(I).SoilIndex).MinK, 3) & vbCrLf
                                OldSoilIndex = MyW.SpLJ(I).SoilIndex

                            End If
                        End If
                    ElseIf MyW.EL(I) < dElev Then

                        If MySoils(MyW.SpLJ(I).SoilIndex).IsClay Then

                            MyW.SpLJ(I).R(MyN) = Math.Max(MyW.SpLJ(I).R(MyN), MySoils(MyW.SpLJ(I).SoilIndex).MinSh)

                            d_Kamin = MyW.SvL(I, MyN) * MySoils(MyW.SpLJ(I).SoilIndex).MinK

                            MyW.SpLJ(I).R(MyN) = Math.Max(MyW.SpLJ(I).R(MyN), d_Kamin)

                            If Not OldSoilIndex = MyW.SpLJ(I).SoilIndex Then

                                TempECHO &= MySpaceS & "" & vbTab & "* Minimum Pressure for Clays: min sh' = " & Math.Round(MySoils(MyW.SpLJ(I).SoilIndex).MinSh, 3) & MODprojectInfo.GeneralInfo.UnitS & vbCrLf
                                TempECHO &= MySpaceS & "" & vbTab & "* Minimum ka for Clays: ka = " & Math.Round(MySoils(MyW.SpLJ(I).SoilIndex).MinK, 3) & vbCrLf
                                OldSoilIndex = MyW.SpLJ(I).SoilIndex

                            End If
                        End If
                    End If
                End If

                'what happens when below the gradeline?

                If MyB.Nlayers > 1 Then

                    ' The empty Then skips the boundary pass only for nodes strictly above dElev
                    ' when CheckAboveSubgrade is clear. A node exactly at dElev is still checked.
                    If MyW.EL(I) > dElev And Not CheckAboveSubgrade Then

                    Else



                        ' Starts at layer 2, so the first layer's elevation is never matched. A
                        ' boring with one layer skips this pass entirely.
                        For II = 2 To MyB.Nlayers

                            ' Exact Double equality: a node matches only if its EL equals the
                            ' layer elevation bit for bit.
                            If MyW.EL(I) = MyB.EL(II) Then


                                If MySoils(MyB.Layers(II)).IsClay Then

                                    ' Applies the limits of the soil in layer II to the J spring.
                                    ' The echo below still tests and prints the J spring's own
                                    ' SoilIndex.
                                    MyW.SpLJ(I).R(MyN) = Math.Max(MyW.SpLJ(I).R(MyN), MySoils(MyB.Layers(II)).MinSh)

                                    d_Kamin = MyW.SvL(I, MyN) * MySoils(MyB.Layers(II)).MinK

                                    MyW.SpLJ(I).R(MyN) = Math.Max(MyW.SpLJ(I).R(MyN), d_Kamin)

                                    If Not OldSoilIndex = MyW.SpLJ(I).SoilIndex Then

                                        TempECHO &= MySpaceS & "" & vbTab & "* Minimum Pressure for Clays: min sh' = " & Math.Round(MySoils(MyW.SpLJ(I).SoilIndex).MinSh, 3) & MODprojectInfo.GeneralInfo.UnitS & vbCrLf
                                        TempECHO &= MySpaceS & "" & vbTab & "* Minimum ka for Clays: ka = " & Math.Round(MySoils(MyW.SpLJ(I).SoilIndex).MinK, 3) & vbCrLf
                                        OldSoilIndex = MyW.SpLJ(I).SoilIndex

                                    End If
                                End If

                                ' Stops at the first matching layer even when its soil is not
                                ' clay, so at most one layer is applied per node.
                                Exit For

                            End If

                        Next II

                    End If

                End If

            Next I

            'RIGHT Side
        ElseIf DR_Side = 1 Then

            ' Reference elevation for the right side: the Y of the last point of SurfaceL.
            dElev = ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y

            ' SpRI sets the loop length, and SpRJ, EL and SvR are indexed with the same I.
            For I = 0 To MyW.SpRI.GetUpperBound(0)

                'RIGHT Ka Side
                '(a) Soil Index 
                If MyW.SpRI(I).IsActive(MyN) Then

                    'When it starts check if it is to Include the Below Grade 
                    If MyW.EL(I) >= dElev And CheckAboveSubgrade Then
                        If MySoils(MyW.SpRI(I).SoilIndex).IsClay Then

                            MyW.SpRI(I).R(MyN) = Math.Max(MyW.SpRI(I).R(MyN), MySoils(MyW.SpRI(I).SoilIndex).MinSh)

                            d_Kamin = MyW.SvR(I, MyN) * MySoils(MyW.SpRI(I).SoilIndex).MinK

                            MyW.SpRI(I).R(MyN) = Math.Max(MyW.SpRI(I).R(MyN), d_Kamin)

                            If Not OldSoilIndex = MyW.SpRI(I).SoilIndex Then

                                TempECHO &= MySpaceS & "" & vbTab & "* Minimum Pressure for Clays: min sh' = " & Math.Round(MySoils(MyW.SpRI(I).SoilIndex).MinSh, 3) & MODprojectInfo.GeneralInfo.UnitS & vbCrLf
                                TempECHO &= MySpaceS & "" & vbTab & "* Minimum ka for Clays: ka = " & Math.Round(MySoils(MyW.SpRI(I).SoilIndex).MinK, 3) & vbCrLf
                                OldSoilIndex = MyW.SpRI(I).SoilIndex

                            End If
                        End If
                    ElseIf MyW.EL(I) < dElev Then

                        If MySoils(MyW.SpRI(I).SoilIndex).IsClay Then

                            MyW.SpRI(I).R(MyN) = Math.Max(MyW.SpRI(I).R(MyN), MySoils(MyW.SpRI(I).SoilIndex).MinSh)

                            d_Kamin = MyW.SvR(I, MyN) * MySoils(MyW.SpRI(I).SoilIndex).MinK

                            MyW.SpRI(I).R(MyN) = Math.Max(MyW.SpRI(I).R(MyN), d_Kamin)

                            If Not OldSoilIndex = MyW.SpRI(I).SoilIndex Then

                                TempECHO &= MySpaceS & "" & vbTab & "* Minimum Pressure for Clays: min sh' = " & Math.Round(MySoils(MyW.SpRI(I).SoilIndex).MinSh, 3) & MODprojectInfo.GeneralInfo.UnitS & vbCrLf
                                TempECHO &= MySpaceS & "" & vbTab & "* Minimum ka for Clays: ka = " & Math.Round(MySoils(MyW.SpRI(I).SoilIndex).MinK, 3) & vbCrLf
                                OldSoilIndex = MyW.SpRI(I).SoilIndex

                            End If
                        End If
                    End If
                End If

                '(b) Soil Index 
                If MyW.SpRJ(I).IsActive(MyN) Then

                    'When it starts check if it is to Include the Below Grade 
                    If MyW.EL(I) >= dElev And CheckAboveSubgrade Then
                        ' The right-side J spring follows the same rules as the left-side J
                        ' spring, using its own SoilIndex.
                        If MySoils(MyW.SpRJ(I).SoilIndex).IsClay Then

                            MyW.SpRJ(I).R(MyN) = Math.Max(MyW.SpRJ(I).R(MyN), MySoils(MyW.SpRJ(I).SoilIndex).MinSh)

                            d_Kamin = MyW.SvR(I, MyN) * MySoils(MyW.SpRJ(I).SoilIndex).MinK

                            MyW.SpRJ(I).R(MyN) = Math.Max(MyW.SpRJ(I).R(MyN), d_Kamin)

                            If Not OldSoilIndex = MyW.SpRJ(I).SoilIndex Then

                                TempECHO &= MySpaceS & "" & vbTab & "* Minimum Pressure for Clays: min sh' = " & Math.Round(MySoils(MyW.SpRJ(I).SoilIndex).MinSh, 3) & MODprojectInfo.GeneralInfo.UnitS & vbCrLf
                                TempECHO &= MySpaceS & "" & vbTab & "* Minimum ka for Clays: ka = " & Math.Round(MySoils(MyW.SpRJ(I).SoilIndex).MinK, 3) & vbCrLf
                                OldSoilIndex = MyW.SpRJ(I).SoilIndex

                            End If
                        End If
                    ElseIf MyW.EL(I) < dElev Then

                        If MySoils(MyW.SpRJ(I).SoilIndex).IsClay Then

                            MyW.SpRJ(I).R(MyN) = Math.Max(MyW.SpRJ(I).R(MyN), MySoils(MyW.SpRJ(I).SoilIndex).MinSh)

                            d_Kamin = MyW.SvR(I, MyN) * MySoils(MyW.SpRJ(I).SoilIndex).MinK

                            MyW.SpRJ(I).R(MyN) = Math.Max(MyW.SpRJ(I).R(MyN), d_Kamin)

                            If Not OldSoilIndex = MyW.SpRJ(I).SoilIndex Then

                                TempECHO &= MySpaceS & "" & vbTab & "* Minimum Pressure for Clays: min sh' = " & Math.Round(MySoils(MyW.SpRJ(I).SoilIndex).MinSh, 3) & MODprojectInfo.GeneralInfo.UnitS & vbCrLf
                                TempECHO &= MySpaceS & "" & vbTab & "* Minimum ka for Clays: ka = " & Math.Round(MySoils(MyW.SpRJ(I).SoilIndex).MinK, 3) & vbCrLf
                                OldSoilIndex = MyW.SpRJ(I).SoilIndex

                            End If
                        End If
                    End If
                End If

                'what happens when below the gradeline?

                If MyB.Nlayers > 1 Then

                    ' Same skip as on the left. Only nodes strictly above dElev are skipped, and
                    ' only when CheckAboveSubgrade is clear.
                    If MyW.EL(I) > dElev And Not CheckAboveSubgrade Then

                    Else


                        For II = 2 To MyB.Nlayers

                            If MyW.EL(I) = MyB.EL(II) Then


                                If MySoils(MyB.Layers(II)).IsClay Then

                                    ' Layer II's clay limits raise the right-side J spring only.
                                    MyW.SpRJ(I).R(MyN) = Math.Max(MyW.SpRJ(I).R(MyN), MySoils(MyB.Layers(II)).MinSh)

                                    d_Kamin = MyW.SvR(I, MyN) * MySoils(MyB.Layers(II)).MinK

                                    MyW.SpRJ(I).R(MyN) = Math.Max(MyW.SpRJ(I).R(MyN), d_Kamin)

                                    If Not OldSoilIndex = MyW.SpRJ(I).SoilIndex Then

                                        TempECHO &= MySpaceS & "" & vbTab & "* Minimum Pressure for Clays: min sh' = " & Math.Round(MySoils(MyW.SpRJ(I).SoilIndex).MinSh, 3) & MODprojectInfo.GeneralInfo.UnitS & vbCrLf
                                        TempECHO &= MySpaceS & "" & vbTab & "* Minimum ka for Clays: ka = " & Math.Round(MySoils(MyW.SpRJ(I).SoilIndex).MinK, 3) & vbCrLf
                                        OldSoilIndex = MyW.SpRJ(I).SoilIndex

                                    End If
                                End If

                                ' One matching layer at most per node, clay or not.
                                Exit For

                            End If

                        Next II

                    End If

                End If



            Next I


        End If '***END OF  If DR_Side = -1 Then


    End Sub

    ''' <summary>
    ''' For each active spring on the chosen side, computes a cohesive active value from Fr, c and
    ''' the vertical value, then multiplies So by Sa divided by that value. So is changed in place,
    ''' so every extra call compounds the factor. Ratios that round away from 1 are logged to
    ''' tempECHO.
    ''' </summary>
    Sub RecheckSKo_ForWedgeSolution(ByVal MyN As Integer, _
                                    ByVal MySide As Integer, _
                                    ByRef MyW As Wall, _
                                    ByRef MyST As Stage, _
                                    ByRef tempECHO As String, _
                                    ByRef MySpaceS As String)

        Dim I, II As Integer
        Dim temp, temp1, MinShTemp, CtmpRat, SpringFr As Double
        Dim OldSoilIndex As Integer = -1
        ' No line break is appended here, so the first "El." entry continues on this same line.
        tempECHO &= MySpaceS & "" & "* Examine if at-rest earth pressures have to be readjusted for wedge solution"

        If MySide = -1 Then '*****Left Side*****

            ' Runs 0 to Nd and indexes SpLI, SpLJ, SvL and EL, which must all hold Nd + 1 entries.
            For I = 0 To MyW.Nd


                If MyW.SpLI(I).IsActive(MyN) Then

                    SpringFr = MyW.SpLI(I).Fr(MyN)

                    ' Fr is passed to Math.Sin, which takes radians. (1 - sin)/(1 + sin) is the
                    ' Rankine active coefficient, for example 1/3 when sin = 0.5.
                    MinShTemp = (1.0 - Math.Sin(SpringFr)) / (1.0 + Math.Sin(SpringFr))

                    ' Sv·K − 2c·√K. With SvL = 30, K = 1/3 and c = 0, temp is 10.
                    temp = MyW.SvL(I, MyN) * MinShTemp - 2.0 * MyW.SpLI(I).c(MyN) * Math.Sqrt(MinShTemp)


                    ' A zero or negative value would divide by zero or flip the sign of So, so
                    ' such springs keep So unchanged.
                    If temp > 0.0 Then

                        ' So is scaled by Sa/temp. With Sa = 12 and temp = 10, So grows by 1.2.
                        MyW.SpLI(I).So(MyN) = MyW.SpLI(I).So(MyN) * MyW.SpLI(I).Sa(MyN) / temp

                        ' Logging happens once per soil change. OldSoilIndex moves only when temp
                        ' is positive.
                        If Not MyW.SpLI(I).SoilIndex = OldSoilIndex Then
                            CtmpRat = Math.Round(MyW.SpLI(I).Sa(MyN) / temp, 3)
                            ' After rounding to 3 decimals, a factor of 1.000 is not logged. The
                            ' So change above still happens regardless.
                            If Not CtmpRat = 1.0 Then
                                tempECHO &= MySpaceS & "" & "* El. " & Math.Round(MyW.EL(I), 3) & ", sh.ko adjusted by factor " & Math.Round(CtmpRat, 3) & vbCrLf
                            End If
                            OldSoilIndex = MyW.SpLI(I).SoilIndex
                        End If

                    End If

                End If

                ' The J spring gets the same rescale, with its own Fr and c but the same SvL(I,
                ' MyN).
                If MyW.SpLJ(I).IsActive(MyN) Then

                    SpringFr = MyW.SpLJ(I).Fr(MyN)

                    MinShTemp = (1.0 - Math.Sin(SpringFr)) / (1.0 + Math.Sin(SpringFr))

                    temp = MyW.SvL(I, MyN) * MinShTemp - 2.0 * MyW.SpLJ(I).c(MyN) * Math.Sqrt(MinShTemp)

                    If temp > 0.0 Then

                        MyW.SpLJ(I).So(MyN) = MyW.SpLJ(I).So(MyN) * MyW.SpLJ(I).Sa(MyN) / temp

                        If Not MyW.SpLJ(I).SoilIndex = OldSoilIndex Then
                            CtmpRat = Math.Round(MyW.SpLJ(I).Sa(MyN) / temp, 3)
                            If Not CtmpRat = 1.0 Then
                                tempECHO &= MySpaceS & "" & "* El. " & Math.Round(MyW.EL(I), 3) & ", sh.ko adjusted by factor " & Math.Round(CtmpRat, 3) & vbCrLf
                            End If
                            OldSoilIndex = MyW.SpLJ(I).SoilIndex
                        End If

                    End If

                End If

            Next

        End If


        'RIGHT SIDE 

        If MySide = 1 Then

            ' The right side repeats the steps with SpRI, SpRJ and SvR. OldSoilIndex carries over
            ' only if both sides were processed, which needs MySide to be both -1 and 1, so in
            ' practice it starts at -1.
            For I = 0 To MyW.Nd


                If MyW.SpRI(I).IsActive(MyN) Then

                    SpringFr = MyW.SpRI(I).Fr(MyN)

                    MinShTemp = (1.0 - Math.Sin(SpringFr)) / (1.0 + Math.Sin(SpringFr))

                    temp = MyW.SvR(I, MyN) * MinShTemp - 2.0 * MyW.SpRI(I).c(MyN) * Math.Sqrt(MinShTemp)

                    If temp > 0.0 Then

                        MyW.SpRI(I).So(MyN) = MyW.SpRI(I).So(MyN) * MyW.SpRI(I).Sa(MyN) / temp

                        If Not MyW.SpRI(I).SoilIndex = OldSoilIndex Then
                            CtmpRat = Math.Round(MyW.SpRI(I).Sa(MyN) / temp, 3)
                            If Not CtmpRat = 1.0 Then
                                tempECHO &= MySpaceS & "" & "* El. " & Math.Round(MyW.EL(I), 3) & ", sh.ko adjusted by factor " & Math.Round(CtmpRat, 3) & vbCrLf
                            End If
                            OldSoilIndex = MyW.SpRI(I).SoilIndex
                        End If

                    End If

                End If


                If MyW.SpRJ(I).IsActive(MyN) Then

                    SpringFr = MyW.SpRJ(I).Fr(MyN)

                    MinShTemp = (1.0 - Math.Sin(SpringFr)) / (1.0 + Math.Sin(SpringFr))

                    temp = MyW.SvR(I, MyN) * MinShTemp - 2.0 * MyW.SpRJ(I).c(MyN) * Math.Sqrt(MinShTemp)


                    If temp > 0.0 Then

                        MyW.SpRJ(I).So(MyN) = MyW.SpRJ(I).So(MyN) * MyW.SpRJ(I).Sa(MyN) / temp

                        If Not MyW.SpRJ(I).SoilIndex = OldSoilIndex Then
                            CtmpRat = Math.Round(MyW.SpRJ(I).Sa(MyN) / temp, 3)
                            If Not CtmpRat = 1.0 Then
                                tempECHO &= MySpaceS & "" & "* El. " & Math.Round(MyW.EL(I), 3) & ", sh.ko adjusted by factor " & Math.Round(CtmpRat, 3) & vbCrLf
                            End If
                            OldSoilIndex = MyW.SpRJ(I).SoilIndex
                        End If

                    End If

                End If


            Next

        End If

    End Sub

    ''' <summary>
    ''' Copies |Sp| into R for every spring on the side and sets inactive springs to 0. Any previous
    ''' R, including clay minimums, is overwritten.
    ''' </summary>
    Sub Resist_Kp(ByVal MyN As Integer, _
                  ByRef MyW As Wall, _
                  ByVal MySide As Integer)

        Dim I As Integer

        'LEFT
        If MySide = -1 Then

            For I = 0 To MyW.Nd

                ' VB's CInt(True) is -1, so -1.0 * CInt gives 1 for active and 0 for inactive. Abs
                ' removes the sign of Sp: Sp = -8 when active gives R = 8.
                MyW.SpLI(I).R(MyN) = Abs(MyW.SpLI(I).Sp(MyN) * (-1.0 * CInt(MyW.SpLI(I).IsActive(MyN))))
                MyW.SpLJ(I).R(MyN) = Abs(MyW.SpLJ(I).Sp(MyN) * (-1.0 * CInt(MyW.SpLJ(I).IsActive(MyN))))

            Next

            ' The last node's J spring always ends at 0, even when it is active.
            MyW.SpLJ(MyW.Nd).R(MyN) = 0.0

        End If

        'RIGHT
        If MySide = 1 Then

            For I = 0 To MyW.Nd

                MyW.SpRI(I).R(MyN) = Abs(MyW.SpRI(I).Sp(MyN) * (-1.0 * CInt(MyW.SpRI(I).IsActive(MyN))))
                MyW.SpRJ(I).R(MyN) = Abs(MyW.SpRJ(I).Sp(MyN) * (-1.0 * CInt(MyW.SpRJ(I).IsActive(MyN))))

            Next

            MyW.SpRJ(MyW.Nd).R(MyN) = 0.0

        End If

    End Sub

    Sub Resist_Kp(ByVal MyN As Integer, _
                  ByRef MyW As Wall, _
                  ByVal MySide As Integer, _
                  ByRef Itop As Integer, _
                  ByRef Ibot As Integer)

        Dim I As Integer

        If MySide = -1 Then

            I = Itop

            MyW.SpLJ(I).R(MyN) = Abs(MyW.SpLJ(I).Sp(MyN) * (-1.0 * CInt(MyW.SpLJ(I).IsActive(MyN))))

            ' When Ibot = Itop + 1 this loop runs zero times.
            For I = Itop + 1 To Ibot - 1
                MyW.SpLI(I).R(MyN) = Abs(MyW.SpLI(I).Sp(MyN) * (-1.0 * CInt(MyW.SpLI(I).IsActive(MyN))))
                MyW.SpLJ(I).R(MyN) = Abs(MyW.SpLJ(I).Sp(MyN) * (-1.0 * CInt(MyW.SpLJ(I).IsActive(MyN))))
            Next

            I = Ibot

            MyW.SpLI(I).R(MyN) = Abs(MyW.SpLI(I).Sp(MyN) * (-1.0 * CInt(MyW.SpLI(I).IsActive(MyN))))
            ' Zeroes the J spring at Nd, not at Ibot, so a span ending above Nd still clears the
            ' last node.
            MyW.SpLJ(MyW.Nd).R(MyN) = 0.0


        End If

        If MySide = 1 Then

            I = Itop

            MyW.SpRJ(I).R(MyN) = Abs(MyW.SpRJ(I).Sp(MyN) * (-1.0 * CInt(MyW.SpRJ(I).IsActive(MyN))))

            For I = Itop + 1 To Ibot - 1
                MyW.SpRI(I).R(MyN) = Abs(MyW.SpRI(I).Sp(MyN) * (-1.0 * CInt(MyW.SpRI(I).IsActive(MyN))))
                MyW.SpRJ(I).R(MyN) = Abs(MyW.SpRJ(I).Sp(MyN) * (-1.0 * CInt(MyW.SpRJ(I).IsActive(MyN))))
            Next

            I = Ibot

            MyW.SpRI(I).R(MyN) = Abs(MyW.SpRI(I).Sp(MyN) * (-1.0 * CInt(MyW.SpRI(I).IsActive(MyN))))
            MyW.SpRJ(MyW.Nd).R(MyN) = 0.0

        End If

    End Sub

    ''' <summary>
    ''' Like Resist_Kp, but takes So times MyMult as R for active springs and 0 for inactive ones,
    ''' overwriting R on that side.
    ''' </summary>
    Sub Resist_Ko(ByVal MyN As Integer, _
                  ByRef MyW As Wall, _
                  ByVal MyMult As Double, _
                  ByVal MySide As Integer)

        Dim I As Integer

        'LEFT
        If MySide = -1 Then

            For I = 0 To MyW.Nd

                ' With Abs, the sign of MyMult has no effect. For example, So = 4 with MyMult =
                ' 1.5 or -1.5 gives R = 6.
                MyW.SpLI(I).R(MyN) = Abs(MyW.SpLI(I).So(MyN) * (-1.0 * CInt(MyW.SpLI(I).IsActive(MyN))) * MyMult)
                MyW.SpLJ(I).R(MyN) = Abs(MyW.SpLJ(I).So(MyN) * (-1.0 * CInt(MyW.SpLJ(I).IsActive(MyN))) * MyMult)

            Next

            ' As in Resist_Kp, the last node's J spring always ends at 0.
            MyW.SpLJ(MyW.Nd).R(MyN) = 0.0

        End If

        'RIGHT
        If MySide = 1 Then

            For I = 0 To MyW.Nd

                ' Right-side springs use the same formula. So should already be rescaled by
                ' RecheckSKo_ForWedgeSolution if that scaling is wanted here.
                MyW.SpRI(I).R(MyN) = Abs(MyW.SpRI(I).So(MyN) * (-1.0 * CInt(MyW.SpRI(I).IsActive(MyN))) * MyMult)
                MyW.SpRJ(I).R(MyN) = Abs(MyW.SpRJ(I).So(MyN) * (-1.0 * CInt(MyW.SpRJ(I).IsActive(MyN))) * MyMult)

            Next

            MyW.SpRJ(MyW.Nd).R(MyN) = 0.0

        End If

    End Sub

End Module
