' Computes the forces acting on the vertical faces at the two ends of a sliding surface: a shear
' resistance and a horizontal soil thrust for each end. Calc_Tvertical_EndSlice decides which end
' faces are evaluated and which earth pressure coefficient applies: the layer's Ko, the Rankine
' active form or the passive form. It then passes each face's geometry to Tvertical_EndSlice and
' FLATvertical_EndSliceSoil. Each integrator samples soil strength, pore pressure and effective
' vertical stress at evenly spaced points down the face and sums them with the trapezoid rule.
' FLATvertical_EndSlice samples the same way but adds pore pressure to the thrust.
Partial Module MOD_SlopeStabl

    Partial Public Class SlidingSurface


        ''' <summary>
        ''' Fills TL/TR (shear resistance) and FL/FR (lateral soil thrust) on the vertical faces at
        ''' both ends of surface S; VER_Type 0 leaves all four at zero. All four are returned to
        ''' the caller by reference.
        ''' </summary>
        Sub Calc_Tvertical_EndSlice(ByRef SL As SlopeSearch, ByRef ST As Stage, ByVal MyN As Integer, ByRef DR_Side As Integer, ByRef S As SlidingSurface, ByRef GWT As MODwater.GroundWater, ByRef MyB As Boring, ByRef MyW As Wall, ByRef TL As Double, ByRef TR As Double, ByRef FL As Double, ByRef FR As Double, ByRef MyU As Integer, ByRef MySoils() As Soil, ByRef tempUserCode As MOD_SoilCodes.General_SoilCode, ByRef DS As DesignSection, ByRef UseCustomLineMode As Boolean, ByRef UseSlopeCodeB As Boolean)



            ' All four outputs are zeroed first, so any face that is skipped returns zero rather
            ' than a value the caller passed in. A face is skipped for VER_Type 0, on a
            ' tension-crack side, or when it has no height.
            TL = 0
            TR = 0
            FL = 0
            FR = 0

            Dim UpperSlice As Integer


            ' VER_Type 1 uses the boring's Ko (TYPP 0) on both faces. VER_Type 2 uses the active
            ' form on one face and the passive form on the other, chosen by the DR_Side parameter.
            ' Any VER_Type other than 1 or 2 leaves all four outputs at zero.
            Select Case SL.VER_Type
                Case 0 'not levels
                    TL = 0
                    TR = 0
                Case 1 '2 SLICES
                    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                    'LOCAL FORCE ON THE LEFT
                    'LOCAL FORCE ON THE LEFT
                    If Not Me.DR_Side > 0 AndAlso SL.UseTensionCrack Then
                    Else
                        ' This branch is skipped only when a tension crack is used and Me.DR_Side
                        ' is not positive. Case 1 reads the instance field Me.DR_Side, while case
                        ' 2 reads the DR_Side parameter. The left face runs from Zs1 up to ZT1 at
                        ' Xs1, and only a positive height is integrated, which also keeps dZ
                        ' positive.
                        If S.Slices(0).ZT1 > S.Slices(0).Zs1 Then

                            ' The shear and thrust for one face always use the same geometry,
                            ' division count and TYPP. This keeps TL and FL consistent with each
                            ' other.
                            TL = Tvertical_EndSlice(0, ST, MyN, S.Slices(0).Xs1, S.Slices(0).Zs1, S.Slices(0).ZT1, SL.VER_Ndiv, GWT, MyB, MyW, MyU, MySoils, tempUserCode, DS, UseCustomLineMode, UseSlopeCodeB)
                            FL = FLATvertical_EndSliceSoil(0, ST, MyN, S.Slices(0).Xs1, S.Slices(0).Zs1, S.Slices(0).ZT1, SL.VER_Ndiv, GWT, MyB, MyW, MyU, MySoils, tempUserCode, DS, UseCustomLineMode, UseSlopeCodeB)

                        Else
                            TL = 0
                            FL = 0
                        End If
                    End If
                    ' This mirrors the left side: with a tension crack, a positive Me.DR_Side
                    ' drops this face instead. So exactly one end is dropped when cracks are on.
                    If Me.DR_Side > 0 AndAlso SL.UseTensionCrack Then
                    Else
                        ' The right face belongs to the last slice, and it uses that slice's Xs2,
                        ' Zs2 and ZT2 rather than the left-end fields.
                        UpperSlice = S.Slices.GetUpperBound(0)
                        If S.Slices(UpperSlice).ZT2 > S.Slices(UpperSlice).Zs2 Then
                            TR = Tvertical_EndSlice(0, ST, MyN, S.Slices(UpperSlice).Xs2, S.Slices(UpperSlice).Zs2, S.Slices(UpperSlice).ZT2, SL.VER_Ndiv, GWT, MyB, MyW, MyU, MySoils, tempUserCode, DS, UseCustomLineMode, UseSlopeCodeB)
                            FR = FLATvertical_EndSliceSoil(0, ST, MyN, S.Slices(UpperSlice).Xs2, S.Slices(UpperSlice).Zs2, S.Slices(UpperSlice).ZT2, SL.VER_Ndiv, GWT, MyB, MyW, MyU, MySoils, tempUserCode, DS, UseCustomLineMode, UseSlopeCodeB)
                        Else
                            TR = 0
                            FR = 0
                        End If
                    End If
                    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

                Case 2 '3 SLICES
                    ' With DR_Side = -1, the left face takes the active form (TYPP 1) and the
                    ' right face takes the passive form (TYPP 2). Any other value swaps them. A
                    ' tension crack removes only the active-side face, so the passive face is
                    ' always evaluated when it has height.
                    If DR_Side = -1 Then
                        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                        'LOCAL FORCE ON THE LEFT
                        If SL.UseTensionCrack Then
                        Else
                            If S.Slices(0).ZT1 > S.Slices(0).Zs1 Then

                                TL = Tvertical_EndSlice(1, ST, MyN, S.Slices(0).Xs1, S.Slices(0).Zs1, S.Slices(0).ZT1, SL.VER_Ndiv, GWT, MyB, MyW, MyU, MySoils, tempUserCode, DS, UseCustomLineMode, UseSlopeCodeB)
                                FL = FLATvertical_EndSliceSoil(1, ST, MyN, S.Slices(0).Xs1, S.Slices(0).Zs1, S.Slices(0).ZT1, SL.VER_Ndiv, GWT, MyB, MyW, MyU, MySoils, tempUserCode, DS, UseCustomLineMode, UseSlopeCodeB)

                            Else
                                TL = 0
                                FL = 0
                            End If
                        End If
                        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                        'LOCAL FORCE ON THE RIGHT
                        UpperSlice = S.Slices.GetUpperBound(0)
                        If S.Slices(UpperSlice).ZT2 > S.Slices(UpperSlice).Zs2 Then
                            TR = Tvertical_EndSlice(2, ST, MyN, S.Slices(UpperSlice).Xs2, S.Slices(UpperSlice).Zs2, S.Slices(UpperSlice).ZT2, SL.VER_Ndiv, GWT, MyB, MyW, MyU, MySoils, tempUserCode, DS, UseCustomLineMode, UseSlopeCodeB)
                            FR = FLATvertical_EndSliceSoil(2, ST, MyN, S.Slices(UpperSlice).Xs2, S.Slices(UpperSlice).Zs2, S.Slices(UpperSlice).ZT2, SL.VER_Ndiv, GWT, MyB, MyW, MyU, MySoils, tempUserCode, DS, UseCustomLineMode, UseSlopeCodeB)
                        Else
                            TR = 0
                            FR = 0
                        End If
                        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                    Else

                        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                        'LOCAL FORCE ON THE LEFT
                        If S.Slices(0).ZT1 > S.Slices(0).Zs1 Then

                            ' Here the left face gets the passive form, and no tension crack check
                            ' applies to it.
                            TL = Tvertical_EndSlice(2, ST, MyN, S.Slices(0).Xs1, S.Slices(0).Zs1, S.Slices(0).ZT1, SL.VER_Ndiv, GWT, MyB, MyW, MyU, MySoils, tempUserCode, DS, UseCustomLineMode, UseSlopeCodeB)
                            FL = FLATvertical_EndSliceSoil(2, ST, MyN, S.Slices(0).Xs1, S.Slices(0).Zs1, S.Slices(0).ZT1, SL.VER_Ndiv, GWT, MyB, MyW, MyU, MySoils, tempUserCode, DS, UseCustomLineMode, UseSlopeCodeB)

                        Else
                            TL = 0
                            FL = 0
                        End If
                        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                        'LOCAL FORCE ON THE RIGHT
                        If SL.UseTensionCrack Then
                        Else
                            UpperSlice = S.Slices.GetUpperBound(0)
                            If S.Slices(UpperSlice).ZT2 > S.Slices(UpperSlice).Zs2 Then
                                ' Here the right face gets the active form, and it is the face a
                                ' tension crack removes.
                                TR = Tvertical_EndSlice(1, ST, MyN, S.Slices(UpperSlice).Xs2, S.Slices(UpperSlice).Zs2, S.Slices(UpperSlice).ZT2, SL.VER_Ndiv, GWT, MyB, MyW, MyU, MySoils, tempUserCode, DS, UseCustomLineMode, UseSlopeCodeB)
                                FR = FLATvertical_EndSliceSoil(1, ST, MyN, S.Slices(UpperSlice).Xs2, S.Slices(UpperSlice).Zs2, S.Slices(UpperSlice).ZT2, SL.VER_Ndiv, GWT, MyB, MyW, MyU, MySoils, tempUserCode, DS, UseCustomLineMode, UseSlopeCodeB)
                            Else
                                TR = 0
                                FR = 0
                            End If
                        End If
                        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

                    End If
            End Select

        End Sub

        ''' <summary>
        ''' Returns the shear resistance on the vertical face at xs between ys (bottom) and yt
        ''' (top). It is the trapezoid-rule integral of K·σ'v·tanφ + c over VER_Ndiv equal steps,
        ''' with TYPP choosing K: 0 for layer Ko, 1 for active, 2 for passive.
        ''' </summary>
        Public Function Tvertical_EndSlice(ByRef TYPP As Integer, ByRef ST As Stage, ByVal MyN As Integer, ByRef xs As Double, ByRef ys As Double, ByRef yt As Double, ByRef VER_Ndiv As Integer, ByRef GWT As MODwater.GroundWater, ByVal MyB As Boring, ByRef MyW As Wall, ByRef MyU As Integer, ByRef MySoils() As Soil, ByRef tempUserCode As MOD_SoilCodes.General_SoilCode, ByRef DS As DesignSection, ByRef UseCustomLineMode As Boolean, ByRef UseSlopeCodeB As Boolean) As Double
            ' The equivalent boring at xs is generated before any soil or layer lookup, so later
            ' lookups at this x see the custom layer lines.
            If UseCustomLineMode Then DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, xs, DS, MyB, MySoils)
            Dim Zi(VER_Ndiv) As Double
            Dim Phi(VER_Ndiv) As Double
            Dim Coh(VER_Ndiv) As Double
            Dim SigV(VER_Ndiv) As Double
            Dim ii, jj As Integer
            Dim dZ, WaterEL, Res As Double
            Dim Kcoef(VER_Ndiv) As Double
            Dim Lay As Integer
            Dim ConvF As Double = 1000
            Dim UseMass As Boolean
            Dim MySoil As Soil

            ' ConvF scales cohesion. It is 1000 for MyU 1 and 1/ConvC for MyU 2 or more; any other
            ' MyU keeps the 1000 default. For example, c = 25000 with MyU 1 gives 25.
            Select Case MyU
                Case 1
                    ConvF = 1000
                Case Is >= 2
                    ConvF = 1 / DS.ProjectInfo.ConvC
            End Select

            ' VER_Ndiv must be at least 1 because it is the divisor. For example, yt 10, ys 4 and
            ' VER_Ndiv 3 give dZ 2 and Zi = 10, 8, 6, 4. That is VER_Ndiv+1 points from top to
            ' bottom, including both ends.
            dZ = (yt - ys) / VER_Ndiv
            ' The water level is found once at xs, using the wall's X, and reused for every
            ' point's effective stress.
            WaterEL = MODwater.Water_EL(MyN, GWT, xs, MyW.X)
            Zi(0) = yt
            For ii = 0 To VER_Ndiv
                Zi(ii) = yt - dZ * ii
            Next

            ' The mass-parameter choice is made once from the face's base point, and it applies to
            ' every sample point on the face.
            UseMass = UseSoilMassParameters(xs, ys)
            For ii = 0 To VER_Ndiv
                MySoil = ModMain.SoilAt_XYZ(MyN, xs, Zi(ii), ST, MyB, MyW, MySoils, tempUserCode, False, DS, False, UseSlopeCodeB, UseMass)
                ' The friction angle is held in degrees and converted to radians for Sin and Tan.
                Phi(ii) = MySoil.FR * Math.PI / 180
                Coh(ii) = MySoil.c / ConvF
                ' Res holds this point's pore pressure only long enough to pass it to SVE.
                Res = MODwater.Water_UatXYZ(MyN, GWT, MyW, ST, ST, xs, Zi(ii), 0, MyU, DS.ProjectInfo, DS)
                SigV(ii) = ModMain.SVE(MyN, xs, Zi(ii), WaterEL, Res, ST, MyB, MyW, True, MyU, MySoils, DS, False, DS.UseCustomLineMode, tempUserCode, True)
                Select Case TYPP
                    Case 0
                        ' For TYPP 0, K is Ko of the layer found at this point. When LayerAt_XYZ
                        ' gives 0 or less, the entry stays 0, so the point adds no frictional term
                        ' and contributes only its cohesion.
                        Lay = ModMain.LayerAt_XYZ(MyN, xs, Zi(ii), ST, MyB, MyW, DS, False)
                        If Lay > 0 Then Kcoef(ii) = MyB.Ko(Lay)
                    Case 1
                        ' This is the Rankine active form. For example, φ = 30° gives sin 0.5 and
                        ' K = 0.5/1.5 ≈ 0.333, while the passive form below gives 1.5/0.5 = 3.
                        Kcoef(ii) = (1 - Math.Sin(Phi(ii))) / (1 + Math.Sin(Phi(ii)))
                    Case 2
                        Kcoef(ii) = (1 + Math.Sin(Phi(ii))) / (1 - Math.Sin(Phi(ii)))
                End Select
            Next

            ' This reset is needed because Res still holds the last point's pore pressure.
            Res = 0
            For ii = 0 To VER_Ndiv - 1
                jj = ii + 1
                ' Each step adds dZ times the mean of its two end values. For example, with dZ 2,
                ' K 0.5, tanφ 0.5, σ'v 10 and 30, and c 5 at both ends: 2·(2.5+7.5)/2 + 2·(5+5)/2
                ' = 10 + 10 = 20.
                Res = Res + dZ * (Kcoef(ii) * SigV(ii) * Math.Tan(Phi(ii)) + Kcoef(jj) * SigV(jj) * Math.Tan(Phi(jj))) / 2 + dZ * (Coh(ii) + Coh(jj)) / 2
            Next
            Return Res
        End Function

        ''' <summary>
        ''' This uses the same sampling as Tvertical_EndSlice but returns the horizontal thrust
        ''' K·σ'v + u, so cohesion does not enter the result. Pore pressures are kept per point in
        ''' Uw because they are integrated as well as passed to SVE.
        ''' </summary>
        Public Function FLATvertical_EndSlice(ByRef TYPP As Integer, ByRef ST As Stage, ByVal MyN As Integer, ByRef xs As Double, ByRef ys As Double, ByRef yt As Double, ByRef VER_Ndiv As Integer, ByRef GWT As MODwater.GroundWater, ByVal MyB As Boring, ByRef MyW As Wall, ByRef MyU As Integer, ByRef MySoils() As Soil, ByRef tempUserCode As MOD_SoilCodes.General_SoilCode, ByRef DS As DesignSection, ByRef UseCustomLineMode As Boolean, ByRef UseSlopeCodeB As Boolean) As Double
            If UseCustomLineMode Then DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, xs, DS, MyB, MySoils)
            Dim Zi(VER_Ndiv) As Double
            Dim Phi(VER_Ndiv) As Double
            Dim Coh(VER_Ndiv) As Double
            Dim SigV(VER_Ndiv) As Double
            Dim ii, jj As Integer
            Dim dZ, WaterEL, Res As Double
            Dim Kcoef(VER_Ndiv) As Double
            Dim Lay As Integer
            Dim Uw(VER_Ndiv) As Double
            Dim ConvF As Double = 1000
            Dim MySoil As Soil
            Dim UseMass As Boolean

            Select Case MyU
                Case 1
                    ConvF = 1000
                Case Is >= 2
                    ConvF = 1 / DS.ProjectInfo.ConvC
            End Select

            dZ = (yt - ys) / VER_Ndiv
            WaterEL = MODwater.Water_EL(MyN, GWT, xs, MyW.X)
            Zi(0) = yt
            For ii = 0 To VER_Ndiv
                Zi(ii) = yt - dZ * ii
            Next

            UseMass = UseSoilMassParameters(xs, ys)
            For ii = 0 To VER_Ndiv
                MySoil = ModMain.SoilAt_XYZ(MyN, xs, Zi(ii), ST, MyB, MyW, MySoils, tempUserCode, False, DS, False, UseSlopeCodeB, UseMass)
                Phi(ii) = MySoil.FR * Math.PI / 180
                Coh(ii) = MySoil.c / ConvF
                Uw(ii) = MODwater.Water_UatXYZ(MyN, GWT, MyW, ST, ST, xs, Zi(ii), 0, MyU, DS.ProjectInfo, DS)
                ' The SVE arguments differ from the other two integrators. It passes True after
                ' DS, the first entry of MOD_SoilCodes.SoilCodes in place of tempUserCode, and
                ' False as the last flag. Keep this in mind when comparing its σ'v with theirs.
                SigV(ii) = ModMain.SVE(MyN, xs, Zi(ii), WaterEL, Uw(ii), ST, MyB, MyW, True, MyU, MySoils, DS, True, DS.UseCustomLineMode, MOD_SoilCodes.SoilCodes(0), False)
                Select Case TYPP
                    Case 0
                        Lay = ModMain.LayerAt_XYZ(MyN, xs, Zi(ii), ST, MyB, MyW, DS, False)
                        If Lay > 0 Then Kcoef(ii) = MyB.Ko(Lay)
                    Case 1
                        Kcoef(ii) = (1 - Math.Sin(Phi(ii))) / (1 + Math.Sin(Phi(ii)))
                    Case 2
                        Kcoef(ii) = (1 + Math.Sin(Phi(ii))) / (1 - Math.Sin(Phi(ii)))
                End Select
            Next

            Res = 0
            For ii = 0 To VER_Ndiv - 1
                jj = ii + 1
                ' For example, with dZ 2, K 0.5, σ'v 10 and 30, and u 0 and 20: 2·(5+15)/2 +
                ' 2·(0+20)/2 = 20 + 20 = 40.
                Res = Res + dZ * (Kcoef(ii) * SigV(ii) + Kcoef(jj) * SigV(jj)) / 2 + dZ * (Uw(ii) + Uw(jj)) / 2
            Next
            Return Res
        End Function

        ''' <summary>
        ''' Returns the effective-stress thrust only, the integral of K·σ'v without pore pressure.
        ''' This is the value Calc_Tvertical_EndSlice stores in FL and FR. Its SVE call matches
        ''' Tvertical_EndSlice except for the flag after DS, which is True here.
        ''' </summary>
        Public Function FLATvertical_EndSliceSoil(ByRef TYPP As Integer, ByRef ST As Stage, ByVal MyN As Integer, ByRef xs As Double, ByRef ys As Double, ByRef yt As Double, ByRef VER_Ndiv As Integer, ByRef GWT As MODwater.GroundWater, ByVal MyB As Boring, ByRef MyW As Wall, ByRef MyU As Integer, ByRef MySoils() As Soil, ByRef tempUserCode As MOD_SoilCodes.General_SoilCode, ByRef DS As DesignSection, ByRef UseCustomLineMode As Boolean, ByRef UseSlopeCodeB As Boolean) As Double
            If UseCustomLineMode Then DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, xs, DS, MyB, MySoils)
            Dim Zi(VER_Ndiv) As Double
            Dim Phi(VER_Ndiv) As Double
            Dim Coh(VER_Ndiv) As Double
            Dim SigV(VER_Ndiv) As Double
            Dim ii, jj As Integer
            Dim dZ, WaterEL, Res As Double
            Dim Kcoef(VER_Ndiv) As Double
            Dim Lay As Integer
            Dim Uw(VER_Ndiv) As Double
            Dim ConvF As Double = 1000
            Dim MySoil As Soil
            Dim UseMass As Boolean

            Select Case MyU
                Case 1
                    ConvF = 1000
                Case Is >= 2
                    ConvF = 1 / DS.ProjectInfo.ConvC
            End Select

            dZ = (yt - ys) / VER_Ndiv
            WaterEL = MODwater.Water_EL(MyN, GWT, xs, MyW.X)
            Zi(0) = yt
            For ii = 0 To VER_Ndiv
                Zi(ii) = yt - dZ * ii
            Next

            UseMass = UseSoilMassParameters(xs, ys)
            For ii = 0 To VER_Ndiv
                MySoil = ModMain.SoilAt_XYZ(MyN, xs, Zi(ii), ST, MyB, MyW, MySoils, tempUserCode, False, DS, False, UseSlopeCodeB, UseMass)
                Phi(ii) = MySoil.FR * Math.PI / 180
                Coh(ii) = MySoil.c / ConvF
                ' Uw here only feeds SVE and is not added to the result, unlike in
                ' FLATvertical_EndSlice.
                Uw(ii) = MODwater.Water_UatXYZ(MyN, GWT, MyW, ST, ST, xs, Zi(ii), 0, MyU, DS.ProjectInfo, DS)
                SigV(ii) = ModMain.SVE(MyN, xs, Zi(ii), WaterEL, Uw(ii), ST, MyB, MyW, True, MyU, MySoils, DS, True, DS.UseCustomLineMode, tempUserCode, True)
                Select Case TYPP
                    Case 0
                        Lay = ModMain.LayerAt_XYZ(MyN, xs, Zi(ii), ST, MyB, MyW, DS, False)
                        If Lay > 0 Then Kcoef(ii) = MyB.Ko(Lay)
                    Case 1
                        Kcoef(ii) = (1 - Math.Sin(Phi(ii))) / (1 + Math.Sin(Phi(ii)))
                    Case 2
                        Kcoef(ii) = (1 + Math.Sin(Phi(ii))) / (1 - Math.Sin(Phi(ii)))
                End Select
            Next

            Res = 0
            For ii = 0 To VER_Ndiv - 1
                jj = ii + 1
                ' With the same numbers as the previous example (dZ 2, K 0.5, σ'v 10 and 30), this
                ' gives 2·(5+15)/2 = 20. A point whose Ko lookup found no layer contributes 0 to
                ' its half of the step.
                Res += dZ * (Kcoef(ii) * SigV(ii) + Kcoef(jj) * SigV(jj)) / 2
            Next
            Return Res
        End Function

    End Class

End Module
