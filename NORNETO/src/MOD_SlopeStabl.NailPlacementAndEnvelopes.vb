' Places soil nails on a ground or facing line and works out per-stage and across-run result
' envelopes for each nail. GenerateNailGroup builds a column of nails between two elevations, and
' AddNailGroup appends such a group to an existing nail array. The two Reposition routines move a
' nail head onto the ground or a facing and then call DeterminePlatePosition. The stress-ratio
' functions fill per-stage arrays indexed by MyN, which Calculate_Envelopes reduces to per-nail
' maxima, and the global-envelope routines merge those maxima across runs. The remaining routines
' convert units, compute bearing-plate strengths and spread nail forces along the nail.
Imports NORNETO.ModMain
Imports System.Math

Partial Module MOD_SlopeStabl
    Partial Public Class SoilNail

#Region "Nail Point Location Reposition given angle"
        ''' <summary>
        ''' Moves the head to where a line at the nail angle meets the ground polyline, then pushes
        ''' it ExtendDim further along the nail direction. For example, ExtendDim 0.1 at 15 degrees
        ''' adds about 0.097 to X and 0.026 to Z.
        ''' </summary>
        Public Sub RepositionNail(ByRef NL As SoilNail, ByRef Xground() As Double, ByRef Zground() As Double, ByRef ExtendDim As Double, ByRef DS As DesignSection)
            Dim UA, UB As Integer
            Dim MyA, MyB As Integer
            Dim PIAngle As Double
            Dim NewX, NewZ As Double
            Dim m As Double
            Dim angF As Double
            Dim iFound As Boolean

            ' Angle is stored in degrees; every trig call below needs radians.
            PIAngle = (NL.Angle * Math.PI) / 180

            MyA = -1
            MyB = -1

            m = Tan(PIAngle)

            ' MyA and MyB start at -1, so a call that reports a hit but no segment leaves the
            ' plate angle unchanged.
            iFound = Find_Line_SurfaceIntersection(NL.X, NL.Z, m, NewX, NewZ, Xground, Zground, True, MyA, MyB)

            If iFound = True Then

                NL.X = NewX + ExtendDim * Cos(PIAngle)
                NL.Z = NewZ + ExtendDim * Sin(PIAngle)

                ' The plate angle follows the slope of the ground segment the head lands on,
                ' converted to degrees and rounded to two places.
                If MyA >= 0 And MyB >= 0 Then
                    angF = FindAnglefromX(Xground(MyA), Zground(MyA), Xground(MyB), Zground(MyB))
                    angF = angF * (180 / Math.PI)
                    NL.AnglePlate = Math.Round(angF, 2)
                End If

                ' Runs only after a successful hit, so the plate point is rebuilt from the moved
                ' head.
                DeterminePlatePosition(DS)

            End If

        End Sub

        ''' <summary>
        ''' Works like RepositionNail but intersects the facing polyline instead of the ground, and
        ''' also rebuilds both nail end points from the new head.
        ''' </summary>
        Public Sub RepositionNailOnFacing(ByRef NL As SoilNail, ByRef MyFC As SoilNailFacing, ByRef ExtendDim As Double, ByRef DS As DesignSection)
            Dim i, FIndex, FIndexA, FIndexB As Integer
            Dim X(), Z(), PIAngle, angFacing As Double
            Dim NewX, NewZ As Double
            Dim m As Double
            Dim iFound As Boolean

            PIAngle = (NL.Angle * Math.PI) / 180

            ' The facing points store elevation in Y, so they are copied into separate X and Z
            ' arrays that the intersection routine can take.
            FIndex = MyFC.L.PT.GetUpperBound(0)

            ReDim X(FIndex)
            ReDim Z(FIndex)

            For i = 0 To FIndex
                X(i) = MyFC.L.PT(i).X
                Z(i) = MyFC.L.PT(i).Y
            Next

            FIndexA = -1
            FIndexB = -1

            m = Tan(PIAngle)

            iFound = Find_Line_SurfaceIntersection(NL.X, NL.Z, 0.0, NewX, NewZ, X, Z, True, FIndexA, FIndexB)

            If iFound = True Then

                NL.X = NewX + ExtendDim * Cos(PIAngle)
                NL.Z = NewZ + ExtendDim * Sin(PIAngle)

                ' X1,Z1 lie Lfree back from the head and X2,Z2 lie Lfree+Lfix back, both along the
                ' nail. For a head at (0,10), Angle 15, Lfree 2 and Lfix 6, this gives X1 -1.932,
                ' Z1 9.482, X2 -7.727 and Z2 7.929.
                NL.X1 = NL.X - NL.Lfree * Math.Cos(NL.Angle * Math.PI / 180)
                NL.Z1 = NL.Z - NL.Lfree * Math.Sin(NL.Angle * Math.PI / 180)

                NL.X2 = NL.X - (NL.Lfree + NL.Lfix) * Math.Cos(NL.Angle * Math.PI / 180)
                NL.Z2 = NL.Z - (NL.Lfree + NL.Lfix) * Math.Sin(NL.Angle * Math.PI / 180)

                If FIndexA >= 0 And FIndexB >= 0 Then
                    angFacing = FindAnglefromX(X(FIndexA), Z(FIndexA), X(FIndexB), Z(FIndexB))
                    angFacing = angFacing * (180 / Math.PI)
                    NL.AnglePlate = Math.Round(angFacing, 2)
                End If
                DeterminePlatePosition(DS)

            End If

        End Sub

        ''' <summary>
        ''' Starts the plate connection point at the head of the instance it is called on. For a
        ''' nail tied to a facing, option 0 moves that point outward along the nail by the slab
        ''' depth less its bottom cover.
        ''' </summary>
        Public Sub DeterminePlatePosition(ByRef DS As DesignSection)

            PlateConnectPosition.X = X
            PlateConnectPosition.Y = Z

            ' A nail with FacingIndex below zero, or no facing list, keeps the plate point at the
            ' head.
            If ConnectToFacing = True And FacingIndex >= 0 Then
                If DS.SoilNailFacings Is Nothing Then Exit Sub

                Dim MySI As Integer
                Dim myThick As Double

                MySI = DS.SoilNailFacings(FacingIndex).SlabIndex

                ' Example: D 0.2, Cbot(0) 0.05 and ConvDX 1 give a thickness of 0.15. At 15
                ' degrees this shifts X by 0.145 and Z by 0.039.
                myThick = (Slabs(MySI).D - Slabs(MySI).Cbot(0)) * MODprojectInfo.GeneralInfo.ConvDX

                Select Case PlatePositionOption

                    Case 0 'Aligned with Shotcrete Facing Top

                        PlateConnectPosition.X = X + myThick * Cos(Angle * Math.PI / 180)
                        PlateConnectPosition.Y = Z + myThick * Sin(Angle * Math.PI / 180)

                    Case 1

                    Case 2

                End Select

            Else

            End If

        End Sub
