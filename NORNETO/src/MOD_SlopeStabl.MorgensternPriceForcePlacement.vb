' Places one stage's external actions onto the slices of a trial sliding surface. Supports and
' soil nails become per-unit-width forces at their head, anchor or intersection points. Line,
' strip, point and footing loads are factored and given to the slices they fall on, and a wall
' crossing the surface turns its slice into a purely cohesive one. Every placement ends in a slice
' method that receives the force, its point and its direction. Slices are found by wall index or
' by a point lookup, and a negative index skips the item. Nail results are also written to
' per-nail arrays and to stage maxima.
Option Strict Off
Option Explicit On

Partial Module MOD_SlopeStabl
    Partial Public Class SlidingSurface

        ''' <summary>
        ''' Mobilised tension of each soil nail, indexed like DS.SoilNails. It must have at least as
        ''' many entries as there are nails, or the nail loop stops at the first out-of-range write
        ''' and the exception is discarded.
        ''' </summary>
        Public NailForces() As Double 'Oct 8, 2010 Must use this for Total of Nails
        ''' <summary>
        ''' X coordinate where each nail meets the sliding surface, taken from the tension
        ''' calculation.
        ''' </summary>
        Public NailXint() As Double
        Public NailZint() As Double
        ''' <summary>
        ''' Index from the tension calculation, kept per nail; -1 when no index was produced, which
        ''' also disables the shear step.
        ''' </summary>
        Public NailIint() As Double
        ''' <summary>
        ''' Mobilised shear of each nail, written only for nails with IncludeShear and a valid
        ''' intersection index.
        ''' </summary>
        Public NailT() As Double
        ''' <summary>
        ''' Two-dimensional table passed by reference into the nail shear calculation, together with
        ''' the nail's index.
        ''' </summary>
        Public NailTC(,) As Double

        ''' <summary>
        ''' Magnitudes come from Fx, Pall or Pult according to SL.SUP_Type and are always divided by
        ''' the support spacing S. The result is a force per unit width; for example, Pall = 120
        ''' with S = 3 gives 40. An exception stops the remaining supports silently, and the slices
        ''' loaded so far keep their forces.
        ''' </summary>
        Public Sub MP_PlaceSupportFxFyMXY(ByRef S As SlidingSurface, ByRef DS As DesignSection, ByRef MyN As Integer, ByRef tempUserCode As General_SoilCode, ByRef MySoils() As Soil, ByRef MyB As Boring, ByRef SL As SlopeSearch, ByRef UseCustomLineMode As Boolean, ByRef UseSlopeCodeB As Boolean)

            Dim i As Integer, j As Integer

            Dim d1 As Double = 1.0#
            Dim L1 As Double, L2 As Double, iTB27 As Integer, iTB1 As Integer, iTB2 As Integer, Tb As Integer, ForcesInPlaneB As Integer
            'Used to find Pult
            If SL.SUP_Type = 3 Then Return
            Dim AlphaR As Double, AlphaL As Double, xSUP As Double, zSUP As Double
            Dim MyAngle As Double
            Dim FfxSup As Double

            Try


                ' An empty Supports array makes GetUpperBound throw, and the Catch then ends the
                ' routine.
                j = DS.Supports.GetUpperBound(0)
                For i = 0 To j
                    If DS.Supports(i).IsActive(MyN) = False Then Continue For

                    iTB27 = -1
                    Tb = -1
                    iTB1 = -1

                    ' The head force goes to the slice that carries the support's wall. A support
                    ' whose wall has no slice on this surface is skipped entirely.
                    Tb = ReturnSliceAtWallIndex(S.Slices, DS.Supports(i).WallIndex)
                    If Tb < 0 Then Continue For
                    Select Case DS.Supports(i).Type

                        Case 0  'At X,Z

                            ' With a right wall in use, a support with an end wall index sends its
                            ' reaction to the slice at that wall, not to an anchor in the soil.
                            If DS.UseRightWall = True And DS.Supports(i).WallIndexEnd >= 0 Then iTB27 = ReturnSliceAtWallIndex(S.Slices, DS.Supports(i).WallIndexEnd)


                            ' AlphaR points along the support, and AlphaL = AlphaR + pi points the
                            ' opposite way for the reaction at the far end.
                            AlphaR = DS.Supports(i).Angle * Math.PI / 180.0#
                            AlphaL = AlphaR + Math.PI


                            Select Case SL.SUP_Type
                                Case 0 'Fx
                                    MyAngle = DS.Supports(i).Fx(MyN)
                                Case 1 'Pall
                                    MyAngle = DS.Supports(i).Pall(MyN)
                                Case 2 'Pult
                                    MyAngle = DS.Supports(i).Pult(MyN)
                            End Select

                            MyAngle /= DS.Supports(i).S

                            S.Slices(Tb).Force_GenerateMomentsForcesToSlices(MyAngle, DS.Supports(i).X, DS.Supports(i).Z, AlphaR, DR_Side)

                            If iTB27 < 0 Then
                                ' EFF_Tieback returns d1 and fills the anchor point (xSUP, zSUP),
                                ' its slice iTB1 and ForcesInPlaneB. Only the fraction 1 - d1 of
                                ' the force is applied at the anchor.
                                d1 = EFF_Tieback(MyN, DS.Supports(i), S, MyB, ModMain.Tiebacks, L1, L2, DR_Side, DS.ProjectInfo.UnitSystem, MySoils, tempUserCode, DS, xSUP, zSUP, iTB1, ForcesInPlaneB, UseCustomLineMode, UseSlopeCodeB)
                                ' Rounding to three decimals treats d1 = 0.9996 as 1, so a
                                ' near-zero remainder is not applied. A negative iTB1 means the
                                ' anchor point lies on no slice.
                                If iTB1 >= 0 And Math.Round(d1, 3) < 1.0# Then
                                    Select Case SL.SUP_Type
                                        Case 0 'Fx
                                            FfxSup = DS.Supports(i).Fx(MyN)
                                        Case 1 'Pall
                                            FfxSup = DS.Supports(i).Pall(MyN)
                                        Case 2 'Pult
                                            FfxSup = DS.Supports(i).Pult(MyN)
                                    End Select
                                    ' Example: Pult = 100, d1 = 0.75 and S = 2 give 100 * 0.25 / 2
                                    ' = 12.5 at the anchor.
                                    FfxSup = FfxSup * (1.0# - d1) / DS.Supports(i).S
                                    S.Slices(iTB1).Force_GenerateMomentsForcesToSlices(FfxSup, xSUP, zSUP, AlphaL, DR_Side, ForcesInPlaneB)
                                End If
                            Else
                                ' The far end lies Lfree back along the support. For example,
                                ' Angle 0, X = 10 and Lfree = 5 give xSUP = 5 with zSUP = Z.
                                xSUP = DS.Supports(i).X - Math.Cos(AlphaR) * DS.Supports(i).Lfree
                                zSUP = DS.Supports(i).Z - Math.Sin(AlphaR) * DS.Supports(i).Lfree

                                S.Slices(iTB27).Force_GenerateMomentsForcesToSlices(MyAngle, xSUP, zSUP, AlphaL, DR_Side)
                            End If
                        ' Head force along AlphaR. The end force uses the negated magnitude with
                        ' AlphaL, either at the end-wall slice or at the slice containing the
                        ' point Lfree back.
                        Case 1, 3 'At X,Z
                            AlphaR = DS.Supports(i).Angle * Math.PI / 180.0#
                            AlphaL = AlphaR + Math.PI

                            Select Case SL.SUP_Type
                                Case 0 'Fx
                                    MyAngle = DS.Supports(i).Fx(MyN)
                                Case 1 'Pall
                                    MyAngle = DS.Supports(i).Pall(MyN)
                                Case 2 'Pult
                                    MyAngle = DS.Supports(i).Pult(MyN)
                            End Select

                            MyAngle /= DS.Supports(i).S


                            S.Slices(Tb).Force_GenerateMomentsForcesToSlices(MyAngle, DS.Supports(i).X, DS.Supports(i).Z, AlphaR, DR_Side)

                            If DS.UseRightWall = True And DS.Supports(i).WallIndexEnd >= 0 Then iTB27 = ReturnSliceAtWallIndex(S.Slices, DS.Supports(i).WallIndexEnd)
                            If iTB27 < 0 Then
                                xSUP = DS.Supports(i).X - Math.Cos(AlphaR) * DS.Supports(i).Lfree
                                zSUP = DS.Supports(i).Z - Math.Sin(AlphaR) * DS.Supports(i).Lfree

                                ' The point lookup uses this instance's Slices, not S.Slices. A
                                ' point outside every slice gives -1, and the end force is then
                                ' not applied.
                                iTB1 = ReturnSliceIndexAtPoint(Slices, xSUP, zSUP)

                                If iTB1 >= 0 Then S.Slices(iTB1).Force_GenerateMomentsForcesToSlices(-MyAngle, xSUP, zSUP, AlphaL, DR_Side)
                            Else
                                xSUP = DS.Supports(i).X - Math.Cos(AlphaR) * DS.Supports(i).Lfree
                                zSUP = DS.Supports(i).Z - Math.Sin(AlphaR) * DS.Supports(i).Lfree

                                S.Slices(iTB27).Force_GenerateMomentsForcesToSlices(-MyAngle, xSUP, zSUP, AlphaL, DR_Side)

                            End If

                        ' Same as types 1 and 3 but without the right-wall check, so the end force
                        ' always goes to the slice containing the point Lfree back.
                        Case 2 'At X,Z
                            AlphaR = DS.Supports(i).Angle * Math.PI / 180.0#
                            AlphaL = AlphaR + Math.PI


                            Select Case SL.SUP_Type
                                Case 0 'Fx
                                    MyAngle = DS.Supports(i).Fx(MyN)
                                Case 1 'Pall
                                    MyAngle = DS.Supports(i).Pall(MyN)
                                Case 2 'Pult
                                    MyAngle = DS.Supports(i).Pult(MyN)
                            End Select

                            MyAngle /= DS.Supports(i).S


                            S.Slices(Tb).Force_GenerateMomentsForcesToSlices(MyAngle, DS.Supports(i).X, DS.Supports(i).Z, AlphaR, DR_Side)

                            xSUP = DS.Supports(i).X - Math.Cos(AlphaR) * DS.Supports(i).Lfree
                            zSUP = DS.Supports(i).Z - Math.Sin(AlphaR) * DS.Supports(i).Lfree

                            iTB1 = ReturnSliceIndexAtPoint(Slices, xSUP, zSUP)

                            If iTB1 >= 0 Then S.Slices(iTB1).Force_GenerateMomentsForcesToSlices(-MyAngle, xSUP, zSUP, AlphaL, DR_Side)

                        ' Only Fx is used here, whatever SUP_Type is, with the direction fixed at
                        ' 0 radians.
                        Case 4  'X Direction ONLY
                            MyAngle = DS.Supports(i).Fx(MyN) / DS.Supports(i).S

                            S.Slices(Tb).Force_GenerateMomentsForcesToSlices(MyAngle, DS.Supports(i).X, DS.Supports(i).Z, 0.0#, DR_Side)

                        ' Still reads Fx, but applies it at pi/2 radians, along Z.
                        Case 5  'Z Direction ONLY

                            MyAngle = DS.Supports(i).Fx(MyN) / DS.Supports(i).S

                            S.Slices(Tb).Force_GenerateMomentsForcesToSlices(MyAngle, DS.Supports(i).X, DS.Supports(i).Z, Math.PI / 2.0#, DR_Side)

                        Case Else

                    End Select
                Next i

            Catch ex As Exception
            End Try
        End Sub


        ''' <summary>
        ''' Nail tensions are scaled by MOB_FACTOR before being stored or applied.
        ''' NailsAreInteresectedB comes back True when at least one active nail yields a positive
        ''' tension.
        ''' </summary>
        Public Sub MP_PlaceSoilNailFxFyMXY(ByRef S As SlidingSurface, ByRef DS As DesignSection, ByRef MyN As Integer, ByRef tempUserCode As General_SoilCode, ByRef MySoils() As Soil, ByRef MyB As Boring, ByRef SL As SlopeSearch, ByRef MOB_FACTOR As Double, ByRef NailsAreInteresectedB As Boolean)

            NailsAreInteresectedB = False
            Dim i As Integer, j As Integer, i1 As Integer, r1 As Integer
            Dim d1 As Double = 1.0#
            Dim L1 As Double, L2 As Double, iTB1 As Integer, Tb As Integer, ForcesInPlaneB As Integer
            'Used to find Pult
            If SL.SUP_Type = 3 Then Return

            Dim Nx As Double, Ny As Double, xINT As Double, zINT As Double, iINT As Integer

            Try
                j = DS.SoilNails.GetUpperBound(0)

                For i = 0 To j

                    ' The three shear-location arrays are created on first use, with one entry per
                    ' stage, so they can be indexed by MyN below.
                    If DS.SoilNails(i).XintShearMAX Is Nothing = True Then
                        ReDim DS.SoilNails(i).XintShearMAX(DS.Stages.GetUpperBound(0))
                        ReDim DS.SoilNails(i).ZintShearMAX(DS.Stages.GetUpperBound(0))
                        ReDim DS.SoilNails(i).IintShearMAX(DS.Stages.GetUpperBound(0))

                    End If


                    If DS.SoilNails(i).IsActive(MyN) = False Then Continue For


                    ' Reset for each nail so an index left by the previous nail is not passed on.
                    iINT = -1
                    ' Returns the tension and, through its reference arguments, the intersection
                    ' point, its slice iTB1, ForcesInPlaneB and iINT.
                    Nx = DS.SoilNails(i).CAP_SoilNail_Tension(MyN, DS.SoilNails(i), S, MyB, ModMain.Tiebacks, L1, L2, DR_Side, DS.MyInfo.UnitSystem, MySoils, tempUserCode, DS, xINT, zINT, iTB1, ForcesInPlaneB, iINT)
                    Nx = Nx * MOB_FACTOR
                    S.NailForces(i) = Nx
                    S.NailXint(i) = xINT
                    S.NailZint(i) = zINT
                    S.NailIint(i) = iINT

                    ' FxMAX holds the largest tension seen for this stage over all surfaces tried.
                    DS.SoilNails(i).FxMAX(MyN) = System.Math.Max(Nx, DS.SoilNails(i).FxMAX(MyN))
                    If Nx > 0.0# Then
                        NailsAreInteresectedB = True
                        ' Equality means this surface set or matched the maximum, so its
                        ' intersection point is kept as the location of that maximum.
                        If DS.SoilNails(i).FxMAX(MyN) = Nx Then
                            DS.SoilNails(i).XintShearMAX(MyN) = xINT
                            DS.SoilNails(i).ZintShearMAX(MyN) = zINT
                            DS.SoilNails(i).IintShearMAX(MyN) = iINT
                        End If
                        DS.SoilNails(i).DRside(MyN) = DR_Side

                        ' Per unit width and directed along the nail angle. The code expects iTB1
                        ' to be a valid slice whenever the tension is positive.
                        Nx = Nx / DS.SoilNails(i).S
                        Ny = DS.SoilNails(i).Angle * Math.PI / 180.0#

                        S.Slices(iTB1).Force_GenerateMomentsForcesToSlices(Nx, xINT, zINT, Ny, DR_Side, False)

                        '#######################################

                        If iINT >= 0 And DS.SoilNails(i).IncludeShear = True Then
                            ' The shear calculation receives the tension already divided by
                            ' spacing, and its result is scaled by MOB_FACTOR again.
                            Nx = DS.SoilNails(i).CAP_SoilNail_GEO_Shear(MyN, DS.SoilNails(i), Nx, ModMain.Tiebacks, DR_Side, MySoils, tempUserCode, DS.MyInfo, xINT, zINT, iINT, 0.0#, True, True, NailTC, i)
                            Nx *= MOB_FACTOR
                            NailT(i) = Nx

                            ' T keeps, per intersection index and stage, the largest shear seen.
                            DS.SoilNails(i).T(iINT, MyN) = System.Math.Max(Nx, DS.SoilNails(i).T(iINT, MyN))
                            If Nx > 0.0# Then
                                Nx = Nx / DS.SoilNails(i).S
                                ' Rotating the nail direction by DR_Side * pi/2 applies the shear
                                ' at right angles to the nail, on the side given by DR_Side.
                                Ny = Ny + DR_Side * Math.PI / 2.0

                                S.Slices(iTB1).Force_GenerateMomentsForcesToSlices(Nx, xINT, zINT, Ny, DR_Side, False)
                            End If
                        End If
                        '#######################################

                    End If

                Next i

            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Line loads, surcharges and footings each sit in their own Try, so a failure in one group
        ''' does not stop the next. The warning string is handed to each load-factor call.
        ''' </summary>
        Public Sub MP_LoadsAddQX_MFX(ByRef MyN As Integer, ByRef DR_Side As Integer, ByRef MyL() As LineLoad, ByRef MySUR() As Surcharge, ByRef S() As SlopeSlice, ByRef DS As DesignSection, ByRef tempUserCode As General_SoilCode, ByRef UseSoilCode As Boolean, ByRef SoilCase1 As Integer, ByRef SLP As SlopePoint, ByRef y3Dmin As Double, ByRef y3Dmax As Double)
            Dim lc As Integer, i As Integer, j As Integer
            Dim FF As Double = 1.0#
            Dim WARENING_LOADFACTORSLOPE As String

            Dim i1 As Integer
            Try


                j = MyL.GetUpperBound(0)
                For i = 0 To j
                    ' As for footings below, later stages use the last IsActive entry.
                    i1 = Math.Min(MyL(i).IsActive.GetUpperBound(0), MyN)
                    If MyL(i).IsActive(i1) = True Then

                        ' The factor is taken from DS.LineLoads(i) while the load placed is
                        ' MyL(i). Index i is assumed to name the same load in both.
                        FF = LoadFactorSlope_LineLoad(MyN, DS.LineLoads(i), i, DS, UseSoilCode, tempUserCode, SoilCase1, WARENING_LOADFACTORSLOPE, DR_Side, , , SLP.X, SLP.Y)

                        MP_LineLoadAddQx_MFX(MyL(i), S, i1, DR_Side, tempUserCode, False, FF)
                    End If
                Next i
            Catch ex As Exception
            End Try

            Try


                j = MySUR.GetUpperBound(0)
                For i = 0 To j
                    If MySUR(i).IsActive(MyN) = True Then

                        ' Surcharges are checked and factored at MyN directly, with no clamping to
                        ' their IsActive length.
                        FF = LoadFactorSlope_StripSurcharge(MyN, DS.Surcharges(i), i, UseSoilCode, DS, tempUserCode, SoilCase1, WARENING_LOADFACTORSLOPE, DR_Side, , , SLP.X, SLP.Y)
                        MP_StripLoadAddQx_MFX(MyN, DR_Side, MySUR(i), DS, S, tempUserCode, True, False, FF)
                    End If

                Next i
            Catch ex As Exception
            End Try


            ' Footings is a member, not a parameter. Without footings the routine ends after the
            ' surcharges.
            If Footings Is Nothing = True Then Return

            Try
                j = Footings.GetUpperBound(0)
                For i = 0 To j

                    i1 = Math.Min(Footings(i).IsActive.GetUpperBound(0), MyN)
                    If Footings(i).IsActive(i1) = True Then
                        ' The footing factor and placement both use the clamped stage i1.
                        FF = LoadFactorSlope_Footing(i1, Footings(i), i, DS, UseSoilCode, tempUserCode, SoilCase1, WARENING_LOADFACTORSLOPE, DR_Side, , , SLP.X, SLP.Y)
                        MP_FootingLoadAddQx_MFX(Footings(i), S, i1, DR_Side, tempUserCode, False, FF, DS, y3Dmin, y3Dmax)
                    End If

                Next i
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' The load is applied only to the single slice containing (X, Z) at that stage, with both
        ''' components multiplied by the load factor. A point on no slice adds nothing.
        ''' </summary>
        Public Sub MP_LineLoadAddQx_MFX(ByRef MyL As LineLoad, ByRef S() As SlopeSlice, ByRef MyN As Integer, ByRef DR_Side As Integer, ByRef tempUserCode As General_SoilCode, ByRef AddToVerticalB As Boolean, ByRef MyLF As Double) 'Rev# 8-7-08
            If MyL.IsActive(MyN) = True Then
                Dim Tb As Integer = -1

                Tb = ReturnSliceIndexAtPoint(S, MyL.X, MyL.Z(MyN))


                If Tb < 0 Then Return
                S(Tb).Force_GenerateMomentsForcesXYToSlices((MyL.Px(MyN) * MyLF), (MyL.Pz(MyN) * MyLF), MyL.X, MyL.Z(MyN), DR_Side, True, AddToVerticalB)
            End If
        End Sub

        ''' <summary>
        ''' Each slice works out its own share of the strip. This routine only rejects strips that
        ''' lie wholly outside the surface.
        ''' </summary>
        Public Sub MP_StripLoadAddQx_MFX(ByRef MyN As Integer, ByRef DR_Side As Integer, ByRef MyL As Surcharge, ByRef DS As DesignSection, ByRef S() As SlopeSlice, ByRef tempUserCode As General_SoilCode, ByRef GenerateMomentOnSliceB As Boolean, ByRef OptionAddVerticalToSliceB As Boolean, ByRef MyLF As Double) 'Rev# 8-7-08
            If MyL.IsActive(MyN) = True Then
                Dim i As Integer
                Dim j As Integer

                j = S.GetUpperBound(0)
                ' Max and Min make the test independent of the order of X(0) and X(1). For
                ' example, X = (12, 8) over slices spanning 0..10 passes both tests.
                If Math.Max(MyL.X(0), MyL.X(1)) < S(0).Xs1 Then Return
                If Math.Min(MyL.X(0), MyL.X(1)) > S(j).Xs2 Then Return

                For i = 0 To j
                    S(i).Surcharge_GenerateMFXonSlice(MyL, MyN, DR_Side, MyLF, GenerateMomentOnSliceB, OptionAddVerticalToSliceB)
                Next i
            End If
        End Sub


        ''' <summary>
        ''' A wall that crosses the surface is modelled by zeroing friction on its slice and setting
        ''' cohesion from the wall resistance. The first slice is read before the Try, so an empty
        ''' Slices array throws to the caller.
        ''' </summary>
        Public Sub MP_PlaceActiveWallFxFyMXY(ByRef S As SlidingSurface, ByRef DS As DesignSection, ByRef MyN As Integer, ByRef tempUserCode As General_SoilCode, ByRef MySoils() As Soil, ByRef MyB As Boring, ByRef SL As SlopeSearch, ByRef SLP As SlopePoint, ByRef UseSlopeCodeB As Boolean)
            Dim tX As Double

            Dim Tb As Integer, i As Integer, j As Integer, LastSlice As Integer
            Dim Rw As Double
            Dim Xs1 As Double = S.Slices(0).Xs1
            LastSlice = S.Slices.GetUpperBound(0)
            Dim Xs2 As Double = S.Slices(LastSlice).Xs2

            Dim R_Wall As Double
            Try


                j = DS.MyWall.GetUpperBound(0)
                For i = 0 To j
                    ' Wall 0 is governed by Stages and wall 1 by StagesR. Rw is the X of the first
                    ' surface point of that stage.
                    If i = 0 Then
                        If DS.Stages(MyN).WallIsActive = False Then Continue For
                        Rw = DS.Stages(MyN).SurfaceR(0).X
                    End If


                    If i = 1 Then
                        If DS.StagesR(MyN).WallIsActive = False Then Continue For
                        Rw = DS.StagesR(MyN).SurfaceR(0).X
                    End If

                    'Wall is to the left
                    If Xs1 > DS.MyWall(i).X Then Continue For

                    'Wall is to the right
                    If Xs2 < DS.MyWall(i).X Then Continue For

                    'Wall is outside the slice
                    If Rw < Xs1 Then Continue For
                    If Rw > Xs2 Then Continue For


                    ' If no slice has this WallIndex, the loop leaves Tb at LastSlice + 1, which
                    ' the next test catches.
                    For Tb = 0 To LastSlice

                        If S.Slices(Tb).WallIndex = i Then Exit For
                    Next Tb
                    If Tb > LastSlice Then Continue For


                    ' MresistWalls returns the wall resistance through tX, which is then projected
                    ' along the slice direction anDIR.
                    R_Wall = MresistWalls(MyN, DR_Side, SL, S, SLP, 20, DS, tX, tempUserCode, MyB, MySoils, UseSlopeCodeB)
                    S.Slices(Tb).tBwall = tX / Math.Cos(Math.Abs(S.Slices(Tb).anDIR))

                    S.Slices(Tb).FR = 0.0#
                    S.Slices(Tb).FR1 = 0.0#
                    S.Slices(Tb).FR2 = 0.0#
                    ' Cohesion over the slice base gives the same total resistance. Example: tX =
                    ' 30, anDIR = 0, L = 2 and an = 0 give tBwall = 30 and c = 15.
                    S.Slices(Tb).c = S.Slices(Tb).tBwall / S.Slices(Tb).L / Math.Abs(Math.Cos(S.Slices(Tb).an))
                    S.Slices(Tb).c1 = S.Slices(Tb).c
                    S.Slices(Tb).c2 = S.Slices(Tb).c
                    S.Slices(Tb).FR = 0.0#
                Next i
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Only the vertical component Pz, times the load factor, is applied; the horizontal part
        ''' is passed as zero.
        ''' </summary>
        Public Sub MP_PointLoadAddQx_MFX(ByRef MyL As PointLoad, ByRef S() As SlopeSlice, ByRef MyN As Integer, ByRef DR_Side As Integer, ByRef tempUserCode As General_SoilCode, ByRef AddToVerticalB As Boolean, ByRef MyLF As Double) 'Rev# 8-7-08
            If MyL.IsActive(MyN) = True Then
                Dim Tb As Integer = -1
                Tb = ReturnSliceIndexAtPoint(S, MyL.X, MyL.Z(MyN))

                If Tb < 0 Then Return
                S(Tb).Force_GenerateMomentsForcesXYToSlices(0.0#, (MyL.Pz(MyN) * MyLF), MyL.X, MyL.Z(MyN), DR_Side, True, AddToVerticalB)
            End If
        End Sub

        ''' <summary>
        ''' Each slice that overlaps the footing's horizontal footprint receives a vertical force
        ''' from P_FootingWithinSlice, times the load factor, at the middle of the overlap.
        ''' </summary>
        Public Sub MP_FootingLoadAddQx_MFX(ByRef MyF As Footing, ByRef S() As SlopeSlice, ByRef MyN As Integer, ByRef DR_Side As Integer, ByRef tempUserCode As General_SoilCode, ByRef AddToVerticalB As Boolean, ByRef MyLF As Double, ByRef DS As DesignSection, ByRef y3Dmin As Double, ByRef y3Dmax As Double) 'Rev# 8-7-08
            If MyF.IsActive(MyN) = True Then
                Dim i As Integer, Tb As Integer = -1
                Dim P1 As Double
                Dim j As Integer = 0

                Dim xL As Double, XR As Double, x As Double, BETA As Double
                BETA = MyF.THETA * Math.PI / 180.0#


                ' Half of the footprint width projected on X is 0.5 * (Bx |cos| + By |sin|). For
                ' example, Bx = 2, By = 4, THETA = 90 and x = 10 give xL = 12 and XR = 8, so xL is
                ' the larger coordinate.
                xL = MyF.x + 0.5# * (MyF.Bx * Math.Abs(Math.Cos(BETA)) + MyF.By * Math.Abs(Math.Sin(BETA)))
                XR = MyF.x - 0.5# * (MyF.Bx * Math.Abs(Math.Cos(BETA)) + MyF.By * Math.Abs(Math.Sin(BETA)))


                j = S.GetUpperBound(0)
                ' A footprint wholly beyond either end of the surface adds nothing.
                If S(0).Xs1 >= xL Then Return
                If S(j).Xs2 <= XR Then Return


                For i = 0 To j
                    ' A slice that only touches the footprint at an edge is skipped, because the
                    ' comparisons include equality.
                    If xL <= S(i).Xs1 Then Continue For
                    If XR >= S(i).Xs2 Then Continue For

                    P1 = (MyLF * P_FootingWithinSlice(MyF, MyN, y3Dmin, y3Dmax, S(i).Xs1, S(i).Xs2, DS, S(i).Zs1, S(i).Zs2))


                    ' Centre of the overlap. With footprint 8..12, a slice spanning 11..14 gets x
                    ' = 11.5, and a slice spanning 9..11 gets x = 10.
                    x = 0.5# * (Math.Max(XR, S(i).Xs1) + Math.Min(xL, S(i).Xs2))
                    S(i).Force_GenerateMomentsForcesXYToSlices(0.0#, P1, x, MyF.z(MyN), DR_Side, True, AddToVerticalB)

                Next i

            End If
        End Sub


    End Class
End Module
