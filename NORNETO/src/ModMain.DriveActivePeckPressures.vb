Option Strict Off
Option Explicit On
Imports NORNETO.modGeneralFunctions
Imports CBIOS4NET.NET
Imports System.Math

Partial Module ModMain
    ''' <summary>
    ''' MySide is -1 for left and 1 for right; any other value changes nothing.
    ''' </summary>
    Public Sub Drive_Ka(ByVal MyN As Integer, ByRef MyW As Wall, ByVal MySide As Integer, ByRef Itop As Integer, ByRef Ibot As Integer) 'Active spring values driving subroutine 
        'this subroutines computes the initial R values based on the active side.
        'This subroutine also makes sure that the base springs have no values if the base of the wall is below the wall base.
        Dim i As Integer
        If MySide = -1 Then 'Left side
            i = Itop
            ' CInt(True) is -1 in VB, so an active spring gives -Sa and Abs restores the sign; an
            ' inactive spring gives 0.
            MyW.SpLJ(i).R(MyN) = Math.Abs(MyW.SpLJ(i).Sa(MyN) * CInt(MyW.SpLJ(i).IsActive(MyN)))
            For i = Itop + 1 To Ibot - 1
                MyW.SpLI(i).R(MyN) = Math.Abs(MyW.SpLI(i).Sa(MyN) * CInt(MyW.SpLI(i).IsActive(MyN)))
                MyW.SpLJ(i).R(MyN) = Math.Abs(MyW.SpLJ(i).Sa(MyN) * CInt(MyW.SpLJ(i).IsActive(MyN)))
            Next i
            i = Ibot
            MyW.SpLI(i).R(MyN) = Math.Abs(MyW.SpLI(i).Sa(MyN) * CInt(MyW.SpLI(i).IsActive(MyN)))
            ' When the lowest element of EL is Ibot, the J spring at node Nd is zeroed so the wall
            ' base gets no pressure.
            If MyW.EL.GetUpperBound(0) = Ibot Then 'BASE OF WALL IS BELOW THE MODEL
                MyW.SpLJ(MyW.Nd).R(MyN) = 0
            End If
        End If
        If MySide = 1 Then 'Right side
            i = Itop
            MyW.SpRJ(i).R(MyN) = Math.Abs(MyW.SpRJ(i).Sa(MyN) * CInt(MyW.SpRJ(i).IsActive(MyN)))
            For i = Itop + 1 To Ibot - 1
                MyW.SpRI(i).R(MyN) = Math.Abs(MyW.SpRI(i).Sa(MyN) * CInt(MyW.SpRI(i).IsActive(MyN)))
                MyW.SpRJ(i).R(MyN) = Math.Abs(MyW.SpRJ(i).Sa(MyN) * CInt(MyW.SpRJ(i).IsActive(MyN)))
            Next i
            i = Ibot
            MyW.SpRI(i).R(MyN) = Math.Abs(MyW.SpRI(i).Sa(MyN) * CInt(MyW.SpRI(i).IsActive(MyN)))
            If MyW.EL.GetUpperBound(0) = Ibot Then 'BASE OF WALL IS BELOW THE MODEL
                MyW.SpRJ(MyW.Nd).R(MyN) = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Every node from 0 to Nd is reset from the at-rest value So, with inactive springs giving 0.
    ''' </summary>
    Public Sub Drive_Ko(ByVal MyN As Integer, ByRef MyW As Wall, ByVal MySide As Integer) 'at-rest spring values driving subroutine 
        Dim i As Integer 'an counter
        If MySide = -1 Then 'Left side
            For i = 0 To MyW.Nd
                MyW.SpLI(i).R(MyN) = Math.Abs(MyW.SpLI(i).So(MyN) * CInt(MyW.SpLI(i).IsActive(MyN)))
                MyW.SpLJ(i).R(MyN) = Math.Abs(MyW.SpLJ(i).So(MyN) * CInt(MyW.SpLJ(i).IsActive(MyN)))
            Next i
            ' The base J spring is always zeroed, whatever its at-rest value.
            MyW.SpLJ(MyW.Nd).R(MyN) = 0 'Base of wall is below the lowest level: DO NOT make the base springs active
        End If

        If MySide = 1 Then 'Right side
            For i = 0 To MyW.Nd
                MyW.SpRI(i).R(MyN) = Math.Abs(MyW.SpRI(i).So(MyN) * CInt(MyW.SpRI(i).IsActive(MyN)))
                MyW.SpRJ(i).R(MyN) = Math.Abs(MyW.SpRJ(i).So(MyN) * CInt(MyW.SpRJ(i).IsActive(MyN)))
            Next i
            MyW.SpRJ(MyW.Nd).R(MyN) = 0 'Base of wall is below the lowest level: DO NOT make the base springs active
        End If
    End Sub

    ''' <summary>
    ''' This replaces the pressures from the surface to excavation with a trapezoid of equal thrust
    ''' scaled by MyMult, and floors the embedded springs at its peak.
    ''' </summary>
    Public Sub Drive_Ka_Trap(ByVal MyN As Integer, ByRef MyW As Wall, ByVal MySide As Integer, ByVal MyMult As Double,
                             ByVal Hptr As Double, ByVal HptrB As Double, ByVal IncludeWallFR As Boolean, ByRef MyST As Stage, ByRef MyB As Boring, ByRef MySoils() As Soil,
                             ByRef tempUserCode As General_SoilCode,
                             ByVal SkipKaCalcs As Boolean, ByRef tempECHO As String, ByRef MySpaceS As String) 'Driving subroutine for a trapezoidal pressure diagram 
        'this subroutines computes the R values based on the active side.
        'this subroutine applies a user defined multiplier
        Dim i As Integer
        Dim Fx, H, Htr, HtrB, Pbot, FrS, Ka, Pconst, Pnew, FxM As Double
        tempECHO += vbCrLf + MySpaceS + "* User is assuming a trapezoidal pressure diagram by summing the active soil " + vbCrLf
        tempECHO += MySpaceS + "* pressures times a multiplying factor M, above the excavation level " + vbCrLf
        ' When skipped, the R values already stored for this stage are reused as the active base.
        If SkipKaCalcs Then GoTo SkipKaCalculations
        Drive_Ka(MyN, MyW, MySide) 'Drive the initial springs (based on active side)
        If IncludeWallFR Then Drive_ReCALC_WallFriction(MyN, MySide, MyW, MyST, tempECHO, MySpaceS)