#End Region

#Region "Generate Soil Nail Groups"
        'Adds nails to array of nail groups
        Public Sub AddNailGroup(ByRef SL() As SoilNail, ByRef NL() As SoilNail)

            Dim SLupper As Integer
            Dim i As Integer
            Dim ind As Integer
            Dim NLupper As Integer

            ' When SL is Nothing, the first group goes in through Copy and the method returns.
            If SL Is Nothing Then
                ReDim SL(0)
                SL(0) = New SoilNail(0, 0, 0, 0, 1, 1, 0)
                Copy(NL, SL)
                Exit Sub
            End If

            SLupper = SL.GetUpperBound(0)

            If NL Is Nothing Then Exit Sub

            NLupper = NL.GetUpperBound(0)
            ' SL grows by NL's count, and ind walks NL from 0 while i fills the new slots.
            ReDim Preserve SL(SLupper + NLupper + 1)

            ind = -1

            For i = SLupper + 1 To NLupper + SLupper + 1
                ind = ind + 1

                SL(i) = New SoilNail(0, 0, 0.0, 0.0, 1, 1, 0)
                Copy(NL(ind), SL(i))

                ' Names use the one-based slot in SL. With 3 existing nails and 2 new ones, the
                ' copies land in slots 3 and 4 and become N4 and N5.
                SL(i).Name = "N" & i + 1

            Next

        End Sub


        ''' <summary>
        ''' Lays a vertical column of nails, spaced SpaceV apart, where horizontal lines from the
        ''' lower-X end meet the ground. Each nail runs flen into the slope at 15 degrees, or 165
        ''' degrees when the second point is the left one.
        ''' </summary>
        Public Sub GenerateNailGroup(ByRef DS As DesignSection, ByRef NL() As SoilNail, ByRef MyN As Integer, ByRef MyX1 As Double, ByRef MyZ1 As Double, ByRef MyX2 As Double, ByRef MyZ2 As Double, ByRef SPaceH As Double, ByRef SpaceV As Double)
            Dim Xground() As Double
            Dim Zground() As Double
            Dim SSurf As New SlidingSurface()
            Call SSurf.SetGroundSurfaceArray(MyN, DS, Xground, Zground, True)

            Dim iP As Integer
            Dim ifound As Boolean
            Dim flen As Double
            Dim m, ang As Double
            Dim ZminNail As Double
            Dim Xa, Za As Double
            Dim IsDad As Boolean
            Dim xb As Double
            Dim ElTol As Double
            Dim xp, zp As Double
            Dim Xtemp, Ztemp As Double
            Dim iE As Integer
            Dim tol As Double

            ' tol and the minimum length below both depend on UnitSystem: 0.5 and 4 normally, or 2
            ' and 12 when UnitSystem is 1.
            tol = (1 / 2)

            iP = -1


            If DS.ProjectInfo.UnitSystem = 1 Then
                tol = 2
            End If


            m = Tan(15 * Math.PI / 180)

            ' The column starts tol below the upper elevation and stops 0.75·tol above the lower
            ' one.
            ElTol = Max(MyZ1, MyZ2) - tol

            ZminNail = Min(MyZ1, MyZ2) + tol * (3 / 4)

            ' Example: MyZ1 10, MyZ2 2 and SpaceV 1.5 with the default unit system give ElTol 9.5,
            ' ZminNail 2.375 and flen round(9.6) = 10. Rows are then tried at 9.5, 8.0, 6.5, 5.0
            ' and 3.5.
            flen = Math.Round((Max(MyZ1, MyZ2) - Min(MyZ1, MyZ2)) * 1.2, 0)

            If DS.ProjectInfo.UnitSystem = 1 Then
                flen = Math.Max(flen, 12)
            Else
                flen = Math.Max(flen, 4)
            End If

            IsDad = True

            ' IsDad is passed to the intersection search and is False only for the mirrored, 165
            ' degree case.
            If MyX1 < MyX2 Then
                xp = MyX1
                ang = 15
            Else
                xp = MyX2
                ang = 165
                IsDad = False
            End If

            ' A band narrower than the tolerances produces no nails, and NL is left as it was.
            If ElTol < ZminNail Then Exit Sub

            ElTol = Round(ElTol, 2)
            ZminNail = Round(ZminNail, 2)

            iE = DS.Stages.GetUpperBound(0)

            xb = ang * PI / 180

            ' Rows with no ground hit are skipped without using an index, so nail numbering stays
            ' contiguous.
            For zp = ElTol To ZminNail Step -SpaceV

                ifound = Find_Line_SurfaceIntersection(xp, zp, 0, Xtemp, Ztemp, Xground, Zground, IsDad)

                If ifound = True Then

                    iP = iP + 1

                    ReDim Preserve NL(iP)

                    ' The head sits on the ground hit and the tip is flen back along the angle. At
                    ' 15 degrees the tip lies at lower X and lower Z; at 165 degrees it lies at
                    ' higher X and lower Z.
                    Xa = Xtemp - flen * Cos(xb)
                    Za = Ztemp - flen * Sin(xb)

                    NL(iP) = New SoilNail(iE, MyN, Xtemp, Ztemp, Xa, Za, 0)

                    NL(iP).X1 = Xtemp
                    NL(iP).Z1 = Ztemp
                    NL(iP).Lfix = flen
                    NL(iP).Angle = ang
                    NL(iP).S = SPaceH
                    NL(iP).IsActive(MyN) = True
                    NL(iP).Name = "N" & iP
                    NL(iP).PlateConnectPosition.X = Xtemp
                    NL(iP).PlateConnectPosition.Y = Ztemp

                    ' The plate is set perpendicular to the nail.
                    NL(iP).AnglePlate = ang + 90

                End If

            Next

        End Sub

        ''' <summary>
        ''' Fills this stage's ratio slots. StressCheck takes the larger of the structural tension
        ''' and shear ratios, while the geotechnical ratio is kept apart. An inactive stage zeroes
        ''' every slot.
        ''' </summary>
        Public Sub DetermineStressRatiosOneStage(ByRef MyN As Integer, ByRef UseFXdesignB As Boolean)
            Dim MyTmax As Double


            If IsActive(MyN) = True Then
                StressCheckSTR(MyN) = Me.CalculateTensionSTR(MyN, UseFXdesignB)
                StressCheckGEO(MyN) = Me.CalculateTensionSTRGEO(MyN)
                If IncludeShear = True Then
                    StressCheckSTRV(MyN) = Me.CalculateShearSTR(MyN, MyTmax)
                    TshearMax(MyN) = MyTmax
                Else
                    StressCheckSTRV(MyN) = 0
                    TshearMax(MyN) = 0
                End If
                StressCheck(MyN) = Max(StressCheckSTR(MyN), StressCheckSTRV(MyN))
            Else
                StressCheckSTR(MyN) = 0
                StressCheckSTRV(MyN) = 0
                StressCheck(MyN) = 0
                StressCheckGEO(MyN) = 0
                TshearMax(MyN) = 0
            End If

        End Sub

        ''' <summary>
        ''' Takes the largest entry in column MyN of T, starting from zero so all-negative values
        ''' give 0, and divides it by the shear capacity. The maximum also goes back through MyVmax.
        ''' </summary>
        Public Function CalculateShearSTR(ByRef MyN As Integer, ByRef MyVmax As Double) As Double

            MyVmax = 0
            Try
                ' The Catch returns 100 when an array is missing or MyN is out of range. Dividing
                ' a Double by zero does not throw, so a zero capacity yields Infinity instead.
                For i As Integer = 0 To T.GetUpperBound(0)
                    MyVmax = Max(T(i, MyN), MyVmax)
                Next
                CalculateShearSTR = MyVmax / PultSTRV(MyN)
            Catch ex As Exception
                CalculateShearSTR = 100
            End Try

        End Function

        ''' <summary>
        ''' UseFXdesignB picks the denominator: PallSTR when True, PultSTR when False.
        ''' </summary>
        Public Function CalculateTensionSTR(ByRef MyN As Integer, ByRef UseFXdesignB As Boolean) As Double
            Try

                If UseFXdesignB = False Then
                    CalculateTensionSTR = FxMAX(MyN) / PultSTR(MyN)
                Else
                    CalculateTensionSTR = FxMAX(MyN) / PallSTR(MyN)
                End If
            Catch ex As Exception
                CalculateTensionSTR = 100
            End Try
        End Function

        ''' <summary>
        ''' Geotechnical tension ratio against PallGEO, with the same fallback of 100.
        ''' </summary>
        Public Function CalculateTensionSTRGEO(ByRef MyN As Integer) As Double
            Try
                CalculateTensionSTRGEO = FxMAX(MyN) / PallGEO(MyN)
            Catch ex As Exception
                CalculateTensionSTRGEO = 100
            End Try
        End Function

#End Region

#Region "Calculate Design Envelopes"
        ''' <summary>
        ''' Reduces each nail's per-stage arrays to envelope maxima and minima over the active
        ''' stages. It also raises DS.STRmax, which is never reset here and so keeps larger values
        ''' from earlier calls.
        ''' </summary>
        Public Sub Calculate_Envelopes(ByRef SP() As SoilNail, ByRef DS As DesignSection)
            Dim j, i, nC As Integer

            nC = SP.GetUpperBound(0)

            If nC >= 0 Then

                For j = 0 To nC
                    SP(j).Rmax = 0
                    SP(j).Rmin = 0
                Next

                ' Every nail is scanned over the stage count of the first nail's IsActive. An
                ' empty SP has an upper bound of -1 and skips all work.
                i = SP(0).IsActive.GetUpperBound(0)

                For j = 0 To nC

                    SP(j).StressCheckMax = 0
                    SP(j).StressCheckMaxGEO = 0
                    SP(j).StressCheckMaxSTR = 0
                    SP(j).StressCheckMaxSTRV = 0
                    SP(j).PlateRATMmax = 0
                    SP(j).PlateRATPmax = 0


                    SP(j).Rmax = 0
                    SP(j).Rmin = 0
                    SP(j).FheadMax = 0

                    For k As Integer = 0 To i
                        If SP(j).IsActive(k) = True Then


                            ' Rmax starts at 0 and Rmin at 0, so Rmax never drops below zero and
                            ' Rmin never rises above it.
                            SP(j).Rmax = Max(SP(j).Rmax, SP(j).Fx(k))

                            SP(j).Rmax = Max(SP(j).Rmax, SP(j).FxMAX(k))

                            SP(j).Rmin = Min(SP(j).Rmin, SP(j).Fx(k))

                            SP(j).FheadMax = Max(SP(j).FheadMax, SP(j).Fhead(k))

                            ' The >= test lets a tie move the index to the later stage. Ratios
                            ' 0.4, 0.7 and 0.7 give iSTmaxCHK 2. These stage indices are not
                            ' reset, so a nail with no active stage keeps its earlier values.
                            If SP(j).StressCheck(k) >= SP(j).StressCheckMax Then
                                SP(j).StressCheckMax = Max(SP(j).StressCheckMax, SP(j).StressCheck(k))
                                SP(j).iSTmaxCHK = k
                            End If



                            If SP(j).StressCheckGEO(k) >= SP(j).StressCheckMaxGEO Then
                                SP(j).StressCheckMaxGEO = Max(SP(j).StressCheckMaxGEO, SP(j).StressCheckGEO(k))
                                SP(j).iSTmaxGEO = k
                            End If

                            If SP(j).StressCheckSTR(k) >= SP(j).StressCheckMaxSTR Then
                                SP(j).StressCheckMaxSTR = Max(SP(j).StressCheckMaxSTR, SP(j).StressCheckSTR(k))
                                SP(j).iSTmaxSTR = k
                            End If

                            If SP(j).StressCheckSTRV(k) >= SP(j).StressCheckMaxSTRV Then
                                SP(j).StressCheckMaxSTRV = Max(SP(j).StressCheckMaxSTRV, SP(j).StressCheckSTRV(k))
                            End If

                            If SP(j).PlateRATP(k) >= SP(j).PlateRATPmax Then
                                SP(j).PlateRATPmax = SP(j).PlateRATP(k)
                            End If

                            If SP(j).PlateRATM(k) >= SP(j).PlateRATMmax Then
                                SP(j).PlateRATMmax = SP(j).PlateRATM(k)
                            End If
                        End If

                        ' Logged for every stage, including inactive ones, and shows the running
                        ' maximum so far.
                        MyScratch.WriteMSG("        Nail " & j & " :")
                        MyScratch.WriteMSG("        Maximum Stress check for stage " & k & ": " & SP(j).StressCheckMax)
                        MyScratch.WriteMSG("        Maximum Geotechnical Stress check for stage " & k & ": " & SP(j).StressCheckMaxGEO)
                    Next

                    DS.STRmax = Max(DS.STRmax, SP(j).StressCheckMax)
                    MyScratch.WriteMSG("        Maximum stress check bending and supports: " & DS.STRmax)
                Next



            End If

        End Sub

        ''' <summary>
        ''' Seeds each nail's global envelope from its current envelope. Call it after the first
        ''' Calculate_Envelopes and before any SetGlobalEnvelope.
        ''' </summary>
        Public Sub SetInitialGlobalEnvelopes(ByRef S() As SoilNail)
            Dim W1 As Integer = 0

            For W1 = 0 To S.GetUpperBound(0)
                S(W1).SetInitialGlobalEnvelope()
            Next
        End Sub

        Public Sub SetInitialGlobalEnvelope()
            StressCheckMaxGlobal = StressCheckMax
            StressCheckMaxGEOGlobal = StressCheckMaxGEO
            StressCheckMaxSTRGlobal = StressCheckMaxSTR
            PlateRATPmaxGlobal = PlateRATPmax
            PlateRATMmaxGlobal = PlateRATMmax
            RmaxGlobal = Rmax
            RminGlobal = Rmin
            FheadMaxGlobal = FheadMax
        End Sub

        ''' <summary>
        ''' Merges the envelopes of W2 into the global envelopes of W1, matching nails by index. If
        ''' W2 is shorter, the Catch stops at the first missing index and keeps the merges already
        ''' made.
        ''' </summary>
        Public Sub SetGlobalEnvelope(ByRef W1() As SoilNail, ByRef W2() As SoilNail)
            Try
                For i As Integer = 0 To W1.GetUpperBound(0)
                    W1(i).StressCheckMaxGlobal = Max(W1(i).StressCheckMaxGlobal, W2(i).StressCheckMax)
                    W1(i).StressCheckMaxGEOGlobal = Max(W1(i).StressCheckMaxGEOGlobal, W2(i).StressCheckMaxGEO)
                    W1(i).StressCheckMaxSTRGlobal = Max(W1(i).StressCheckMaxSTRGlobal, W2(i).StressCheckMaxSTR)
                    W1(i).PlateRATMmaxGlobal = Max(W1(i).PlateRATMmaxGlobal, W2(i).PlateRATMmax)
                    W1(i).PlateRATPmaxGlobal = Max(W1(i).PlateRATPmaxGlobal, W2(i).PlateRATPmax)
                    W1(i).RmaxGlobal = Max(W1(i).RmaxGlobal, W2(i).Rmax)
                    W1(i).RminGlobal = Min(W1(i).RminGlobal, W2(i).Rmin)
                    W1(i).FheadMaxGlobal = Max(W1(i).FheadMaxGlobal, W2(i).FheadMax)
                Next
            Catch ex As Exception

            End Try
        End Sub