SkipKaCalculations:
        ' This runs before the summation, so any change it makes to R is included in Fx.
        Drive_ShMIN_Clays(MyN, MyW, MySide, MyST, MyB, True, MySoils, tempUserCode, tempECHO, MySpaceS)

        Fx = 0 'initialize
        'assuming trapezoidal pressure diagram by summing the active soil pressures  times a multiplying factor:
        If MySide = -1 Then 'Left side
            For i = 0 To MyW.iExc(MyN) - 1 'From Surface to excavation level -1
                '**************************************************************************
                'Sum active pressures from Surface to excavation times a multiplying factor
                '**************************************************************************
                Fx += (MyW.SpLJ(i).R(MyN) + MyW.SpLI(i + 1).R(MyN)) * (MyW.EL(i) - MyW.EL(i + 1))
            Next i
        End If
        If MySide = 1 Then 'Right side
            For i = 0 To MyW.iExc(MyN) - 1 'From Surface to excavation level -1
                '**************************************************************************
                'Sum active pressures from Surface to excavation times a multiplying factor
                '**************************************************************************
                Fx += (MyW.SpRJ(i).R(MyN) + MyW.SpRI(i + 1).R(MyN)) * (MyW.EL(i) - MyW.EL(i + 1))
            Next i
        End If
        ' FxM keeps the unscaled value for the report.
        FxM = Fx
        Fx *= MyMult  'Fx no multiplied by the user multiplying factor
        H = MyW.EL(MyW.iSur(MyN)) - MyW.EL(MyW.iExc(MyN)) 'excavation depth
        ' Both portions are percentages of H; e.g. H = 10 and Hptr = 20 give Htr = 2.
        Htr = H * Hptr / 100 ' Triangular portion at top of trapezoid
        HtrB = H * HptrB / 100 ' Triangular portion at bottom of trapezoid

        tempECHO += vbCrLf + MySpaceS + vbTab + "* Excavation Level: Hexc = " & Math.Round(H, 3) & GeneralInfo.UnitL + vbCrLf
        tempECHO += MySpaceS + vbTab + "* Multiplying Factor: M = " & Math.Round(MyMult, 3) & vbCrLf
        tempECHO += MySpaceS + vbTab + "* User is assuming Triangular portion at top of Trapezoidal Diagram: Htr.percent = " & Math.Round(Hptr, 2) & "% x Hexcavation" + vbCrLf
        tempECHO += MySpaceS + vbTab + "* Triangular portion at top of Trapezoidal Diagram: Htr = " & Math.Round(Htr, 3) & GeneralInfo.UnitL + vbCrLf
        tempECHO += MySpaceS + vbTab + "* User is assuming Triangular portion at bottom of Trapezoidal Diagram: Htr.percent = " & Math.Round(HptrB, 2) & "% x Hexcavation" + vbCrLf
        tempECHO += MySpaceS + vbTab + "* Triangular portion at bottom of Trapezoidal Diagram: HtrB = " & Math.Round(HtrB, 3) & GeneralInfo.UnitL + vbCrLf
        tempECHO += MySpaceS + vbTab + "* Active thrust: Fx.Active = " & Math.Round(FxM, 3) & GeneralInfo.UnitF & "/" & GeneralInfo.UnitL + vbCrLf
        tempECHO += MySpaceS + vbTab + "* Active thrust multiplied times M: Fx = " & Math.Round(Fx, 3) & GeneralInfo.UnitF & "/" & GeneralInfo.UnitL + vbCrLf

        Try 'Compute max pressure in trapezoidal diagram assuming Triagles at top and bottom:
            ' Fx is twice the summed thrust, and the trapezoid has area Pbot x (H - Htr/2 -
            ' HtrB/2), so equating the two gives this formula. With H = 10, Htr = HtrB = 2 and Fx
            ' = 320 (thrust 160): Pbot = 320 / 16 = 20, and 20 x 8 = 160.
            If 2 * H - Htr - HtrB = 0 Then Throw New DivideByZeroException()
            Pbot = Fx / (2 * H - Htr - HtrB)
            tempECHO += MySpaceS + vbTab + "* Maximum apparent pressure: Pbot = Fx / (2 x Hexcavation - Htr - HtrB) =" & Math.Round(Pbot, 3) & GeneralInfo.UnitS & vbCrLf
            If Htr > 0 Then Ka = Pbot / Htr
            If HtrB > 0 Then Pconst = Pbot / HtrB
        Catch ex As Exception 'In case PBOT is not defined
            Pbot = 0
            tempECHO += MySpaceS + " Pressure at Bottom of Trapezoidal Diagram: Pbot = " & Math.Round(Pbot, 3) & vbCrLf
            Exit Sub
        End Try
        If MySide = -1 Then 'Left side
            '*********************************************************************************************
            'Overwrite the soil springs that will be used for the sheetpile independent to this computation
            '*********************************************************************************************
            For i = 0 To MyW.iSur(MyN)
                MyW.SpLI(i).R(MyN) = 0
                MyW.SpLJ(i).R(MyN) = 0
            Next i

            ' When both portions are zero, the diagram is uniform with Pbot = Fx / 2H, i.e. thrust
            ' / H.
            If Htr > 0 Or HtrB > 0 Then 'DO IF-THEN so it will go back to the original pressures when the wall height > H excavation 
                '*******************************************************************************************
                '                    Assign:
                '                       R = Pbot until height = HTR
                '                   then: R tapers to zero at BOTTOM of trapezoid
                '*******************************************************************************************

                For i = MyW.iSur(MyN) To MyW.iExc(MyN)
                    ' Pnew holds a depth below the surface, not a pressure.
                    Pnew = MyW.EL(MyW.iSur(MyN)) - MyW.EL(i)
                    ' If Htr + HtrB exceeds H, the top taper wins wherever the two overlap,
                    ' because it is tested first.
                    If Pnew <= Htr And Htr > 0 Then 'From surface to Htr
                        MyW.SpLI(i).R(MyN) = Pbot * Pnew / Htr
                    ElseIf Pnew >= H - HtrB And HtrB > 0 Then 'From excavation - Htr TO EXCAVATION
                        ' This reduces to Pbot x (H - Pnew) / HtrB, falling linearly from Pbot at
                        ' depth H - HtrB to zero at H. With H = 10, HtrB = 2 and Pnew = 9, R =
                        ' Pbot x 0.5.
                        MyW.SpLI(i).R(MyN) = Pbot * (HtrB + (H - HtrB - Pnew)) / HtrB
                    Else
                        MyW.SpLI(i).R(MyN) = Pbot
                    End If
                    If i < MyW.iExc(MyN) Then MyW.SpLJ(i).R(MyN) = MyW.SpLI(i).R(MyN)
                Next i 'next level
                ' With Htr = 0 the loop would leave Pbot at the surface, so this forces 0 there.
                MyW.SpLI(MyW.iSur(MyN)).R(MyN) = 0 'At surface
            Else
                '*******************************************************************************************
                '                    Assign:
                '                       R = Pbot Above Excavation level
                '*******************************************************************************************
                For i = MyW.iSur(MyN) To MyW.iExc(MyN)
                    MyW.SpLI(i).R(MyN) = Pbot
                    MyW.SpLJ(i).R(MyN) = MyW.SpLI(i).R(MyN)
                Next i 'next level
                MyW.SpLI(MyW.iSur(MyN)).R(MyN) = 0 'At surface
            End If

            ' Below excavation the springs keep their own values but are never less than Pbot.
            If MyW.iExc(MyN) + 1 < MyW.Nd Then 'FROM excavation level (not included) TO the bottom of the wall
                '***************************************************************************
                '                    At the top of the embedded portion of the wall
                '                     Make R = max of Pbot and R previously computed
                '***************************************************************************
                If MyW.iExc(MyN) > 0 Then
                    i = MyW.iExc(MyN)
                    ' The J spring at the excavation node gets the Pbot floor only when excavation
                    ' is below the first node.
                    MyW.SpLJ(i).R(MyN) = Max(Pbot, MyW.SpLJ(i).R(MyN))
                End If
                For i = MyW.iExc(MyN) + 1 To MyW.Nd
                    MyW.SpLI(i).R(MyN) = Max(Pbot, MyW.SpLI(i).R(MyN))
                    MyW.SpLJ(i).R(MyN) = Max(Pbot, MyW.SpLJ(i).R(MyN))
                Next i
            End If


            ' The bottom J spring is zeroed even when the embedded loop above did not run.
            MyW.SpLJ(MyW.Nd).R(MyN) = 0 'Set the last spring = 0 so no back shear will be computed
        End If
        If MySide = 1 Then 'Right side

            '*********************************************************************************************
            'Overwrite the soil springs that will be used for the sheetpile independent to this computation
            '*********************************************************************************************

            For i = 0 To MyW.iSur(MyN)
                MyW.SpRI(i).R(MyN) = 0
                MyW.SpRJ(i).R(MyN) = 0
            Next i

            If Htr > 0 Or HtrB > 0 Then 'DO IF-THEN so it will go back to the original pressures when the wall height > H excavation 
                '*******************************************************************************************
                '                    Assign:
                '                       R = Pbot until height = HTR
                '                   then: R tapers to zero at bottom of trapezoid
                '*******************************************************************************************
                For i = MyW.iSur(MyN) To MyW.iExc(MyN)
                    Pnew = MyW.EL(MyW.iSur(MyN)) - MyW.EL(i)
                    If Pnew <= Htr And Htr > 0 Then 'From surface to Htr
                        MyW.SpRI(i).R(MyN) = Pbot * Pnew / Htr
                    ElseIf Pnew >= H - HtrB And HtrB > 0 Then 'From excavation - Htr TO EXCAVATION
                        MyW.SpRI(i).R(MyN) = Pbot * (HtrB + (H - HtrB - Pnew)) / HtrB
                    Else
                        MyW.SpRI(i).R(MyN) = Pbot
                    End If
                    If i < MyW.iExc(MyN) Then MyW.SpRJ(i).R(MyN) = MyW.SpRI(i).R(MyN)
                Next i 'next level
                MyW.SpRI(MyW.iSur(MyN)).R(MyN) = 0 'At surface
            Else
                '*******************************************************************************************
                '                    Assign:
                '                       R = Pbot Above Excavation level
                '*******************************************************************************************

                For i = MyW.iSur(MyN) To MyW.iExc(MyN)
                    MyW.SpRI(i).R(MyN) = Pbot
                    MyW.SpRJ(i).R(MyN) = MyW.SpRI(i).R(MyN)
                Next i 'next level
                MyW.SpRI(MyW.iSur(MyN)).R(MyN) = 0 'At surface
            End If

            If MyW.iExc(MyN) + 1 < MyW.Nd Then 'From excavation level (not included) TO the bottom of the wall
                '***************************************************************************
                '                    At the top of the embedded portion of the wall
                '                     Make R = max of Pbot and R previously computed
                '***************************************************************************
                If MyW.iExc(MyN) > 0 Then
                    i = MyW.iExc(MyN)
                    MyW.SpRJ(i).R(MyN) = Max(Pbot, MyW.SpRJ(i).R(MyN))
                End If
                For i = MyW.iExc(MyN) + 1 To MyW.Nd
                    MyW.SpRI(i).R(MyN) = Max(Pbot, MyW.SpRI(i).R(MyN))
                    MyW.SpRJ(i).R(MyN) = Max(Pbot, MyW.SpRJ(i).R(MyN))
                Next i
            End If
            MyW.SpRJ(MyW.Nd).R(MyN) = 0 'Set the last spring = 0 so no back shear will be computed

        End If
    End Sub

    ''' <summary>
    ''' Active values are set first, then replaced from the surface to excavation by Ppeck values,
    ''' with embedded springs floored at the excavation pressure.
    ''' </summary>
    Public Sub Drive_Peck(ByVal MyN As Integer, ByRef MyW As Wall, ByVal MySide As Integer, ByRef mClay As Double, ByRef Use50PercentLimit As Boolean, ByRef tempECHO As String, ByRef MySpaceS As String) 'This subroutine drives springs according the modified Peck, taken from DYWall

        Dim i, LastSoilIndex As Integer
        Dim gH, Hcur, H0, H, DK, Peck, PeckV As Double
        Dim VBT As String
        LastSoilIndex = -1
        tempECHO += MySpaceS + "* Peck pressures: 1st calculate active pressures " + vbCrLf
        Drive_Ka(MyN, MyW, MySide) 'Drive the active springs
        H = MyW.EL(MyW.iSur(MyN)) - MyW.EL(MyW.iExc(MyN)) 'excavation depth
        ' H0 stays at 25% of the excavation depth.
        H0 = H * 25 / 100 'applies only if water table is above excavation level
        tempECHO += MySpaceS + "* Peck pressures calculations follow " + vbCrLf
        If MySide = -1 Then 'Left side
            ' gH is the vertical effective stress at the excavation node for this stage. It is
            ' used at every depth, not the local stress.
            gH = MyW.SvL(MyW.iExc(MyN), MyN) ' vertical effective stress
            tempECHO += MySpaceS + "*     Effective stress at subgrade: gH = " & gH & vbCrLf
            For i = 0 To MyW.iSur(MyN)
                MyW.SpLI(i).R(MyN) = 0
                MyW.SpLJ(i).R(MyN) = 0
            Next i
            For i = MyW.iSur(MyN) To MyW.iExc(MyN)
                VBT = ""
                ' Hcur is the depth below the current surface, not an elevation.
                Hcur = MyW.EL(MyW.iSur(MyN)) - MyW.EL(i)
                Peck = Ppeck(MyW.SpLI(i), MyN, gH, Hcur, H, DK, mClay, Use50PercentLimit, VBT, MySpaceS + vbTab)
                MyW.SpLI(i).R(MyN) = Peck
                ' A sample calculation is echoed only when the soil changes and at the excavation
                ' node, so the report does not repeat every level.
                If LastSoilIndex <> MyW.SpLI(i).SoilIndex Or i = MyW.iExc(MyN) Then
                    tempECHO += MySpaceS + "* Sample calculation at EL: " & Math.Round(MyW.EL(i), 3) & vbCrLf & VBT
                    LastSoilIndex = MyW.SpLI(i).SoilIndex
                End If
                VBT = ""
                MyW.SpLJ(i).R(MyN) = Ppeck(MyW.SpLJ(i), MyN, gH, Hcur, H, DK, mClay, Use50PercentLimit, VBT, MySpaceS + vbTab)
                If LastSoilIndex <> MyW.SpLJ(i).SoilIndex Then
                    tempECHO += MySpaceS + "* Sample calculation at EL: " & Math.Round(MyW.EL(i), 3) & vbCrLf & VBT
                    LastSoilIndex = MyW.SpLJ(i).SoilIndex
                End If
                VBT = ""
            Next i
            i = MyW.iSur(MyN)
            MyW.SpLI(i).R(MyN) = 0 'At the top of the wall
            ' PeckV, the pressure at the excavation node, is the floor applied to every embedded
            ' spring.
            PeckV = MyW.SpLI(MyW.iExc(MyN)).R(MyN)
            If MyW.iExc(MyN) < MyW.Nd Then
                For i = MyW.iExc(MyN) To MyW.Nd
                    MyW.SpLI(i).R(MyN) = Max(PeckV, MyW.SpLI(i).R(MyN))
                    ' Below excavation J copies I, so the J spring at the excavation node takes
                    ' PeckV as well.
                    MyW.SpLJ(i).R(MyN) = MyW.SpLI(i).R(MyN)
                Next i
                MyW.SpLI(MyW.iExc(MyN)).R(MyN) = PeckV 'needed
                MyW.SpLJ(MyW.Nd).R(MyN) = 0 'DO NOT compute back-shear 
            End If
        End If
        If MySide = 1 Then 'Right side
            gH = MyW.SvR(MyW.iExc(MyN), MyN) ' vertical effective stress
            tempECHO += MySpaceS + "*     Effective stress at subgrade: gH = " & gH & vbCrLf
            For i = 0 To MyW.iSur(MyN)
                MyW.SpRI(i).R(MyN) = 0
                MyW.SpRJ(i).R(MyN) = 0
            Next i
            For i = MyW.iSur(MyN) To MyW.iExc(MyN)
                Hcur = MyW.EL(MyW.iSur(MyN)) - MyW.EL(i)
                VBT = ""
                MyW.SpRI(i).R(MyN) = Ppeck(MyW.SpRI(i), MyN, gH, Hcur, H, DK, mClay, Use50PercentLimit, VBT, MySpaceS + vbTab)
                If LastSoilIndex <> MyW.SpRI(i).SoilIndex Or i = MyW.iExc(MyN) Then
                    tempECHO += MySpaceS + "* Sample calculation at EL: " & Math.Round(MyW.EL(i), 3) & vbCrLf & VBT
                    LastSoilIndex = MyW.SpRI(i).SoilIndex
                End If
                VBT = ""
                MyW.SpRJ(i).R(MyN) = Ppeck(MyW.SpRJ(i), MyN, gH, Hcur, H, DK, mClay, Use50PercentLimit, VBT, MySpaceS + vbTab)
                If LastSoilIndex <> MyW.SpRJ(i).SoilIndex Then
                    tempECHO += MySpaceS + "* Sample calculation at EL: " & Math.Round(MyW.EL(i), 3) & vbCrLf & VBT
                    LastSoilIndex = MyW.SpRJ(i).SoilIndex
                End If
                VBT = ""
            Next i
            i = MyW.iSur(MyN)
            MyW.SpRI(i).R(MyN) = 0 'At the surface
            PeckV = MyW.SpRI(MyW.iExc(MyN)).R(MyN)
            If MyW.iExc(MyN) < MyW.Nd Then
                For i = MyW.iExc(MyN) To MyW.Nd
                    MyW.SpRI(i).R(MyN) = Max(PeckV, MyW.SpRI(i).R(MyN))
                    MyW.SpRJ(i).R(MyN) = MyW.SpRI(i).R(MyN)
                Next i
                MyW.SpRI(MyW.iExc(MyN)).R(MyN) = PeckV 'needed
                MyW.SpRJ(MyW.Nd).R(MyN) = 0 'DO NOT compute back-shear 
            End If
        End If
    End Sub

    ''' <summary>
    ''' The result is the Peck pressure at depth Hcur for excavation depth H, adding cohesive and
    ''' frictional parts, and it is 0 when H is 0.
    ''' </summary>
    Public Function Ppeck(ByRef MyS As SoilSpring, ByVal MyN As Integer, ByVal gH As Double, ByVal Hcur As Double, ByVal H As Double, ByVal DK As Double, ByRef mClay As Double, ByRef Use50PerCentLimitModification As Boolean, ByRef tempECHO As String, ByRef MySpaceS As String) As Double 'solves Peck pressures for a given soil and excavation geometry.
        Dim Ka, Pa1, Pcohesive, Pfrictional, mhav As Double
        Pcohesive = 0
        Pfrictional = 0
        mhav = mClay
        Dim Peck, mh As Double
        Peck = 0
        ' With zero excavation depth the pressure is 0, which also avoids dividing by 0.25H.
        If H = 0 Then 'skip
        Else
            If MyS.c(MyN) > 0 And MyS.Fr(MyN) = 0 Then
                tempECHO += MySpaceS + "* Peck solution with c' or Su = " & Math.Round(MyS.c(MyN), 3) & ", Friction= " & Math.Round(MyS.Fr(MyN) * 180 / PI, 3) & " deg" + vbCrLf
                '************************************************************************************************************************
                '       TAKEN FROM WALLAP USER GUIDE: The expression for the soil pressure in cohesive soils takes the following form:

                '       : for a STIFF clay condition (i.e. when the stability number gH/Su < 4), then:
                '                                   p = a × Su
                '                           calculated with a = 1.0
                '       : for SOFT clay condition (i.e. when gH/Su > 4), then:
                '                                   p = a * gH
                '                           calculated with
                '                                   a = 1 - 0.4x4Su/gH
                ' p: pressure and must be greater than zero. a: correlation factor
                '************************************************************************************************************************
                Ka = gH / MyS.c(MyN)
                ' The ratio gH / c is the stability number; 4 or less takes the stiff-clay
                ' diagram. Only soils with c > 0 and zero friction reach this block.
                If Ka <= 4 Then 'It is a STIFF CLAY
                    ' In the stiff case the peak scales gH by mClay, not Su.
                    Pa1 = mhav * gH
                    tempECHO += MySpaceS + "* Stiff clay solution max pressure pA1 = mClay x gH = " & Math.Round(mhav, 3) & " x " & Math.Round(gH, 3) & "= " & Math.Round(Pa1, 3) & GeneralInfo.UnitS + vbCrLf
                    ' The stiff diagram ramps from 0 to Pa1 over the top 25% of H, stays at Pa1,
                    ' then drops back to 0 at H. With H = 8 and Pa1 = 40, mh = 20, so Hcur = 1
                    ' gives 20.
                    If Hcur < 0.25 * H Then
                        mh = Pa1 / (0.25 * H)
                        Pcohesive = mh * Hcur
                    ElseIf Hcur > 0.75 * H Then
                        mh = Pa1 / (0.25 * H)
                        Pcohesive = Pa1 - mh * (Hcur - 0.75 * H)
                        If Use50PerCentLimitModification = True Then 'modification
                            ' From 0.875H down, this rises from Pa1/2 back to Pa1 at H instead of
                            ' reaching 0. With H = 8 and Pa1 = 40: Hcur = 7 gives 20, and Hcur = 8
                            ' gives 40 instead of 0.
                            If Hcur >= 0.875 * H Then
                                Pcohesive = Pa1 - mh * (H - Hcur)
                            End If
                        End If
                    Else
                        Pcohesive = Pa1
                    End If
                Else 'It is a Soft CLAY
                    ' This expands to gH - 1.6c + DK x gH, where 1.6 = 0.4 x 4. Below the top 25%
                    ' ramp the value stays constant down to H.
                    Pa1 = gH * (1 - 1.6 * MyS.c(MyN) / gH + DK) 'repair for correct equation

                    tempECHO += MySpaceS + "* Soft clay solution, max pressure pA1 = gH (1-0.4 x 4 x (c or Su)/gH +DK = " + vbCrLf
                    If Hcur < 0.25 * H Then
                        mh = Pa1 / (0.25 * H)
                        Pcohesive = mh * Hcur
                    Else
                        Pcohesive = Pa1
                    End If
                End If
            End If
            ' This clamps a soft-clay peak that goes negative when 1.6c exceeds gH(1 + DK).
            Pcohesive = Max(Pcohesive, 0)
            If Pcohesive > 0 Then tempECHO += MySpaceS + "* Cohesive pressure: pC = " & Math.Round(Pcohesive, 3) & GeneralInfo.UnitS & vbCrLf
            If MyS.Fr(MyN) > 0 Then
                ' Fr is in radians, and the ratio is the Rankine Ka. With 30 deg, sin = 0.5 and Ka
                ' = 1/3, so the pressure is 0.2167 gH, or 21.7 when gH = 100.
                Pfrictional = 0.65 * (1 - Sin(MyS.Fr(MyN))) / (1 + Sin(MyS.Fr(MyN))) * gH
                tempECHO += MySpaceS + "* frictional pressure = 0.65 * kA.rankine * gH = " & Math.Round(Pfrictional, 3) & GeneralInfo.UnitS + vbCrLf
            End If

            If MyS.Fr(MyN) > 0 And MyS.c(MyN) > 0 Then
                ' For a c-phi soil the cohesive term becomes a reduction of 2c x sqrt(Ka). With c
                ' = 10 and 30 deg it is -11.55.
                Pcohesive = -2 * MyS.c(MyN) * Sqrt((1 - Sin(MyS.Fr(MyN))) / (1 + Sin(MyS.Fr(MyN))))
            End If
            If Pcohesive > 0 Then tempECHO += MySpaceS + "* Cohesive pressure: pC = " & Math.Round(Pcohesive, 3) & GeneralInfo.UnitS & vbCrLf
            If Pfrictional > 0 Then tempECHO += MySpaceS + "* Frictional pressure: pF = " & Math.Round(Pfrictional, 3) & GeneralInfo.UnitS & vbCrLf
            ' Only the c-phi sum can fall below zero here, so it is the only one clamped.
            If Pfrictional > 0 And MyS.c(MyN) > 0 Then
                Peck = Max(Pfrictional + Pcohesive, 0)
            Else
                Peck = Pfrictional + Pcohesive
            End If
            tempECHO += MySpaceS + "* Peck pressure: P = " & Math.Round(Peck, 3) & GeneralInfo.UnitS & vbCrLf
        End If
        Ppeck = Peck
    End Function
End Module