#End Region

#Region "Modify Units"

        ''' <summary>
        ''' Scales stored values in place, so each call must be matched with the intended
        ''' conversion; calling it twice scales twice. Lengths use U.L, Emat uses U.E, and the
        ''' offset and Tcorroded use U.Dx.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversion, ByVal DoRound As Boolean)
            X *= U.L
            Z *= U.L

            X1 *= U.L
            Z1 *= U.L

            X2 *= U.L
            Z2 *= U.L
            Ltotal *= U.L
            Lfree *= U.L
            Lfix *= U.L
            DL *= U.L
            S *= U.L
            Emat *= U.E

            PlateConnectPosition.X *= U.L
            PlateConnectPosition.Y *= U.L
            PlateConnectOffset *= U.Dx

            Dim i, iU As Integer
            ' The per-stage loop is bounded by IsActive. If the arrays are missing, the Catch
            ' leaves the remaining entries unscaled.
            Try
                iU = IsActive.GetUpperBound(0)
                For i = 0 To iU
                    Tcorroded(i) *= U.Dx
                    CustomCap(i) *= U.F
                Next
            Catch ex As Exception

            End Try

            ' Each group is rounded to the digit count its unit carries, such as rL for lengths
            ' and rDx for Tcorroded.
            If DoRound = True Then
                X = Math.Round(X, U.rL)
                Z = Math.Round(Z, U.rL)
                X1 = Math.Round(X1, U.rL)
                Z1 = Math.Round(Z1, U.rL)
                X2 = Math.Round(X2, U.rL)
                Z2 = Math.Round(Z2, U.rL)

                Ltotal = Math.Round(Ltotal, U.rL)
                Lfree = Math.Round(Lfree, U.rL)
                Lfix = Math.Round(Lfix, U.rL)
                DL = Math.Round(DL, U.rL)
                S = Math.Round(S, U.rL)
                Emat = Math.Round(Emat, U.rE)



                PlateConnectOffset = Math.Round(PlateConnectOffset, U.rDx)

                Try
                    For i = 0 To iU
                        Tcorroded(i) = Math.Round(Tcorroded(i), U.rDx)
                        CustomCap(i) = Math.Round(CustomCap(i), U.rF)
                    Next
                Catch ex As Exception

                End Try
            End If


        End Sub

#End Region


        ''' <summary>
        ''' Stores plate bending, punching and soil bearing results for stage MyN. The bending
        ''' capacity is computed for every stage. Punching values come only from a stage tied to a
        ''' facing, and soil bearing only from an active stage not tied to one; anything not
        ''' computed stays at the Double default of 0.
        ''' </summary>
        Public Sub CalculatePlateBearingStrengths(ByRef MyN As Integer, ByRef DS As DesignSection, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, ByRef MyB As Boring, ByRef UseSlopeCodeB As Boolean)
            Dim Bearingstrength, shearP As Double
            Dim dist, area, xc As Double
            Dim msg1 As String
            Dim msg3 As String

            Dim MyPlate As BearingPlate

            Dim MomentCapacity As Double
            Dim AngleCriticalPlane As Double


            MyPlate = BearingPlates(Me.PlateIndex)

            MomentCapacity = MyPlate.BendingStrengthPlate(DS, False, msg3)

            If IsActive(MyN) = False Then

            Else

                msg1 = vbTab & "* Bearing plate calculations for soil nail at elevation: " & Math.Round(Me.Z, 3) & ", and x= " & Math.Round(Me.X, 3)
                MyScratch.WriteMSG(msg1)


                MyScratch.WriteMSG(msg3)

                If ConnectToFacing = True Then
                    If DS.SoilNailFacings IsNot Nothing Then

                        msg1 = vbTab & "* Bearing plate connected to shotcrete facing, " & Me.FacingIndex & ", which is a slab type: " & Slabs(DS.SoilNailFacings(FacingIndex).SlabIndex).Name & ", thick= " & Math.Round(Slabs(DS.SoilNailFacings(FacingIndex).SlabIndex).D, MODprojectInfo.GeneralInfo.RoundDX) & MODprojectInfo.GeneralInfo.UnitD


                        MyScratch.WriteMSG(msg1)

                        AngleCriticalPlane = DS.SoilNailFacings(FacingIndex).AngleFromVerticalAtEL(Me.Z)

                        'Find Distance from center of bearing plate to the shortest punching failure line
                        dist = Math.Sqrt((PlateConnectPosition.X - X) ^ 2 + (PlateConnectPosition.Y - Z) ^ 2)
                        ' The head-to-plate distance is projected by |cos(nail angle − critical
                        ' plane angle)|, with the plane angle used directly in radians. A distance
                        ' of 0.15 at 15 degrees against a plane angle of 0 gives 0.145.
                        dist = dist * Math.Abs(Math.Cos(Me.Angle * Math.PI / 180 - AngleCriticalPlane))

                        shearP = BearingPlates(Me.PlateIndex).PunchingStrengthConcrete(Slabs(DS.SoilNailFacings(FacingIndex).SlabIndex), dist, DS, xc, area, msg1, vbTab)

                        MyScratch.WriteMSG(msg1)

                    End If

                Else


                    Bearingstrength = Me.PlateBearingGEO(MyN, DS, MySoils, tempUserCode, MyB, UseSlopeCodeB)
                End If


            End If

            ' The area is scaled by ConvDX squared because it is an area, and the distance by
            ' ConvLD.
            PlatePunchingArea(MyN) = area * (DS.ProjectInfo.ConvDX) ^ 2
            Me.PlatePunchingPerimeter(MyN) = xc
            Me.PlatePunchingDistance(MyN) = dist * DS.ProjectInfo.ConvLD
            Me.PlateBendingStrength(MyN) = MomentCapacity
            Me.PlateBearingStrengthGEO(MyN) = Bearingstrength
            Me.PlateBearingStrengthSTR(MyN) = shearP

        End Sub


        ''' <summary>
        ''' Soil bearing capacity of the plate: the cube of the converted plate width times a factor
        ''' built from the soil at the nail and the plate angle.
        ''' </summary>
        Public Function PlateBearingGEO(ByRef MyN As Integer, ByRef DS As DesignSection, ByRef MySoils() As Soil, ByRef tempUsercode As General_SoilCode, ByRef MyB As Boring, ByRef UseSlopeCodeB As Boolean) As Double

            Dim MySP As Soil
            Dim bangle, cF As Double
            Dim W, W1, W2 As Double
            Dim Xt As Double
            Dim Zt As Double

            ' The soil is sampled 0.1 back along X from X1 at the same elevation.
            Xt = X1 - 0.1 * Math.Cos(Angle * Math.PI / 180)
            Zt = Z1

            MySP = SoilAt_XYZ(MyN, Xt, Zt, DS, MyB, MySoils, tempUsercode, True, DS.UseCustomLineMode, UseSlopeCodeB, False)

            bangle = AnglePlate * Math.PI / 180


            ' W is the absolute nail inclination from horizontal. Angles of 15 and 165 both give
            ' 0.2618, so mirrored nails get the same factor. FR is used directly in radians.
            W = Math.Acos(Math.Abs(Math.Cos(Angle * Math.PI / 180)))
            W1 = 3 * (Math.PI / 4 - MySP.FR / 2 + W)
            W2 = 2 * Math.Cos(Math.PI / 4 + MySP.FR / 2) * (1 - Math.Sin((MySP.FR) / 2))

            ' Scales the soil value gd by tan of the plate angle and by exp(W1)/W2.
            cF = ((MySP.gd * Math.Tan(bangle) * Math.Exp(W1)) / W2)

            PlateBearingGEO = ((BearingPlates(PlateIndex).B * (DS.ProjectInfo.ConvDX)) ^ 3) * cF

        End Function

        ''' <summary>
        ''' Spreads forces on every nail in DS for stage MyN. The first nail that throws ends the
        ''' loop, and the nails before it keep their results.
        ''' </summary>
        Public Sub DistributeNailForcesAlongAllNails(ByRef MyN As Integer, ByRef DS As DesignSection)
            Try
                For i As Integer = 0 To DS.SoilNails.GetUpperBound(0)
                    DS.SoilNails(i).DistributeNailForcesAlongNail(MyN)
                Next
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Builds two force profiles along the nail's Xi,Zi points: one from ultimate capacities
        ''' and one scaled to the mobilized level. Any runtime error jumps to L0 and leaves the
        ''' profiles partly filled.
        ''' </summary>
        Public Sub DistributeNailForcesAlongNail(ByRef MyN As Integer)
            Dim Lmax, dF As Double
            Dim i, iCrit As Integer
            Dim MyFactor, MyFx As Double
            Dim Lsection As Double
            Dim MyFHead As Double

            On Error GoTo L0

            If IsActive(MyN) = False Then
                Exit Sub
            End If

            'Length of portion of nail in both embedment and free zones

            Lmax = Math.Sqrt((XintShearMAX(MyN) - X2) ^ 2 + (ZintShearMAX(MyN) - Z2) ^ 2)

            ' Lmax is the distance from the critical shear intersection to the tip, X2,Z2. A zero
            ' length would make the force gradient divide by zero, so it returns early.
            If Lmax = 0 Then
                Exit Sub
            End If

            ' The force gradient spreads FxMAX over Lmax. For example, FxMAX 50 over 8 gives 6.25
            ' per unit length.
            dF = FxMAX(MyN) / Lmax

            'Distribution using Ultimate Capacities

            SFdistribute(0, MyN) = Fhead(MyN)

            ' From the last point down to the critical intersection, each slot takes SFu capped at
            ' FxMAX.
            For i = Xi.GetUpperBound(0) To CInt(IintShearMAX(MyN)) Step -1
                SFdistribute(i, MyN) = SFu(i, MyN)
                SFdistribute(i, MyN) = Min(SFdistribute(i, MyN), FxMAX(MyN))
            Next

            ' Between the head and the intersection, each slot ends as the head force plus
            ' distance from the head times dF, capped at FxMAX. With Fhead 10 and dF 6.25, a point
            ' 4 away gets 35, while a point 8 away gets 60, capped at 50.
            For i = 2 To CInt(IintShearMAX(MyN) - 1) 'zone of bond yield
                SFdistribute(i, MyN) = Min(FxMAX(MyN), SFu(i, MyN))
                Lsection = Math.Sqrt((X - Xi(i)) ^ 2 + (Z - Zi(i)) ^ 2)
                SFdistribute(i, MyN) = SFdistribute(0, MyN) + Lsection * dF
                SFdistribute(i, MyN) = Min(SFdistribute(i, MyN), FxMAX(MyN))
            Next

            ' Point 1 is given the head force, matching slot 0.
            SFdistribute(1, MyN) = SFdistribute(0, MyN)

            'Force at failure mobilized
            MyFactor = DetermineCriticalMobFactor(MyN, iCrit)

            ' With no critical index, or a factor of exactly 1, the mobilized force is FxMAX
            ' scaled by the factor at the original intersection. Otherwise it is the mobilized
            ' force stored at iCrit.
            If iCrit < 0 Or MyFactor = 1 Then
                iCrit = CInt(IintShearMAX(MyN))
                MyFx = FxMAX(MyN) * MyFactor
                MyFHead = Fhead(MyN) * MyFactor
            Else
                MyFx = FXmobilized(iCrit, MyN)
                MyFHead = Fhead(MyN) * MyFactor
            End If

            'distribution of nail forces along entire length
            SFdistributeMOB(0, MyN) = MyFHead

            'Repeat for mobilized forces.
            dF = MyFx / Lmax

            ' Past iCrit, each mobilized slot ends as the ultimate profile scaled by MyFactor,
            ' capped at MyFx.
            For i = Xi.GetUpperBound(0) To iCrit Step -1
                SFdistributeMOB(i, MyN) = SFu(i, MyN) * MyFactor
                SFdistributeMOB(i, MyN) = Min(SFdistribute(i, MyN) * MyFactor, MyFx)
            Next
            ' The same linear rise from the head as the ultimate profile, using the mobilized head
            ' force and gradient, capped at MyFx.
            For i = 2 To iCrit - 1 'zone of bond yield
                SFdistributeMOB(i, MyN) = MyFx
                Lsection = Math.Sqrt((X - Xi(i)) ^ 2 + (Z - Zi(i)) ^ 2)
                SFdistributeMOB(i, MyN) = SFdistributeMOB(0, MyN) + Lsection * dF
                SFdistributeMOB(i, MyN) = Min(SFdistributeMOB(i, MyN), MyFx)
            Next

            SFdistributeMOB(1, MyN) = SFdistributeMOB(0, MyN)

            Exit Sub
L0:
        End Sub

    End Class

End Module
