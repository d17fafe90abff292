' Estimates, for each construction stage and wall, a basal safety ratio and a normalized system
' stiffness. CloughEQ turns them into a predicted maximum horizontal wall displacement, optional
' correction factors scale it, and the result becomes a settlement profile beside the wall.
' Results pass through Stage fields. CLOUGH_MOD_ALLstages fills EI_Stiff, FS_Clouph, DX_Clough and
' DX_CloughP and then multiplies the factors in. STORER_SETTLEMENTS reads those values to fill the
' SETTL_ fields, and Combine_SETTLEMENTS merges the profiles of the two walls. The drawing and
' table routines read back what these steps stored.
Imports NORNETO.ModMain
Imports NORNETO.MODprojectInfo
Imports NORNETO.MODgraphs
Imports NORNETO.ModBorings
Imports NORNETO.MODsoils
Imports NORNETO.MOD_DesignSections
Imports NORNETO.MODwater
Imports NORNETO.Mod_Math

''' <summary>
''' Declares no fields of its own. Results persist in the Stage objects passed by reference, and
''' progress text goes to tempECHO and to the shared Calc_Message and MyScratch.
''' </summary>
Module MOD_BasalFS

  ''' <summary>
  ''' Returns the dimensionless stiffness EI/(S·γw·h^4), where S is the wall spacing MyW.S and h is
  ''' the largest vertical gap between consecutive active supports of wall Windex, with excavation
  ''' level as the lowest point. With no such support, h runs from the lower of the wall top and the
  ''' higher ground down to excavation level. Returns -1 when h is zero, and appends the worked
  ''' formulas to tempECHO.
  ''' </summary>
  Function Calculate_SystemStiffness(ByRef MyN As Integer, ByRef MyW As Wall, ByRef SP() As Support, ByRef ST As Stage, ByRef MyI As ProjectInformation, ByRef Windex As Integer, ByRef tempECHO As String, ByRef MySpaceS As String) As Double
    Dim Zai() As Double
    Dim NAL As Integer
    Dim Nz As Integer
    Dim tempEl As Double
    Dim i As Integer
    Dim j As Integer
    Dim MyZtop As Double
    Dim sDX As Double
    Dim mySupportSpacing As Double
    Dim EI As Double
    Dim EIbest As Double
    Dim temp1 As Double
    Dim temp2 As Double
    Dim GammaW As Double
    Dim myU As Double

    myU = 12.0#

    If MyI.UnitSystem >= 2 Then myU = MyI.ConvLD

    ' The last left-surface point and the first right-surface point meet at the wall, and the
    ' lower of their elevations is taken as excavation level. Only supports above it count.
    NAL = ST.SurfaceL.GetUpperBound(0)
    tempEl = ST.SurfaceL(NAL).Y
    tempEl = Math.Min(tempEl, ST.SurfaceR(0).Y)

    ' GetUpperBound on a Nothing array throws, so an unset support array is treated as having no
    ' supports (NAL = -1).
    Try
      NAL = SP.GetUpperBound(0)
    Catch ex As Exception
      NAL = -1
    End Try

    '---------------------------------------
    ' determine vertical spacing of supports
    Nz = -1
    MyZtop = ST.WallTopActive
    If NAL >= 0 Then
      For i = 0 To NAL
        ' A support counts only if it is active in stage MyN and attached to this wall at either
        ' its start or its end.
        If SP(i).IsActive(MyN) Then
          If SP(i).WallIndex = Windex Or SP(i).WallIndexEnd = Windex Then
            If SP(i).Z > tempEl Then
              Nz += 1
              ReDim Preserve Zai(Nz)
              Zai(Nz) = SP(i).Z
            End If
          End If
        End If
      Next i
      ' Exchange sort into descending elevation, so consecutive entries are vertically adjacent
      ' supports; supports at 6 and 10 become [10, 6].
      If Nz >= 1 Then
        For i = 0 To Nz - 1
          For j = i + 1 To Nz
            If Zai(j) > Zai(i) Then
              SwapValues(Zai(j), Zai(i))
            End If
          Next j
        Next i
      End If
    End If

    ' With no qualifying support, the top point is the lower of the active wall top and the higher
    ' ground surface, so h becomes the cantilever height.
    If Nz = -1 Then
      Nz += 1
      ReDim Preserve Zai(Nz)
      temp1 = Math.Max(ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y, ST.SurfaceR(0).Y)
      Zai(Nz) = Math.Min(MyZtop, temp1)
    End If
    ' Nz is at least 0 here, so the excavation level is always appended as the lowest point.
    If Nz >= 0 Then
      Nz += 1
      ReDim Preserve Zai(Nz)
      Zai(Nz) = tempEl
    End If

    ' sDX starts at the default 0 and takes the largest gap. Supports at 10 and 7 with excavation
    ' at 0 give gaps 3 and 7, so h = 7.
    If Nz >= 0 Then
      For i = 0 To Nz - 1
        sDX = Math.Max(sDX, Zai(i) - Zai(i + 1))
      Next i
    End If

    mySupportSpacing = 1.0#

    tempECHO &= vbCrLf
    ' GammaW is filled by reference. As the echo text shows, it holds the wall material modulus at
    ' this point, and PAR_GEN_WALL_TH returns the equivalent wall thickness used in the cube term.
    MOD_PARATIE.WINPARA_SetDefaultWallMaterial(MyW, Windex, vbNullString, GammaW, Concrete, Steel)
    temp1 = MOD_PARATIE.PAR_GEN_WALL_TH(MyW, GammaW, MyI.UnitSystem, MyI, tempECHO, MySpaceS)

    ' The modulus is rescaled before EI is formed: multiplied by 144 in unit system 1 and by ConvE
    ' in the other systems.
    If MyI.UnitSystem = 1 Then
      GammaW *= 144.0#
    Else
      GammaW *= MyI.ConvE
    End If

    ' Plate stiffness times wall spacing. For example E = 4000, S = 1, t = 2 gives 4000 × 1 × 8 /
    ' 12 ≈ 2666.7.
    EI = (GammaW * (MyW.S * temp1 ^ 3)) / 12.0#
    tempECHO &= MySpaceS & "* Calculate EI = Emat x wall spacing x wall equiv. thick^3/12 = " & Math.Round(GammaW, 3) & " x " & Math.Round(MyW.S, 3) & " x " & "(" & Math.Round(temp1, 3) & ")^3 /12 = " & Math.Round(EI, 3) & vbCrLf

    temp2 = 1.0#
    ' From here on GammaW is reused as the unit weight of water for the active unit system, which
    ' is the normalizing weight in the stiffness ratio.
    Select Case MyI.UnitSystem
      Case 1
        GammaW = 0.0624
      Case 2
        GammaW = 10.0#
      Case Is >= 3
        GammaW = 10.0# * UnitConvert(1).F / UnitConvert(MyI.UnitSystem - 1).F
    End Select

    If sDX > 0.0# Then
      ' For example EI = 2666.7, S = 1, γw = 0.0624, h = 4 gives 2666.7 / (1 × 0.0624 × 256) ≈
      ' 166.9.
      EIbest = EI / (MyW.S * GammaW * sDX ^ 4.0#)
      tempECHO &= MySpaceS & "* System stiffness = EI/(wall spacing x gamma water x H^4) = " & Math.Round(EI, 3) & "/[" & Math.Round(MyW.S, 3) & " x " & Math.Round(GammaW, 3) & " x " & Math.Round(sDX, 3) & ")^4] = " & Math.Round(EIbest, 1) & vbCrLf
    Else
      ' CloughDX stores this -1 in EI_Stiff. Draw_Clough plots only stages with EI_Stiff > 0, and
      ' CloughEQ on a negative stiffness yields NaN, which fails the PredDXP >= 0 test in
      ' CloughDX.
      EIbest = -1.0#
      tempECHO &= MySpaceS & "* System stiffness is not applicable because excavation height is zero "
    End If

    Return EIbest

  End Function

  ''' <summary>
  ''' Computes a basal ratio for a rectangular block below the excavation. It samples non-rock
  ''' points from the excavation node down to a depth equal to the excavation height and averages
  ''' cohesion plus friction times vertical stress on both wall faces. It then adds 5.7 times that
  ''' average to the excavation-side water pressure and vertical stress, and divides by the stress
  ''' on the higher-ground face. Returns 1000 with no height difference or no soil, 0 for a zero
  ''' denominator, and -1 if the stepping below cannot advance. Dbase receives the depth reached.
  ''' </summary>
  Function Calculate_BasalFSIndex(ByRef MyN As Integer,
                                  ByRef MyW As Wall,
                                  ByVal MyB As Boring,
                                  ByRef ST As Stage,
                                  ByRef STF As Stage,
                                  ByRef MyGWT As GroundWater,
                                  ByRef MyI As ProjectInformation,
                                  ByRef MySoils() As Soil,
                                  ByRef tempUserCode As General_SoilCode,
                                  ByRef DS As DesignSection,
                                  ByRef Dbase As Double,
                                  ByRef UseCustomLineMode As Boolean,
                                  ByRef tempECHO As String,
                                  ByRef MySpaceS As String) As Double

    Dim ELarr() As Double
    Dim ELsortArr() As Double
    Dim FRarr() As Double
    Dim Nmat As Integer

    Dim myFS As Double

    Dim NAL As Integer
    Dim tempEL As Double
    Dim tbaseEL As Double
    Dim tempHbase As Double
    Dim tempDir As Integer

    Dim MyT As Double
    Dim SVEincrement As Double
    Dim tempSve As Double
    Dim tempAVG As Double
    Dim tempSv As Double
    Dim tempZeta As Double
    Dim temp1 As Double
    Dim ELtemp As Double
    Dim QP As Double

    Dim MyC As Double

    Dim W2 As Double
    Dim W3 As Double

    Dim ELindex As Integer
    Dim i As Integer

    Dim tempSOIL As Soil

    ' Regenerates the equivalent boring at the wall X before any SoilAt_XYZ lookup below, so the
    ' soil sampling follows the custom layer lines.
    If UseCustomLineMode Then
      DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, MyW.X, DS, MyB, MySoils)
    End If

    ' myFS starts at -1, the value returned if the stepping guard jumps straight to 2121. Nmat =
    ' -1 means no soil sample has been taken yet.
    myFS = -1.0#
    ELindex = 1
    Nmat = -1
    ' MyT is the water level used on the wall's X face and QP the level used on the far face. A
    ' custom water surface replaces both with its elevation at the wall X and at the first
    ' right-surface X.
    MyT = MyGWT.Z(MyN)
    QP = MyGWT.Zexc(MyN)

    ' Any failure while reading the custom surface is swallowed, which keeps the stage's plain
    ' water levels.
    Try
      If MyGWT.UseCustomSurface(MyN) Then
        MyT = MyGWT.CustomSurface(MyN).Y_Surface(MyW.X)
        QP = MyGWT.CustomSurface(MyN).Y_Surface(ST.SurfaceR(0).X)
      End If
    Catch ex As Exception
    End Try

    '------------------------------------------
    ' basal considerations for rectangular failure block
    ' find EL base, H base
    NAL = ST.SurfaceL.GetUpperBound(0)
    ' tbaseEL and tempEL are the higher and lower ground levels at the wall. Their difference
    ' tempHbase is the excavation height, which also sets the depth of the block.
    tbaseEL = Math.Max(ST.SurfaceL(NAL).Y, ST.SurfaceR(0).Y)
    tempEL = Math.Min(ST.SurfaceL(NAL).Y, ST.SurfaceR(0).Y)
    tempHbase = tbaseEL - tempEL

    ' Equal ground levels mean there is no excavation; that case is handled at the end with FS =
    ' 1000.
    If tempHbase > 0.0# Then

      ' direction of search
      If ST.SurfaceL(NAL).Y > ST.SurfaceR(0).Y Then
        ' Left ground higher gives -1 and right ground higher gives 1. The sign later picks which
        ' face supplies the numerator pressures and which face supplies the denominator stress.
        tempDir = -1
      ElseIf ST.SurfaceL(NAL).Y < ST.SurfaceR(0).Y Then
        tempDir = 1
      End If

      ' Walks the wall nodes downward from the excavation node. temp1 is the depth of the current
      ' node below the excavation node.
      For ELindex = MyW.iExc(MyN) To MyW.Nd
        temp1 = MyW.EL(MyW.iExc(MyN)) - MyW.EL(ELindex)
        ' Soil is sampled at the wall X at each node's elevation, to test whether the point is
        ' rock.
        tempSOIL = SoilAt_XYZ(MyN, MyW.X, MyW.EL(ELindex), ST, MyB, MyW, MySoils, tempUserCode, False, DS, False, False, False)

        ' only soil (not rock) contributes to the failure block
        If Not tempSOIL.IsRock Then
          ' The three arrays grow together, so index k of ELsortArr, FRarr and ELarr describes the
          ' same point.
          Nmat += 1
          ReDim Preserve ELsortArr(Nmat)
          ReDim Preserve FRarr(Nmat)
          ReDim Preserve ELarr(Nmat)

          ' On wall nodes, cohesion and friction come from the node's spring data for stage MyN,
          ' not from the soil record.
          ELsortArr(Nmat) = MyW.SpLI(ELindex).c(MyN)
          FRarr(Nmat) = MyW.SpLI(ELindex).Fr(MyN)
          ELarr(Nmat) = MyW.EL(ELindex)

        Else
          ' Rock at the excavation node with nothing collected means no soil block can form. FS is
          ' set to 1000 and all further work is skipped.
          If temp1 = 0.0# Then
            If ELsortArr Is Nothing Then
              myFS = 1000.0#
              GoTo 2121
            End If
          End If
          ' Rock found deeper ends the sampling, and the soil points already collected still
          ' define the block.
          Exit For
        End If

        ' Sampling stops once the depth reaches the excavation height, and the node that reaches
        ' it is still included.
        If temp1 >= tempHbase Then
          Exit For
        End If

      Next ELindex

      ' temp1 holds the depth reached, whether the loop stopped at the target depth, at rock, or
      ' at the wall toe.
      Dbase = temp1

      ' When the depth reached is short of the excavation height, sampling continues below that
      ' point with the spacing of the two deepest wall nodes as the step.
      If temp1 < tempHbase Then
        tempEL = MyW.EL(MyW.Nd - 1) - MyW.EL(MyW.Nd)
        Do Until temp1 >= tempHbase

          ' A zero or negative step cannot advance the depth, so the function leaves with FS still
          ' at -1.
          If tempEL <= 0 Then
            GoTo 2121
          End If

          temp1 += tempEL
          ELtemp = MyW.EL(MyW.iExc(MyN)) - temp1

          ' These stepped points take cohesion and friction from the soil record rather than from
          ' wall springs.
          tempSOIL = SoilAt_XYZ(MyN, MyW.X, ELtemp, ST, MyB, MyW, MySoils, tempUserCode, False, DS, False, False, False)

          If Not tempSOIL.IsRock Then
            Nmat += 1
            ReDim Preserve ELsortArr(Nmat)
            ReDim Preserve FRarr(Nmat)
            ReDim Preserve ELarr(Nmat)
            ' Cohesion is converted by unit system: divided by 1000 in system 1 and multiplied by
            ' ConvC in systems 2 and up. A unit code below 1 leaves the new entry at 0.
            If MyI.UnitSystem = 1 Then
              ELsortArr(Nmat) = tempSOIL.c / 1000.0#
            ElseIf MyI.UnitSystem >= 2 Then
              ELsortArr(Nmat) = tempSOIL.c * MyI.ConvC
            End If
            ' The friction angle is stored in radians because Math.Tan is applied to FRarr below.
            FRarr(Nmat) = tempSOIL.FR * Math.PI / 180.0#
            ELarr(Nmat) = ELtemp

          Else

            ' Rock ends the extension at once, and temp1 stays at the depth of the rock point.
            GoTo 2120

          End If

        Loop
        ' After a normal loop exit the last step has crossed the target depth, so one step is
        ' taken back before Dbase is recorded.
        temp1 -= tempEL
      End If

2120:
      Dbase = temp1

      If Nmat >= 0 Then
        '--------------------------------------
        ' rectangular failure block
        ' find water pressure & SV at base
        temp1 = 0.0#
        tempSve = 0.0#
        SVEincrement = 0.0#
        ' With more than one sample, the first one is left out of the average.
        If Nmat = 0 Then
          ELindex = 0
        Else
          ELindex = 1
        End If
        ' tempAVG below is the mean, over the samples used, of cohesion plus the averaged friction
        ' term. For example, two samples with c = 0.5 and 0.7 that each add 0.75 of friction give
        ' (1.2 + 1.5) / 2 = 1.35.
        For i = ELindex To Nmat
          temp1 += ELsortArr(i)
          ' Pore pressure at the sample point on the wall's X face, passed to SVE together with
          ' that face's water level.
          W2 = Water_UatXYZ(MyN, MyGWT, MyW, ST, STF, MyW.X, ELarr(i), 0.0#, MyI.UnitSystem, MyI, DS)
          MyC = MyW.X
          W3 = ELarr(i)
          tempZeta = MyT

          tempSve = SVE(MyN, MyC, W3, tempZeta, W2, ST, MyB, MyW,
                    True, MyI.UnitSystem, MySoils, DS,
                    True, False, tempUserCode, True)

          ' Each face adds half of its SVE value times tan φ, so the pair contributes the mean of
          ' the two faces.
          SVEincrement += 0.5 * tempSve * Math.Tan(FRarr(i))

          '--- second part of soil wedge above base FOR RIGHT WALL
          W2 = Water_UatXYZ(MyN, MyGWT, MyW, ST, STF, MyW.X + MyW.W, ELarr(i), 0.0#, MyI.UnitSystem, MyI, DS)
          ' The same term on the far face at X + W, using the water level QP.
          tempSve = SVE(MyN, MyW.X + MyW.W, ELarr(i), QP, W2, ST, MyB, MyW,
                    True, MyI.UnitSystem, MySoils, DS,
                    True, False, tempUserCode, True)

          SVEincrement += 0.5 * tempSve * Math.Tan(FRarr(i))

          '--- end of second part
        Next i
        ' end of critical SVE effects
        '----------------------------

        tempAVG = (temp1 + SVEincrement) / (Nmat + 1 - ELindex)

      Else
        ' With no sample, FS is set to 0 here, but the next test then replaces it with 1000.
        myFS = 0.0#
      End If

      If Nmat = -1 Then
        myFS = 1000.0#
      Else

        ' The denominator is SVE at the first sample's elevation on the higher-ground face, with a
        ' water argument of 0. The numerator pressures are read at the excavation node on the
        ' opposite face.
        If tempDir = -1 Then
          ' left wall
          W3 = 0.0#
          ' determine gamma
          tempSve = SVE(MyN, MyW.X, ELarr(0), MyT, W3, ST, MyB, MyW,
                    True, MyI.UnitSystem, MySoils, DS,
                    True, False, tempUserCode, True)

          temp1 = MyW.WpresR(MyW.iExc(MyN), MyN)
          tempSv = MyW.SvR(MyW.iExc(MyN), MyN)

        ElseIf tempDir = 1 Then
          ' right wall
          W3 = 0.0#

          ' determine gamma
          tempSve = SVE(MyN, MyW.X + MyW.W, ELarr(0), QP, W3, ST, MyB, MyW,
                    True, MyI.UnitSystem, MySoils, DS,
                    True, False, tempUserCode, True)

          temp1 = MyW.WpresL(MyW.iExc(MyN), MyN)
          tempSv = MyW.SvL(MyW.iExc(MyN), MyN)

        End If
        ' When the first water definition marks a lining for this stage, the excavation-side water
        ' pressure is dropped from the numerator.
        If DS.Water(0).UseLining(MyN) Then temp1 = 0.0#

        ' A zero denominator returns 0 instead of dividing.
        If tempSve = 0.0# Then
          myFS = 0.0#
        Else
          ' For example tempAVG = 1.35, water 0.3, vertical stress 0.4 and denominator 1.8 give
          ' (7.695 + 0.3 + 0.4) / 1.8 ≈ 4.66.
          myFS = (5.7 * tempAVG + temp1 + tempSv) / tempSve
        End If
      End If
    Else

      ' With no height difference there is no basal mechanism, reported as FS = 1000.
      myFS = 1000.0#

    End If

    '------------------------------------------
2121:
    ' Every path reaches this line, including the jumps to 2121, so the echo always records the
    ' returned value.
    tempECHO &= MySpaceS & "* Basal Factor of Safety: FS= " & Math.Round(myFS, 3) & vbCrLf

    Return myFS

  End Function

  ''' <summary>
  ''' Runs the full displacement prediction for one stage: system stiffness, then the basal index
  ''' (optionally replaced by the slope-stability FS), then CloughEQ, storing EI_Stiff and FS_Clouph
  ''' on ST along the way. MyDXP receives the percentage of excavation height and MyDX the length.
  ''' Both stay at -1 and the result is False on any failure.
  ''' </summary>
  Function CloughDX(ByVal MyN As Integer,
                    ByRef MyW As Wall,
                    ByRef MyB As Boring,
                    ByRef ST As Stage,
                    ByRef STF As Stage,
                    ByRef MyGWT As GroundWater,
                    ByRef MySP() As Support,
                    ByRef myI As ProjectInformation,
                    ByRef MyDX As Double,
                    ByRef MyDXP As Double,
                    ByRef Windex As Integer,
                    ByRef MySoils() As Soil,
                    ByRef tempUserCode As General_SoilCode,
                    ByRef DS As DesignSection,
                    ByRef UseCustomLineMode As Boolean,
                    ByRef tempECHO As String,
                    ByRef MySpaceS As String) As Boolean

    '<DESC> Calculate system stiffness EI.sys based on an estimated wall EI and support spacing. Then using the basal factor of Safety estimate horizonal predicted wall displacement with the Clough Dx method. </DESC>

    Dim EIsys As Double
    Dim tempFS As Double
    Dim tempH As Double
    Dim PredDXP As Double
    Dim Dbase As Double

    ' Outputs are set to failure values first, so every early Exit Function leaves them at -1 and
    ' returns False.
    CloughDX = False

    MyDX = (-1.0#)
    MyDXP = (-1.0#)

    Try
      EIsys = Calculate_SystemStiffness(MyN, MyW, MySP, ST, myI, Windex, tempECHO, MySpaceS)
      tempECHO &= vbCrLf
      ' EI_Stiff is stored even if a later step fails, and it may be -1 when h was zero.
      ST.EI_Stiff = EIsys
    Catch ex As Exception
      Exit Function
    End Try

    Try
      ' The basal index reaches CloughEQ through FS_Clouph. It is not written to FS_BasalStability
      ' here.
      tempFS = Calculate_BasalFSIndex(MyN, MyW, MyB, ST, STF, MyGWT, myI, MySoils, tempUserCode, DS, Dbase, UseCustomLineMode, tempECHO, MySpaceS)
    Catch ex As Exception
      Exit Function
    End Try

    ' When the design section asks for it and slope stability has been run for this stage, its
    ' rotational FS replaces the basal index.
    If DS.UseSlopeFSforClough Then
      If DS.Stages(MyN).SlopeStabIsCalculated Then
        Try
          'use slope stability FS for Clough basal FS
          tempH = DS.Stages(MyN).SLPcrit.FSrot
          tempECHO &= MySpaceS & "* User has selected to use the slope stability safety factor for Clough method, with FS= " & Math.Round(tempH, 3) & vbCrLf

          tempFS = tempH

        Catch ex As Exception
          ' If the slope result cannot be read, 0.2 is used. Because CloughEQ scales by FS^-1.7,
          ' this gives about 15 times the FS = 1 displacement.
          tempFS = 0.2
        End Try
      End If
    End If
    tempECHO &= vbCrLf
    ST.FS_Clouph = tempFS

    Dim NAL As Integer
    Dim tempEl As Double
    Dim tbaseEL As Double
    Dim tempHbase As Double

    ' The excavation height H, the same ground-level difference used for the basal block, converts
    ' the percentage into a length.
    NAL = ST.SurfaceL.GetUpperBound(0)
    tbaseEL = Math.Max(ST.SurfaceL(NAL).Y, ST.SurfaceR(0).Y)
    tempEl = Math.Min(ST.SurfaceL(NAL).Y, ST.SurfaceR(0).Y)
    tempHbase = tbaseEL - tempEl

    Try
      PredDXP = CloughEQ(EIsys, tempFS)
      tempECHO &= MySpaceS & "* From Clough chart (with back figured equations), max horizontal predicted displacement= " & Math.Round(PredDXP, 2) & "% of excavation height." & vbCrLf
      ' A negative or NaN percentage, such as one produced by a negative stiffness, fails this
      ' test and leaves the outputs at -1 with a False result.
      If PredDXP >= 0.0# Then

        ' For example, stiffness 166.9 and FS 1.4 give about 0.597 %. With H = 6 the displacement
        ' is 0.597 × 6 / 100 ≈ 0.036 length units.
        MyDX = (PredDXP * tempHbase) / 100.0#
        MyDXP = PredDXP

        CloughDX = True
        tempECHO &= MySpaceS & "* Thus max horizontal predicted displacement dx.max= " & Math.Round(MyDX, 4) & " " & GeneralInfo.UnitL & " = " & Math.Round(MyDX * GeneralInfo.ConvLD, 2) & " " & GeneralInfo.UnitD & vbCrLf
      End If
    Catch ex As Exception
      tempECHO &= MySpaceS & "* Clough equation not applicable or other error." & vbCrLf
      CloughDX = False
    End Try
  End Function

  ''' <summary>
  ''' Fitted maximum horizontal displacement, as a percentage of excavation height: (8.5 /
  ''' √stiffness + 0.4) × FS^-1.7. The value falls as either input rises and tends to 0.4 × FS^-1.7
  ''' for a very stiff system. A zero stiffness gives infinity and a negative one gives NaN.
  ''' </summary>
  Function CloughEQ(ByRef MySS As Double, ByRef MyFS As Double) As Double
    ' EQ (5.5, pg. 139)
    Dim Variance As Double
    Dim Value As Double

    Variance = 0.22
    ' For example, stiffness 100 and FS 1 give 8.5 / 10 + 0.4 = 1.25 %. FS 2 multiplies that by
    ' 2^-1.7 ≈ 0.308, giving about 0.385 %.
    Value = (8.5 * (MySS ^ -0.5) + 0.4) * (MyFS ^ -1.7)

    Return Value

  End Function

  ''' <summary>
  ''' Wraps CloughDX for one stage and stores its outputs on ST. Clough_IsCalculated gets the result
  ''' flag, DX_CloughP the percentage, and DX_Clough the displacement converted from length to
  ''' displacement units. Both values are -1 on failure or exception.
  ''' </summary>
  Sub Calculate_CloughDX(ByRef MyN As Integer,
                         ByRef MyW As Wall,
                         ByRef ST As Stage,
                         ByRef STF As Stage,
                         ByRef myGWT As GroundWater,
                         ByRef MyB As Boring,
                         ByRef SP() As Support,
                         ByRef myI As ProjectInformation,
                         ByRef Windex As Integer,
                         ByRef MySoils() As Soil,
                         ByRef tempUserCode As General_SoilCode,
                         ByRef DS As DesignSection,
                         ByRef UseCustomLineMode As Boolean,
                         ByRef tempECHO As String,
                         ByRef MySpaceS As String)

    Dim tempH As Double
    Dim tempHp As Double
    Dim tempBool As Boolean

    tempBool = False
    Try
      tempBool = CloughDX(MyN, MyW, MyB, ST, STF, myGWT, SP, myI, tempH, tempHp, Windex, MySoils, tempUserCode, DS, UseCustomLineMode, tempECHO, MySpaceS)
      ST.Clough_IsCalculated = tempBool
      If tempBool Then
        ST.DX_CloughP = tempHp
        ' Length to displacement units: times 12 in unit system 1 and times ConvLD in systems 2
        ' and up. Other codes keep the length value.
        If myI.UnitSystem = 1 Then
          tempH = tempH * 12.0#
        ElseIf myI.UnitSystem >= 2 Then
          tempH *= myI.ConvLD
        End If
        ST.DX_Clough = tempH
      Else
        ST.DX_CloughP = -1.0#
        ST.DX_Clough = -1.0#
      End If
    Catch ex As Exception
      ST.Clough_IsCalculated = False
      ST.DX_Clough = -1.0#
      ST.DX_CloughP = -1.0#
    End Try

  End Sub

  ''' <summary>
  ''' Plots each stage's predicted displacement against system stiffness on a logarithmic X axis,
  ''' optionally with axes and reference curves for FS 1.1, 1.4 and 2.0, and labels each point with
  ''' its FS. DrawDXP selects the percentage of excavation height; otherwise absolute displacement
  ''' is plotted, and reference curves are converted using the largest excavation height of all
  ''' stages. Nothing is drawn when no stage qualifies.
  ''' </summary>
  Sub Draw_Clough(ByRef g As Graphics, ByVal MyXo As Integer, ByVal MyYo As Integer, ByRef mywidth As Integer, ByRef myheight As Integer, ByRef ST() As Stage,
                    ByRef MyI As ProjectInformation, ByRef DrawDXP As Boolean, Optional ByRef GR1 As GraphSetting = Nothing, Optional ByRef DrawMyAxes As Boolean = True, Optional ByRef myBackCol As Color = Nothing,
                    Optional ByRef MyInfo As ProjectInformation = Nothing, Optional MyFontTitle As Font = Nothing, Optional MyFont As Font = Nothing)

    ' This subroutine draws
    ' predicted displacements vs system stiffness

    Dim Nst As Integer
    Dim i As Integer

    Dim MyDS As DataSeriesSettings
    Dim temp1 As Double

    Dim tempScaleX As Double
    Dim tempScaleY As Double
    ' The scales are read once here and used for all the position arithmetic below.
    tempScaleX = GR1.ScaleX
    tempScaleY = GR1.ScaleY

    Dim MyDX() As Double
    Dim MyDXp() As Double
    Dim MyEI() As Double
    Dim MyFS() As Double

    'find max sums
    Dim tempSum1 As Double
    Dim nEsystem As Integer

    Dim tel As Integer

    Dim mypen As Pen
    Dim MyBrush As Brush
    Dim tempSTR As String
    Dim tempY As Integer
    Dim tempX As Integer

    Dim MaxH As Double = 0.0#
    ' MaxH is the largest excavation height over all stages. It turns reference-curve percentages
    ' into displacements.
    For Nst = 0 To ST.GetUpperBound(0)
      tel = ST(Nst).SurfaceL.GetUpperBound(0)
      MaxH = Math.Max(MaxH, Math.Abs(ST(Nst).SurfaceL(tel).Y - ST(Nst).SurfaceR(0).Y))
    Next

    nEsystem = -1
    ' Only stages that requested and completed the calculation with a positive stiffness are
    ' plotted, and the four arrays stay index-aligned.
    For Nst = 0 To ST.GetUpperBound(0)
      If ST(Nst).Clough_Calculate Then
        If ST(Nst).Clough_IsCalculated Then
          If ST(Nst).EI_Stiff > 0.0# Then
            nEsystem += 1
            ReDim Preserve MyDX(nEsystem)
            ReDim Preserve MyDXp(nEsystem)
            ReDim Preserve MyEI(nEsystem)
            ReDim Preserve MyFS(nEsystem)
            MyDX(nEsystem) = ST(Nst).DX_Clough
            MyDXp(nEsystem) = ST(Nst).DX_CloughP
            MyEI(nEsystem) = ST(Nst).EI_Stiff
            MyFS(nEsystem) = ST(Nst).FS_Clouph
          End If
        End If
      End If
    Next

    If nEsystem >= 0 Then
      With MyDS
        .Title = "Clough Dx"
        DefaultSingleDataSeriesSettings(MyDS, Color.Black)
        .UseLine = False
        .ForeColor = Color.Black
        .BackColor = myBackCol
        .ShowXvalues = True
        .ShowYvalues = True
        .UseBackColor = True
        .MarkSize = 10
      End With

      If DrawMyAxes Then

        ' The properties set below override whatever this default setup call put in GR1.
        DefaultSlurryFSGraphSettings(GR1, 0, nEsystem)

        With GR1
          .Xtitle = "System Stiffness"

          ' Stiffness values span several decades, so the X axis is logarithmic.
          .LogScaleX = True
          .ReverseY = True
          .UseMinorGridY = False

          ' First scale the X-axis, then the Y-axis
          temp1 = MyEI(0)
          ' The maxima of stiffness and of the chosen displacement measure set the axis ranges.
          If DrawDXP Then
            tempSum1 = MyDXp(0)
          Else
            tempSum1 = MyDX(0)
          End If

          For Nst = 0 To nEsystem
            temp1 = Math.Max(temp1, MyEI(Nst))
            If DrawDXP Then
              tempSum1 = Math.Max(tempSum1, MyDXp(Nst))
            Else
              tempSum1 = Math.Max(MyDX(Nst), tempSum1)
            End If
          Next

          .Xmax = temp1
          .Xmin = 0.0#
          .Ymin = 0.0#

          If DrawDXP Then
            ' The Y top is the next whole percent above the largest value and at least 1. A
            ' maximum of 0.6 gives 1, and 2.3 gives 3.
            .Ymax = Int(tempSum1 / 1.0#) * 1.0# + 1.0#
            .Ymax = Math.Max(.Ymax, 1.0#)
            .Ytitle = "Dx/H (%)"

            ' Grid spacing follows the top: 0.1/0.05 for tops up to 2 and at exactly 5, 1/0.2
            ' strictly between 2 and 5, and 1/0.5 above 5.
            .MajorGridY = 0.1
            .MinorGridY = 0.05
            If .Ymax > 5.0# Then
              .MajorGridY = 1.0#
              .MinorGridY = 0.5
            End If

            If .Ymax < 5.0# And .Ymax > 2.0# Then
              .MajorGridY = 1.0#
              .MinorGridY = 0.2
            End If

          Else

            ' The absolute-displacement grid depends on the unit system: 1/0.25 (5/1 above 10) in
            ' system 1, and 2/0.5 (10/2 above 20) in systems 2 and up.
            Select Case MyInfo.UnitSystem
              Case 1
                .Ytitle = "dx (in)"
                .MajorGridY = 1.0#
                .MinorGridY = 0.25
                If tempSum1 > 10.0# Then
                  .MajorGridY = 5.0#
                  .MinorGridY = 1.0#
                End If
              Case Is >= 2
                .Ytitle = "dx (" & MyI.UnitD & ")"
                .MajorGridY = 2.0#
                .MinorGridY = 0.5
                If tempSum1 > 20.0# Then
                  .MajorGridY = 10.0#
                  .MinorGridY = 2.0#
                End If
            End Select
            ' The top rounds up to the next major grid line. A maximum of 3.3 with a major grid of
            ' 1 gives 4.
            .Ymax = Int(tempSum1 / GR1.MajorGridY) * GR1.MajorGridY + GR1.MajorGridY

          End If

          .Ymin = 0.0#

          .MajorGridPenX = Pens.Black
          .MinorGridPenX = Pens.Gray

          .MinorGridPenY = Pens.Gray
          .MajorGridPenY = Pens.Black

          .UseMajorGridX = True
          .UseMinorGridX = True
          .UseMajorGridY = True
          .UseMinorGridY = False
          .UseAutoScaleX = True
          .UseAutoScaleY = True
          .ReverseY = True

          .YaxisPen = Pens.Black
          .XaxisPen = Pens.Black
          If DrawDXP = False Then
            .UseMinorGridY = True
          End If

          ' The X axis runs from 10 to at least 10000, whatever the data minimum.
          .Xmax = Math.Max(.Xmax, 10000.0#)
          .Xmin = 10.0#

          DrawAxes_Xlog(g, tempScaleX, tempScaleY, MyXo, MyYo, GR1, mywidth, myheight, 40, 120)

        End With
      End If

      MyBrush = New SolidBrush(Color.Black)
      mypen = New Pen(Color.Black)
      tempSTR = "Predicted Displacements vs System Stiffness (Clough 1989)"
      DrawStringRectangle(g, tempSTR, MyXo, 0, 25, mywidth - MyXo - 40, 0, 0, False, MyFontTitle, MyBrush, mypen)
      mypen.Dispose()

      If DrawMyAxes Then

        Try
          ' Each reference curve and its label sit in a separate Try, so a failure in one does not
          ' stop the others.
          DrawCloughFS(g, mywidth, myheight, GR1, 1.1, MyI, MaxH, DrawDXP, MyXo, MyYo, 40, 120, MyFont)
          tempSTR = "FS= 1.1"
          ' The label X is the right end of the axis less 60 pixels, found as the number of
          ' decades between Xmin and Xmax times the X scale; 10 to 10000 is 3 decades.
          tempX = MyXo + (Math.Log(GR1.Xmax, 10.0#) - Math.Log(GR1.Xmin, 10.0#)) * tempScaleX - 60.0#
          ' The label sits at the curve's value at Xmax, converted the same way DrawCloughFS
          ' converts its points.
          temp1 = CloughEQ(GR1.Xmax, 1.1)
          If Not DrawDXP Then
            temp1 *= MaxH / 100.0#
            If MyI.UnitSystem = 1 Then
              temp1 *= 12.0#
            ElseIf MyI.UnitSystem >= 2 Then
              temp1 *= MyI.ConvLD
            End If
          End If
          tempY = MyYo + (GR1.Ymax - temp1) * tempScaleY - 28.0#
          ' A label whose curve value lies outside the Y range is not drawn.
          If (temp1 <= GR1.Ymax) And (temp1 >= GR1.Ymin) Then
            g.DrawString(tempSTR, MyFont, MyBrush, tempX, tempY)
          End If

        Catch ex As Exception

        End Try

        Try

          DrawCloughFS(g, mywidth, myheight, GR1, 1.4, MyI, MaxH, DrawDXP, MyXo, MyYo, 40, 120, MyFont)

          tempSTR = "FS= 1.4"
          tempX = MyXo + (Math.Log(GR1.Xmax, 10.0#) - Math.Log(GR1.Xmin, 10.0#)) * tempScaleX - 60.0#
          temp1 = CloughEQ(GR1.Xmax, 1.4)
          If Not DrawDXP Then
            temp1 *= MaxH / 100.0#
            If MyI.UnitSystem = 1 Then
              temp1 *= 12.0#
            ElseIf MyI.UnitSystem >= 2 Then
              temp1 *= MyI.ConvLD
            End If
          End If
          tempY = MyYo + (GR1.Ymax - temp1) * tempScaleY - 20.0#
          If (temp1 <= GR1.Ymax) And (temp1 >= GR1.Ymin) Then
            g.DrawString(tempSTR, MyFont, MyBrush, tempX, tempY)
          End If
        Catch ex As Exception

        End Try

        Try
          DrawCloughFS(g, mywidth, myheight, GR1, 2.0#, MyI, MaxH, DrawDXP, MyXo, MyYo, 40, 120, MyFont)
          tempSTR = "FS= 2.0"
          tempX = MyXo + (Math.Log(GR1.Xmax, 10.0#) - Math.Log(GR1.Xmin, 10.0#)) * tempScaleX - 60.0#
          temp1 = CloughEQ(GR1.Xmax, 2.0#)

          If Not DrawDXP Then
            temp1 *= MaxH / 100.0#
            If MyI.UnitSystem = 1 Then
              temp1 *= 12.0#
            ElseIf MyI.UnitSystem >= 2 Then
              temp1 *= MyI.ConvLD
            End If
          End If
          tempY = MyYo + (GR1.Ymax - temp1) * tempScaleY - 19.0#
          If (temp1 <= GR1.Ymax) And (temp1 >= GR1.Ymin) Then
            g.DrawString(tempSTR, MyFont, MyBrush, tempX, tempY)
          End If
        Catch ex As Exception

        End Try

      End If

      Try
        MyDS.MyPen.Color = Color.Red
        If DrawDXP Then
          ' Points are drawn in red with no connecting line: X is stiffness and Y is the chosen
          ' displacement measure.
          DrawDataSeriesGR(g, mywidth, myheight, MyXo, MyYo, MyDS, GR1, MyEI, MyDXp, nEsystem, 40, 120, MyFont)
        Else
          DrawDataSeriesGR(g, mywidth, myheight, MyXo, MyYo, MyDS, GR1, MyEI, MyDX, nEsystem, 40, 120, MyFont)
        End If
      Catch ex As Exception

      End Try

      Try
        ' A new bold font replaces the one passed in, for the point labels.
        MyFont = New Font("Arial", 10, FontStyle.Bold)
        For Nst = 0 To nEsystem
          tempSTR = "FS= 2.0"

          ' Each FS label is placed 80 pixels left of its point on the log axis and 10 pixels
          ' above it.
          tempX = MyXo + (Math.Log(MyEI(Nst), 10) - Math.Log(GR1.Xmin, 10.0#)) * tempScaleX - 80

          If Not DrawDXP Then
            temp1 = MyDX(Nst)
          Else
            temp1 = MyDXp(Nst)
          End If

          tempSTR = "FS= " & Math.Round(MyFS(Nst), 3)

          MyBrush.Dispose()
          MyBrush = New SolidBrush(Color.Red)

          tempY = MyYo + (GR1.Ymax - temp1) * tempScaleY - 10
          If (temp1 <= GR1.Ymax) And (temp1 >= GR1.Ymin) Then
            g.DrawString(tempSTR, MyFont, MyBrush, tempX, tempY)
          End If

        Next
      Catch ex As Exception

      End Try
      MyBrush.Dispose()

    End If

  End Sub

  ''' <summary>
  ''' Draws one CloughEQ reference curve at factor of safety FS across the current X range. Y is in
  ''' percent when DrawDXP is set; otherwise it is converted to displacement with excavation height
  ''' Htemp. Points are generated at 1 to 9 times each power of ten from 10 upward, and only those
  ''' inside the Y range are kept. At least two points are needed to draw.
  ''' </summary>
  Sub DrawCloughFS(ByRef g As Graphics, ByRef MyWidth As Integer, ByRef MyHeight As Integer, ByRef MyG As GraphSetting, ByRef FS As Double, ByRef MyI As ProjectInformation, ByRef Htemp As Double, ByRef DrawDXP As Boolean, ByRef MyXo As Integer, ByRef MyYo As Integer, ByRef Xsp As Integer, ByRef Ysp As Integer, ByRef MyFont As Font)
    Dim tempX() As Double
    Dim tempY() As Double
    Dim MyDS As DataSeriesSettings
    Dim FACTOR As Double
    Dim XX As Double
    Dim YY As Double
    Dim i As Integer
    Dim zeroCOUNTER As Integer
    Dim ix As Integer
    Dim inpMAX As Double

    inpMAX = 10.0#
    FACTOR = 1.0#

    ' Percentage to displacement: divide by 100 and multiply by H, then multiply by 12 in unit
    ' system 1 or by ConvLD in systems 2 and up.
    If Not DrawDXP Then
      FACTOR = (Htemp) / 100.0#
      If MyI.UnitSystem = 1 Then
        FACTOR *= 12.0#
      ElseIf MyI.UnitSystem >= 2 Then
        FACTOR *= MyI.ConvLD
      End If
    End If

    zeroCOUNTER = -1

    XX = 10.0#
    inpMAX = 10.0#
    ix = 1

    ' For the percentage plot with a top of exactly 1, the FS 1.4 and FS 1.1 curves get one extra
    ' point that skips the range check. Their regular sweep then starts later, at 50 for FS 1.4
    ' and at 300 for FS 1.1.
    If DrawDXP Then
      Select Case FS

        Case 1.4
          If MyG.Ymax = 1.0# Then
            zeroCOUNTER += 1
            ' At X = 43 the FS 1.4 curve is about 0.96 %, just inside the top of 1.
            XX = 43.0#
            YY = CloughEQ(XX, FS) * FACTOR
            ReDim Preserve tempY(zeroCOUNTER)
            ReDim Preserve tempX(zeroCOUNTER)
            tempX(zeroCOUNTER) = XX
            tempY(zeroCOUNTER) = YY

            XX = 50.0#

            inpMAX = 10.0#
            ix = 5
          End If

        Case 1.1
          If MyG.Ymax = 1.0# Then

            zeroCOUNTER += 1
            ' At X = 202 the FS 1.1 curve is about 0.85 %.
            XX = 202.0#
            YY = CloughEQ(XX, FS) * FACTOR
            ReDim Preserve tempY(zeroCOUNTER)
            ReDim Preserve tempX(zeroCOUNTER)
            tempX(zeroCOUNTER) = XX
            tempY(zeroCOUNTER) = YY

            XX = 300.0#

            inpMAX = 100.0#
            ix = 3
          End If
      End Select

    End If
    ' inpMAX is the step within the current decade and ix the first multiplier. The sweep gives
    ' 10, 20, …, 90, then 100, 200, …, 900, and so on until X passes Xmax.
    Do While XX <= MyG.Xmax
      For i = ix To 9
        If XX > MyG.Xmax Then
          GoTo 1201
        End If

        ' Points outside the Y range are dropped, not clipped.
        YY = CloughEQ(XX, FS) * FACTOR
        If (YY <= MyG.Ymax) And (YY >= MyG.Ymin) Then
          zeroCOUNTER += 1
          ReDim Preserve tempY(zeroCOUNTER)
          ReDim Preserve tempX(zeroCOUNTER)
          tempX(zeroCOUNTER) = XX
          tempY(zeroCOUNTER) = YY
        End If

        XX += inpMAX
      Next i
      inpMAX *= 10.0#
      ix = 1
    Loop
1201:

    Try
      ' zeroCOUNTER ≥ 1 means at least two points, the minimum for a line.
      If zeroCOUNTER >= 1 Then
        DefaultSingleDataSeriesSettings(MyDS, Color.Black)
        MyDS.Title = "FS " & Math.Round(FS, 2)

        MyDS.MarkStyle = 0
        MyDS.ForeColor = Color.Black
        MyDS.UseBackColor = False
        DrawDataSeriesGR(g, MyWidth, MyHeight, MyXo, MyYo, MyDS, MyG, tempX, tempY, zeroCOUNTER, Xsp, Ysp, MyFont)

      End If
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' Builds and draws a seven-row summary table. It shows the smallest basal FS over all stages,
  ''' plus the stages with the largest predicted displacement and the largest displacement
  ''' percentage, each with its stiffness and FS. Rows keep "N/C" when no stage qualifies.
  ''' </summary>
  Sub DrawBasalFSsummary(ByRef g As Graphics, ByRef MyXo As Integer, ByRef MyYo As Integer, ByRef ST() As Stage, ByRef MyI As ProjectInformation, ByVal tempTittlADD As String, MyFontTitle As Font, MyFontCells As Font)

    Dim i As Integer
    Dim tmin As Double
    Dim Nmin As Integer
    Dim MaxDx As Double
    Dim MaxDxStage As Integer
    Dim MaxDXHstage As Integer
    Dim tempS(,) As String
    Dim tempDXP As Double
    Dim Stiff1 As Double
    Dim Stiff2 As Double
    Dim fs1 As Double
    Dim fs2 As Double

    ' Starting values: tmin is very large, so any calculated FS replaces it. MaxDx starts at 0, so
    ' only positive displacements are picked. tempDXP starts at -1, so any percentage above -1 is
    ' picked.
    tmin = 1.0E+10
    Nmin = (-1)
    MaxDx = 0.0#
    MaxDxStage = (-1)
    Stiff1 = (-1.0#)
    tempDXP = (-1.0#)
    MaxDXHstage = (-1)
    Stiff2 = (-1.0#)
    fs1 = (-1.0#)
    fs2 = (-1.0#)

    For i = 0 To ST.GetUpperBound(0)

      ' Only stages flagged as having a basal FS take part. Because the test is strict, the first
      ' of equal minima is kept.
      If ST(i).FS_BasalIsCalculated Then
        If ST(i).FS_BasalStability < tmin Then
          Nmin = i
          tmin = ST(i).FS_BasalStability
        End If
      End If

      If ST(i).Clough_IsCalculated Then
        ' Stiffness and FS are taken from the same stage as the maximum, so each group of rows
        ' describes one stage.
        If ST(i).DX_Clough > MaxDx Then
          MaxDxStage = i
          MaxDx = ST(i).DX_Clough
          Stiff1 = ST(i).EI_Stiff
          fs1 = ST(i).FS_Clouph
        End If
        If ST(i).DX_CloughP > tempDXP Then
          MaxDXHstage = i
          tempDXP = ST(i).DX_CloughP
          Stiff2 = ST(i).EI_Stiff
          fs2 = ST(i).FS_Clouph
        End If
      End If
    Next i

    ' Seven rows by three columns: label, stage or context, and value.
    ReDim tempS(6, 2)

    tempS(0, 0) = "1. FSmin"
    tempS(1, 0) = "2. DxMax (" & MyI.UnitD & ")"
    tempS(2, 0) = "2. Stiffness"
    tempS(3, 0) = "2. FSbasal"
    tempS(4, 0) = "3. Dx/H (%)"
    tempS(5, 0) = "3. Stiffness"
    tempS(6, 0) = "3. FSbasal"

    tempS(1, 1) = "@ stage "
    tempS(2, 1) = "@ DxMax"
    tempS(3, 1) = "@ DxMax"
    tempS(4, 1) = "@ stage "
    tempS(5, 1) = "@ Dx/H max"
    tempS(6, 1) = "@ Dx/H max"

    For i = 0 To tempS.GetUpperBound(0)
      tempS(i, 2) = "N/C"
    Next

    tempS(0, 1) = "@ stage "
    If Nmin >= 0 Then
      tempS(0, 1) = tempS(0, 1) & Nmin
      tempS(0, 2) = Math.Round(tmin, 3)
    End If

    If MaxDxStage >= 0 Then
      tempS(1, 1) = tempS(1, 1) & MaxDxStage
      tempS(1, 2) = Math.Round(MaxDx, 3)
      tempS(2, 2) = Math.Round(Stiff1, 1)
      tempS(3, 2) = Math.Round(fs1, 3)
    End If

    If MaxDXHstage >= 0 Then
      tempS(4, 1) = tempS(4, 1) & MaxDXHstage
      tempS(4, 2) = Math.Round(tempDXP, 3)
      tempS(5, 2) = Math.Round(Stiff2, 3)
      tempS(6, 2) = Math.Round(fs2, 3)
    End If

    Try

      ' Drawing errors are swallowed, so a failed table does not stop the caller.
      DrawTableGR(g, True, 2, 2, 1, MyXo, MyYo, tempS, True,
                       "Summary of Basal Stability & Predicted Wall Movements According to Clough 1989 Method " & tempTittlADD, 10, 660, MyFontTitle, MyFontCells, False)
    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' Returns the preload factor exp(-a / (60 + 4·SR)). Here a is the sum of the first preloads of
  ''' this wall's supports active in stage MyN, as a percentage of the sum of their current
  ''' horizontal forces. Returns 1 when no force is found or anything throws.
  ''' </summary>
  Function CLOUGH_Apl(ByVal MyN As Integer, ByRef MyW As Wall, ByRef SP() As Support, ByRef WINDEX As Integer, ByRef SR As Double, ByRef DS As DesignSection) As Double
    Dim i As Integer
    Dim an As Double
    Dim k As Integer
    Dim iTEL1 As Integer
    Dim iTEL2 As Integer
    Dim PREdoWN As Double
    Dim PREup As Double

    CLOUGH_Apl = 1.0#

    Try
      ' An empty or unset support array throws here and leaves the factor at 1.
      iTEL1 = SP.GetUpperBound(0)
      iTEL2 = SP(0).IsActive.GetUpperBound(0)
      For i = 0 To iTEL1

        If (SP(i).WallIndex = WINDEX Or SP(i).WallIndexEnd = WINDEX) Then

          If SP(i).IsActive(MyN) Then
            ' Each support contributes only its preload at the earliest prestressed stage up to
            ' MyN, taken as the horizontal component through the support angle.
            For k = 0 To MyN
              If SP(i).IsPrestressed(k) Then
                PREdoWN += Math.Abs(SP(i).Prestress(k) * Math.Cos(SP(i).Angle * Math.PI / 180.0#))
                Exit For
              End If
            Next
            ' The current force is the horizontal component of the support force in this stage.
            ' With two walls, the end attached to this wall supplies it.
            If Not DS.UseRightWall Then
              PREup += Math.Abs(SP(i).Fx(MyN) * Math.Cos(SP(i).Angle * Math.PI / 180.0#))
            Else
              If SP(i).WallIndex = WINDEX Then
                PREup += Math.Abs(SP(i).FxST(MyN) * Math.Cos(SP(i).Angle * Math.PI / 180.0#))
              Else
                PREup += Math.Abs(SP(i).FxEND(MyN) * Math.Cos(SP(i).Angle * Math.PI / 180.0#))
              End If
            End If
          End If
        End If
      Next

      ' For example, a preload total of 50 against a force of 100 gives a = 50. With SR = 100 the
      ' factor is exp(-50 / 460) ≈ 0.897.
      If PREup > 0.0# Then
        an = (100.0# * PREdoWN) / (PREup)
        CLOUGH_Apl = Math.Exp(-(an) / (60.0# + 4.0# * SR))
      End If

    Catch ex As Exception

    End Try

  End Function

  ''' <summary>
  ''' Excavation-width factor 0.75 + H/(4B). For example B = 20 and H = 5 give 0.8125. Non-positive
  ''' inputs return 1.
  ''' </summary>
  Function Clough_Ab(ByRef B As Double, ByRef H As Double) As Double
    Clough_Ab = 1.0#

    If B > 0.0# And H > 0.0# Then Clough_Ab = 0.75 + H / (4 * B)

  End Function

  ''' <summary>
  ''' Soil-modulus factor 6.67 × (Eur × factor)^(-2/3). The factor is 0.001 by default, 1/21 in
  ''' system 1, and 0.001 times UnitConvert(MyU - 1).S above system 2. A zero modulus gives
  ''' infinity; CLOUGH_MOD_Factors calls this only with a positive average.
  ''' </summary>
  Function Clough_Am(ByRef Eur As Double, MyU As Integer) As Double
    'NOTE THAT THE CLOUGH EQUATION REQUIRES EUR IN KPA, THE EQUATION BELOW IS IN patm
    Dim factor As Double

    factor = 0.001

    If MyU = 1 Then
      factor = 1.0# / 21.0#
    End If

    If MyU > 2 Then
      factor = UnitConvert(MyU - 1).S
      factor *= 0.001
    End If

    ' For example, in system 2 with Eur = 50000, 50^(-2/3) ≈ 0.0737, so the factor is about 0.49.
    Clough_Am = 6.67 * (Eur * factor) ^ (-2 / 3)

  End Function

  ''' <summary>
  ''' Strut-stiffness factor 0.7 + 0.3 × (e^(-SR/1000) + e^(-SR/200)). It falls from 1.3 at SR = 0
  ''' toward 0.7; SR = 200 gives about 1.056.
  ''' </summary>
  Function Clough_As(ByRef Sr As Double) As Double
    Clough_As = 1.0#

    Clough_As = 0.7 + 0.3 * (Math.Exp(-Sr / (1000.0#)) + Math.Exp(-Sr / (200.0#)))

  End Function

  ''' <summary>
  ''' With SPremoved False the factor is 1. Otherwise it is 1 - r / (3000 / SR^0.3 + r), with r =
  ''' Eur / Pa. For example r = 500 and SR = 1000 give 3000 / 7.94 ≈ 377.7, so 1 - 500 / 877.7 ≈
  ''' 0.43.
  ''' </summary>
  Function Clough_Acs(Eur As Double, Pa As Double, SR As Double, SPremoved As Boolean) As Double
    '<DESC> Clough's factor for tiebacks with no preload in place where Eur is in units of kPa/p_atm</DESC>
    Clough_Acs = 1.0#

    If SPremoved = True Then
      Clough_Acs = 1.0# - (Eur / Pa / (3000.0# / (SR ^ 0.3) + (Eur / Pa)))
    End If

  End Function

  ''' <summary>
  ''' Computes five correction factors for one stage: preload Apl, width Ab, modulus Am, strut
  ''' stiffness As and permanent supports Acs. Each is stored in its SETTL_ field, and their product
  ''' is multiplied into DX_Clough and DX_CloughP in place. The routine reads ST.EI_Stiff, so it
  ''' must follow Calculate_CloughDX, and a second call would compound the factors.
  ''' </summary>
  Sub CLOUGH_MOD_Factors(ByVal MyN As Integer,
                        ByRef MyW As Wall,
                        ByRef ST As Stage,
                        ByRef SP() As Support,
                        MyB As Boring,
                        Windex As Integer,
                        MyU As Integer,
                        ByRef MySoils() As Soil,
                        ByRef tempUserCode As General_SoilCode,
                        ByRef DS As DesignSection,
                        ByRef UseCustomLineMode As Boolean)

    Dim tempFact As Double
    Dim tempAb As Double
    Dim tempAm As Double
    Dim tempAs As Double
    Dim tempAcs As Double
    Dim temp1 As Double
    Dim avgEUR As Double
    Dim EI As Double
    Dim L As Double
    Dim hC As Double
    Dim SR As Double
    Dim PA As Double
    Dim MyX As Double
    Dim N As Integer

    Dim iTEL1 As Integer
    Dim tempEL As Double
    Dim i As Integer
    Dim j As Integer
    Dim MyZtop As Double

    Dim Htemp As Double
    Dim Distance As Double

    ' Soil is sampled at the wall X, or at the first right-surface X when the right ground is
    ' higher.
    MyX = MyW.X
    If ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y < ST.SurfaceR(0).Y Then MyX = ST.SurfaceR(0).X

    If UseCustomLineMode Then
      DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, MyX, DS, MyB, MySoils)
    End If

    '---------------------------------------
    ' determine vertical spacing of supports
    Dim Zai() As Double
    Dim Nz As Integer
    Dim tempVer As Double

    ' Same maximum support spacing as in Calculate_SystemStiffness. Distance later becomes the
    ' normalizing height for strut stiffness.
    MyZtop = ST.WallTopActive
    iTEL1 = ST.SurfaceL.GetUpperBound(0)
    tempEL = ST.SurfaceL(iTEL1).Y
    tempEL = Math.Min(tempEL, ST.SurfaceR(0).Y)

    Try
      iTEL1 = SP.GetUpperBound(0)
    Catch ex As Exception
      iTEL1 = -1
    End Try
    Nz = -1

    If iTEL1 >= 0 Then
      For i = 0 To iTEL1
        If SP(i).IsActive(MyN) Then
          If SP(i).WallIndex = Windex Or SP(i).WallIndexEnd = Windex Then
            If SP(i).Z > tempEL Then
              Nz += 1
              ReDim Preserve Zai(Nz)
              Zai(Nz) = SP(i).Z
            End If
          End If
        End If
      Next i
      If Nz >= 1 Then
        For i = 0 To Nz - 1
          For j = i + 1 To Nz
            If Zai(j) > Zai(i) Then
              SwapValues(Zai(j), Zai(i))
            End If
          Next j
        Next i
      End If
    End If

    If Nz = -1 Then
      Nz += 1
      ReDim Preserve Zai(Nz)
      temp1 = Math.Max(ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y, ST.SurfaceR(0).Y)
      Zai(Nz) = Math.Min(MyZtop, temp1)
    End If

    If Nz >= 0 Then
      Nz += 1
      ReDim Preserve Zai(Nz)
      Zai(Nz) = tempEL
    End If

    If Nz >= 0 Then
      For i = 0 To Nz - 1
        Distance = Math.Max(Distance, Zai(i) - Zai(i + 1))
      Next i
    End If

    ' System stiffness from the earlier Calculate_CloughDX, used as the SR argument of Apl and
    ' Acs.
    EI = ST.EI_Stiff

    '---------------------------------------

    iTEL1 = ST.SurfaceL.GetUpperBound(0)
    ' Htemp is the excavation height, and hC is the higher ground level where the modulus
    ' averaging starts.
    Htemp = Math.Abs(ST.SurfaceL(iTEL1).Y - ST.SurfaceR(0).Y)
    hC = Math.Max(ST.SurfaceL(iTEL1).Y, ST.SurfaceR(0).Y)

    ' L is the ground width on the lower side. It runs from the wall's far face to the end of the
    ' right surface, or from the start of the left surface to the wall when the right ground is
    ' higher.
    L = ST.SurfaceR(ST.SurfaceR.GetUpperBound(0)).X - MyW.X - MyW.W

    If ST.SurfaceL(iTEL1).Y < ST.SurfaceR(0).Y Then
      L = MyW.X - ST.SurfaceL(0).X
    End If

    ' A single wall doubles L. With two walls, wall 0 doubles it only when the right ground is
    ' higher, and wall 1 only when the left ground is at least as high. Any other Windex keeps the
    ' undoubled width.
    If Not DS.UseRightWall Then
      L *= 2.0#
    Else
      Select Case Windex
        Case 0
          L = ST.SurfaceR(ST.SurfaceR.GetUpperBound(0)).X - MyW.X - MyW.W
          If ST.SurfaceL(iTEL1).Y < ST.SurfaceR(0).Y Then
            L = 2.0# * (MyW.X - ST.SurfaceL(0).X)
          End If
        Case 1
          L = 2.0# * (ST.SurfaceR(ST.SurfaceR.GetUpperBound(0)).X - MyW.X - MyW.W)
          If ST.SurfaceL(iTEL1).Y < ST.SurfaceR(0).Y Then
            L = MyW.X - ST.SurfaceL(0).X
          End If
      End Select
    End If

    '---------------------------------------

    tempFact = 1.0#
    tempAb = 1.0#
    tempAm = 1.0#
    tempAs = 1.0#
    tempAcs = 1.0#
    Dim TEMPsoil As Soil

    'calculate factor for preloading
    tempFact = CLOUGH_Apl(MyN, MyW, SP, Windex, EI, DS)
    ' Each factor is stored on the stage as well as multiplied in, so the settlement table can
    ' show it.
    ST.SETTL_Apl = tempFact

    'factor for excavation width
    tempAb = Clough_Ab(L, Htemp)
    ST.SETTL_Ab = tempAb

    '*******************************
    'CALCULATE THE AVERAGE MODULUS
    '*******************************
    N = ModMain.Find_iAtEL(MyW, hC)
    ' Eur is averaged over wall nodes from the higher ground level to the last spring node, at the
    ' soil-sampling X.
    For i = N To MyW.SpLI.GetUpperBound(0)
      TEMPsoil = ModMain.SoilAt_XYZ(MyN, MyX, MyW.EL(i), ST, MyB, MyW, MySoils, tempUserCode, False, DS, False, False, False)
      tempVer = TEMPsoil.Eur
      avgEUR += tempVer
    Next

    ' The division and Am happen only with more than one node and a positive sum. Otherwise Am
    ' stays 1 and avgEUR keeps the raw sum, which Acs still uses.
    If N < MyW.SpLI.GetUpperBound(0) And avgEUR > 0.0# Then
      avgEUR = avgEUR / ((MyW.SpLI.GetUpperBound(0) - N + 1))
      tempAm = Clough_Am(avgEUR, MyU)
    End If
    ST.SETTL_Am = tempAm

    '--------------
    'factor for strut stiffness
    Try
      tempAs = 1.0#

      ' Equivalent strut stiffness, normalized by water unit weight and the maximum support
      ' spacing Distance. A result of -1, meaning no struts, leaves As at 1.
      SR = STORER_EquivalentStrutStiffness(MyN, SP, Struts, ST, DS.ProjectInfo, DS.Water(Windex), Windex, Distance)

      If SR <= 0.0# Then GoTo 2600

      tempAs = Clough_As(SR)
    Catch ex As Exception
    End Try
2600:
    ST.SETTL_As = tempAs

    'atm
    PA = 2.1153444676409188

    ' Atmospheric pressure for Acs. Unit system 1 uses the constant above; systems 2 and up use
    ' 101.325 scaled by the ratio of UnitConvert stress factors, which is 1 for system 2.
    If MyU >= 2 Then
      'PA IN KPA
      PA = 101.325#
    End If

    If MyU >= 2 Then
      PA = PA * UnitConvert(1).S / UnitConvert(MyU - 1).S
    End If

    Try
      tempAcs = 1.0#
      ' Acs applies only when the design section has supports and the stage marks them permanent.
      ' It is given the system stiffness as SR.
      If DS.Supports IsNot Nothing Then
        If ST.SETTL_SupportsArePermanent Then
          tempAcs = Clough_Acs(avgEUR, PA, EI, True)
        End If
      End If

    Catch ex As Exception
    End Try

    ' The product scales both the displacement and the percentage. For example, factors 0.9, 0.8,
    ' 1.1, 1.0 and 1.0 multiply both by 0.792.
    ST.SETTL_Acs = tempAcs

    '--------------
    ST.DX_Clough *= (tempFact * tempAb * tempAm * tempAs * tempAcs)
    ST.DX_CloughP *= (tempFact * tempAb * tempAm * tempAs * tempAcs)

  End Sub

  ''' <summary>
  ''' For each stage where the wall is active and the calculation is requested, runs
  ''' Calculate_CloughDX for the left wall (Windex 0) or, in a two-wall section, the right wall
  ''' (Windex 1). It then applies the correction factors when Clough_Factors is set. Stages skipped
  ''' here have FS_BasalIsCalculated cleared.
  ''' </summary>
  Sub CLOUGH_MOD_ALLstages(ByRef MyW As Wall, ByRef ST() As Stage,
                           ByRef SP() As Support, ByRef MyB As Boring, Windex As Integer,
                           MyU As Integer, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode,
                           ByRef DS As DesignSection, ByRef UseCustomLineMode As Boolean,
                           ByRef tempECHO As String, ByRef MySpaceS As String)

    Dim i As Integer
    Dim tempstr As String

    For i = 0 To ST.GetUpperBound(0)
      If ST(i).Clough_Calculate And ST(i).WallIsActive Then
        tempstr = vbNullString
        Try
          If ST(i).Clough_Calculate Then
            ' The left wall passes the same stage as both stage arguments, with the first water
            ' definition. The right wall passes the right-wall stage, the main stage as the second
            ' argument, and the second water definition.
            If Windex = 0 Then
              Calc_Message = "Left wall: Clough System stiffness calculations, stage= " & i & vbCrLf

              MyScratch.WriteMSG("        " & Calc_Message)
              Calculate_CloughDX(i, MyW, ST(i), ST(i), DS.Water(0), MyB, SP, DS.ProjectInfo, Windex, MySoils, tempUserCode, DS, UseCustomLineMode, tempstr, MySpaceS)
            ElseIf DS.UseRightWall And Windex = 1 Then
              Calc_Message = "Right wall: Clough System stiffness calculations, stage= " & i & vbCrLf
              MyScratch.WriteMSG("        " & Calc_Message)
              Calculate_CloughDX(i, MyW, DS.StagesR(i), DS.Stages(i), DS.Water(1), MyB, SP, DS.ProjectInfo,
                            Windex, MySoils, tempUserCode, DS, UseCustomLineMode, tempstr, MySpaceS)
            End If
            ' Each stage's echo is built in tempstr and appended only after the call returns.
            tempECHO &= tempstr & vbCrLf
          End If
        Catch ex As Exception
        End Try

        ' Factors run outside the Try, after the displacement step, because they multiply the
        ' stored predictions.
        If ST(i).Clough_Factors Then CLOUGH_MOD_Factors(i, MyW, ST(i), SP, MyB, Windex, MyU, MySoils, tempUserCode, DS, UseCustomLineMode)

      Else
        ST(i).FS_BasalIsCalculated = False
      End If

    Next

  End Sub

  ''' <summary>
  ''' Clears SETTL_Calculated on every stage, then runs STORER_SETTLEMENTS only where both
  ''' settlement and displacement calculations are requested. It relies on the DX_Clough and
  ''' EI_Stiff values already stored.
  ''' </summary>
  Sub CALC_SETTLEMENTS_ALLstages(ByRef ST() As Stage, ByRef SP() As Support, ByRef MyW As Wall,
                                 ByRef MyB As Boring, ByVal Windex As Integer, ByRef MyU As Integer,
                                 ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, ByRef DS As DesignSection, ByRef UseCustomLineMode As Boolean, ByRef tempECHO As String, ByRef MySpaceS As String)
    Dim i As Integer

    For i = 0 To ST.GetUpperBound(0)
      ST(i).SETTL_Calculated = False     'RESET SETTLEMENT CALCULATION STATUS
      If ST(i).SETTL_Calc And ST(i).Clough_Calculate Then
        STORER_SETTLEMENTS(i, MyW, ST(i), SP, MyB, Windex, MyU, MySoils, tempUserCode, DS, UseCustomLineMode, tempECHO, MySpaceS)
      End If
    Next

  End Sub

  ''' <summary>
  ''' Turns a stage's wall movement into a surface settlement profile. Horizontal displacement
  ''' volumes, a sprandel part Ahs and a concave part Ahc, come either from the nonlinear wall
  ''' displacements or from empirical equations on DX_Clough. Stage ratios for cantilever, supports
  ''' in place or supports removed scale them to vertical volumes. These are spread as a parabolic
  ''' sprandel plus a Gaussian concave trough over SETTL_nD + 1 points outward from the wall, stored
  ''' in SETTL_xy and SETTL_dv.
  ''' </summary>
  Sub STORER_SETTLEMENTS(ByVal MyN As Integer, ByRef MyW As Wall, ByRef ST As Stage,
                         ByRef SP() As Support, MyB As Boring, ByRef Windex As Integer,
                         MyU As Integer, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, ByRef DS1 As DesignSection, UseCustomLineMode As Boolean,
                         ByRef tempECHO As String, ByRef MySpaceS As String)

    Dim i As Integer
    Dim j As Integer
    Dim c As Integer
    Dim N As Integer
    Dim N2 As Integer
    Dim ETEMP As Double
    Dim Ztemp As Double
    Dim temp2 As Double
    Dim temp1 As Double
    Dim tempL As Double
    Dim tempS As Double
    Dim tempH As Double
    Dim tempHsprandel As Double

    Dim tempStress As Double
    Dim MyDistance As Double
    Dim CLOUGH_EI As Double
    Dim AVGsig As Boolean
    Dim tempAVge As Double
    Dim temp3 As Double
    Dim temp4 As Double
    Dim tempEL As Double
    Dim tempI As Integer
    Dim tempI2 As Integer
    Dim RS1 As Double
    Dim RS2 As Double
    Dim vh1x As Double
    Dim vh2x As Double
    Dim ELswitch As Integer
    Dim tempH1 As Double
    Dim tempH2 As Double
    Dim tempD As Double
    Dim Di1 As Double
    Dim Di2 As Double

    Dim tempTEL As Double
    Dim tempHD As Double
    Dim tempHU As Double
    Dim xSteps As Double
    Dim AtheoUP As Double

    Dim MaxDXH As Double
    Dim MaxDi As Double
    Dim MyXs As Integer
    Dim DXTH As Double
    Dim Hmax As Double
    Dim DVSmax As Double
    Dim PA As Double = 2.1153444676409188
    Dim MyX As Double
    Dim MyW1 As Double
    Dim MyTEL As Double
    Dim MyPhid As Double
    Dim MyY As Double
    Dim MyE As Double
    Dim MyBaseE As Double

    Dim tempPE As Double
    Dim tempPI As Double
    Dim tempID As Double
    Dim tempOD As Double
    Dim TPE As Double
    Dim TPI As Double

    Dim MyDXc() As Double
    Dim dd() As Double

    Dim MainPhase As Boolean = False

    If UseCustomLineMode Then
      DS1.LayerLines(0).GenerateEquivalentBoringAtX(MyN, MyW.X, DS1, MyB, MySoils)
    End If

    ' PA is atmospheric pressure in the stress units of system MyU: the initial constant for
    ' system 1, and 101.325 scaled by UnitConvert ratios for systems 2 and up.
    If MyU = 2 Then PA = 101.325#
    If MyU >= 2 Then
      PA = 101.325#
      PA = PA * UnitConvert(1).S / UnitConvert(MyU - 1).S
    End If

    'assign top & bottom elevations to be used in calcs
    MyE = ST.WallTopActive
    MyBaseE = ST.WallBottomActive

    ' All outputs are reset first, so an early exit leaves zero volumes and SETTL_Calculated
    ' False.
    ST.SETTL_Calculated = False     'RESET SETTLEMENT CALCULATION STATUS
    ST.SETTL_AVX = 0.0#
    ST.SETTL_AVY = 0.0#
    ST.SETTL_DxSurface = 0.0#
    ST.SETTL_Ahc = 0.0#
    ST.SETTL_Avc = 0.0#
    ST.SETTL_Ahs = 0.0#
    ST.SETTL_Avs = 0.0#

    'Assign a variable to denote the excavation height
    '--------------------------------------------------------------------------
    c = ST.SurfaceL.GetUpperBound(0)
    ' tempL is the excavation height H, and tempTEL and tempS are the higher and lower ground
    ' levels. ELswitch is -1 when the left ground is higher and 1 when the right is.
    tempL = Math.Abs(ST.SurfaceL(c).Y - ST.SurfaceR(0).Y)
    tempHsprandel = tempL      'This variable is used later for the sprandel integration

    tempTEL = Math.Max(ST.SurfaceL(c).Y, ST.SurfaceR(0).Y)

    tempS = Math.Min(ST.SurfaceL(c).Y, ST.SurfaceR(0).Y)
    If ST.SurfaceL(c).Y > ST.SurfaceR(0).Y Then
      ELswitch = (-1)
    ElseIf ST.SurfaceL(c).Y < ST.SurfaceR(0).Y Then
      ELswitch = 1
    End If

    ' With no excavation there is no settlement, and the stage stays uncalculated.
    If tempL = 0.0# Then Exit Sub
    '--------------------------------------------------------------------------

    'keep a copy of the wall displacements of this stage
    Try
      ' MyDXc copies this stage's displacement column. The right-wall branch overwrites it with
      ' negated values so it can use the same sign tests as the left.
      ReDim MyDXc(MyW.dx.GetUpperBound(0))
      For i = 0 To MyDXc.GetUpperBound(0)
        MyDXc(i) = MyW.dx(i, MyN)
      Next i
    Catch ex As Exception

    End Try

    Try

      ' AVGsig marks the cantilever case. It becomes True only when the support array is empty or
      ' unreadable; when supports exist it keeps its default False.
      j = SP.GetUpperBound(0)
      If j < 0 Then
        AVGsig = True
        GoTo 250
      Else
        'does wall have supports acting? (If yes, don't average
        'effective stress)
        For i = 0 To j
          If SP(i).WallIndex = Windex Or SP(i).WallIndexEnd = Windex Then
            If SP(i).IsActive(MyN) Then
              AVGsig = False
              GoTo 250
            End If
          End If
        Next i
      End If

    Catch ex As Exception
      AVGsig = True

    End Try
250:

    'IF AvgSig is set to FALSE then check to see if supports are removed before this stage
    If Not AVGsig Then

      Try
        ' MainPhase is set when the first support attached to this wall, having become active at
        ' some stage up to MyN, is inactive at a later stage up to MyN. Exit For stops after that
        ' first attached support.
        For i = 0 To SP.GetUpperBound(0)
          If SP(i).WallIndexEnd = Windex Or SP(i).WallIndex = Windex Then
            For j = 0 To MyN
              If SP(i).IsActive(j) Then
                For c = j To MyN
                  If Not SP(i).IsActive(c) Then GoTo 251
                Next c
              End If
            Next j
            Exit For
251:
            MainPhase = True
            Exit For
          End If
        Next i

      Catch ex As Exception

      End Try

    End If

    'find index of EL at EL top
    N = ModMain.Find_iAtEL(MyW, tempTEL)
    ' N is the node at the higher ground level, clamped at 0, and both branches measure from it.
    N = Math.Max(N, 0)

    Try

      'Calculate sprandel lateral displacements
      '////////////////////////////////////////////////////////
      If ST.SpringIsCalculated Then
        ' The nonlinear-analysis branch runs when springs were solved and the stage does not ask
        ' for the empirical route.
        If ST.SETTL_Spring_Clough = False Then
          tempECHO &= MySpaceS & "* CALCULATE DISPLACEMENT VOLUMES, BASED ON WALL DISPLACEMENTS FROM NON-LINEAR ANALYSIS" & vbCrLf

          ' tempI is the toe node, the last row of dx.
          tempI = MyW.dx.GetUpperBound(0)    'index of the wall toe

          MyXs = N

          Select Case ELswitch
            Case (-1)     'Left Wall

              ' c becomes the first node at or below the lower ground level whose displacement is
              ' zero or negative, or the toe if there is none. Integration runs from N down to c.
              c = MyW.dx.GetUpperBound(0)
              For i = 0 To MyW.dx.GetUpperBound(0)
                If MyW.EL(i) <= tempS Then
                  If MyW.dx(i, MyN) <= 0.0# Then
                    c = i
                    Exit For
                  End If
                End If
              Next i

              Try
                N2 = ModMain.Find_iSur(MyW, ST)
              Catch ex As Exception
                N2 = 0
              End Try
              N2 = Math.Max(N2, 0)

              ' Surface displacement is read at the node returned by Find_iSur, or at node 0 if
              ' that lookup throws.
              MaxDXH = MyW.dx(N2, MyN)

              ' MaxDXH is dx at the surface
              ST.SETTL_DxSurface = MaxDXH

              tempECHO &= MySpaceS & "* Horizontal displacement at ground surface (from NL analysis) dx.surface= " & Math.Round(MaxDXH, 3) & GeneralInfo.UnitD & vbCrLf

              ' sprandel area below the excavation due to base movements
              temp2 = MyW.dx(N, MyN) * (MyW.EL(N) - MyW.EL(c)) / 2.0#

              ' temp2, the sprandel area, is the triangle from dx at node N down to zero at node
              ' c. The next line gives its slope xSteps per unit elevation.
              tempECHO &= MySpaceS & "* Estimated sprandel area Ahs1 below excavation due to base movements = dx.Excavation x (Elexcavation - ELbasewall) /2 = 0.5 x " & Math.Round(MyW.dx(N, MyN), 5) & "(" & Math.Round(MyW.EL(N), 3) & " - " & Math.Round(MyW.EL(c), 3) & ")= " & Math.Round(temp2, 3) & GeneralInfo.UnitD & " x " & GeneralInfo.UnitL & vbCrLf

              'displacement change per unit elevation
              xSteps = MyW.dx(N, MyN) / (MyW.EL(N) - MyW.EL(c))

              temp1 = 0.0#
              MyDistance = 0.0#

              ' Trapezoid sums between nodes: temp1 integrates the displacement in excess of that
              ' straight line, and MyDistance integrates the whole displacement.
              For i = N To c - 1

                Di1 = MyW.dx(i, MyN) - (MyW.dx(N, MyN) - xSteps * (MyW.EL(N) - MyW.EL(i)))
                Di2 = MyW.dx(i + 1, MyN) - (MyW.dx(N, MyN) - xSteps * (MyW.EL(N) - MyW.EL(i + 1)))

                temp1 += (((Di1 + Di2) * (MyW.EL(i) - MyW.EL(i + 1))) / 2.0#)

                MyDistance += ((((MyW.dx(i, MyN) + MyW.dx(i + 1, MyN)) * (MyW.EL(i) - MyW.EL(i + 1)))) / 2.0#)

                ' MaxDi and MyXs end at the last interval where the excess over the line did not
                ' decrease.
                If Di2 >= Di1 Then
                  MaxDi = Di2
                  MyXs = i + 1
                End If

              Next i

              tempECHO &= MySpaceS & "* Concave displacement volume below excavation Ahc1 = Ahtotal - Ahs1 = " & Math.Round(temp1, 3) & GeneralInfo.UnitD & " x " & GeneralInfo.UnitL & vbCrLf

              ' Toe displacement. A positive value adds a triangle of movement below the toe to
              ' both volumes.
              DXTH = MyW.dx(tempI, MyN)

              AtheoUP = 0.0#
              If DXTH > 0.0# Then
                If DXTH < MaxDi And MyXs <> tempI Then

                  ' The line from (MyXs, MaxDi) through the toe is extended to zero. For example
                  ' MaxDi = 0.05, toe 0.02, 6 apart: slope 0.005, zero at 10 below MyXs, so 4
                  ' below the toe, giving AtheoUP = 4 × 0.02 / 2 = 0.04. Hmax is capped at 2H.
                  xSteps = (MaxDi - DXTH) / (MyW.EL(MyXs) - MyW.EL(tempI))
                  Hmax = (MaxDi / xSteps) - (MyW.EL(MyXs) - MyW.EL(tempI))
                  Hmax = Math.Min(Hmax, 2.0# * tempL)
                  tempECHO &= MySpaceS & "* Wall toe moves less than the maximum displacement calculate H1 = " & Math.Round(Hmax, 3) & vbCrLf
                Else
                  ' A toe moving at least as much as MaxDi, or MyXs sitting at the toe, uses Hmax
                  ' = 2H.
                  Hmax = 2.0# * tempL
                  tempECHO &= MySpaceS & "* Wall toe moves as much as maximum displacement calculate H1 = 2 x H  = " & Math.Round(Hmax, 3) & vbCrLf
                End If
                AtheoUP = (Hmax * DXTH) / 2.0#

                tempECHO &= MySpaceS & "* wall base moves, volume below wall estimated as H1 x DxToe /2= AvhBase = " & Math.Round(Hmax, 3) & " x " & Math.Round(DXTH, 4) & "/2= " & Math.Round(AtheoUP, 4) & vbCrLf

                temp2 += AtheoUP
                MyDistance += AtheoUP

                tempECHO &= MySpaceS & "*     Total sprandel displacement volume Ahs = Ahs + AvhBase = " & Math.Round(temp2, 3) & vbCrLf
                tempECHO &= MySpaceS & "*     Total displacement volume Aht = Aht + AvhBase = " & Math.Round(MyDistance, 3) & vbCrLf

              End If

              ' In the cantilever case the whole volume is treated as sprandel. With supports, the
              ' concave volume is total minus sprandel.
              If AVGsig Then
                temp2 = MyDistance
                temp1 = 0.0
                tempECHO &= MySpaceS & "* Wall is cantilever, set concave horizontal volume Ahc= 0 and then Ahs = Aht = " & Math.Round(temp1, 3) & GeneralInfo.UnitD & " x " & GeneralInfo.UnitL & vbCrLf
              Else
                temp1 = MyDistance - temp2
                tempECHO &= MySpaceS & "* Wall has supports, set concave horizontal volume Ahc Ahc= Aht - Ahs = " & Math.Round(temp1, 3) & GeneralInfo.UnitD & " x " & GeneralInfo.UnitL & vbCrLf
              End If

              ' A negative concave volume is reset, giving Ahc = 0 and Ahs = Aht.
              If temp1 < 0.0# Then
                temp2 = MyDistance
                temp1 = 0.0#
                tempECHO &= MySpaceS & "* ATTENTION: Wall moves back into retained soil, set concave horizontal volume Ahc= 0 and then Ahs = Aht = " & Math.Round(temp1, 3) & GeneralInfo.UnitD & " x " & GeneralInfo.UnitL & vbCrLf
              End If

            Case 1     'Right Wall

              c = MyW.dx.GetUpperBound(0)
              ' Negated displacements let the right wall reuse the left-wall tests and sums
              ' unchanged.
              For i = 0 To MyDXc.GetUpperBound(0)
                MyDXc(i) = -MyW.dx(i, MyN)
              Next

              c = MyDXc.GetUpperBound(0)
              For i = 0 To MyDXc.GetUpperBound(0)
                If MyW.EL(i) <= tempS Then
                  If MyDXc(i) <= 0.0# Then
                    c = i
                    Exit For
                  End If
                End If
              Next i

              Try
                N2 = ModMain.Find_iSur(MyW, ST)
              Catch ex As Exception
                N2 = 0
              End Try
              N2 = Math.Max(N2, 0)
              ' Surface displacement is negated to match.
              MaxDXH = -MyW.dx(N2, MyN)

              ' MaxDXH is dx at the surface
              ST.SETTL_DxSurface = MaxDXH
              tempECHO &= MySpaceS & "* Horizontal displacement at ground surface (from NL analysis) dx.surface= " & Math.Round(MaxDXH, 3) & GeneralInfo.UnitD & vbCrLf

              ' sprandel area below the excavation due to base movements
              temp2 = MyDXc(N) * (MyW.EL(N) - MyW.EL(c)) / 2.0#

              tempECHO &= MySpaceS & "* Estimated sprandel area Ahs1 below excavation due to base movements = dx.Excavation x (Elexcavation - ELbasewall) /2 = 0.5 x " & Math.Round(MyW.dx(N, MyN), 5) & "(" & Math.Round(MyW.EL(N), 3) & " - " & Math.Round(MyW.EL(c), 3) & ")= " & Math.Round(temp2, 3) & GeneralInfo.UnitD & " x " & GeneralInfo.UnitL & vbCrLf

              'displacement change per unit elevation
              xSteps = MyDXc(N) / (MyW.EL(N) - MyW.EL(c))

              temp1 = 0.0#
              MyDistance = 0.0#

              For i = N To c - 1

                Di1 = MyDXc(i) - (MyDXc(N) - xSteps * (MyW.EL(N) - MyW.EL(i)))
                Di2 = MyDXc(i + 1) - (MyDXc(N) - xSteps * (MyW.EL(N) - MyW.EL(i + 1)))

                temp1 += (((Di1 + Di2) * (MyW.EL(i) - MyW.EL(i + 1))) / 2.0#)

                MyDistance += (((MyDXc(i) + MyDXc(i + 1)) * (MyW.EL(i) - MyW.EL(i + 1))) / 2.0#)

                If Di2 >= Di1 Then
                  MaxDi = Di2
                  MyXs = i + 1
                End If
              Next i

              tempECHO &= MySpaceS & "* Concave displacement volume below excavation Ahc1 = Ahtotal - Ahs1 = " & Math.Round(temp1, 3) & GeneralInfo.UnitD & " x " & GeneralInfo.UnitL & vbCrLf

              DXTH = MyDXc(tempI)

              If DXTH > 0.0# Then
                If DXTH < MaxDi And MyXs <> tempI Then

                  xSteps = (MaxDi - DXTH) / (MyW.EL(MyXs) - MyW.EL(tempI))
                  Hmax = (MaxDi / xSteps) - (MyW.EL(MyXs) - MyW.EL(tempI))
                  Hmax = Math.Min(Hmax, 2.0# * tempL)
                  tempECHO &= MySpaceS & "* Wall toe moves less than the maximum displacement calculate H1 = " & Math.Round(Hmax, 3) & vbCrLf
                Else
                  Hmax = 2.0# * tempL
                  tempECHO &= MySpaceS & "* Wall toe moves as much as maximum displacement calculate H1 = 2 x H  = " & Math.Round(Hmax, 3) & vbCrLf
                End If
                AtheoUP = (Hmax * DXTH) / 2.0#

                tempECHO &= MySpaceS & "* wall base moves, volume below wall estimated as H1 x DxToe /2= AvhBase = " & Math.Round(Hmax, 3) & " x " & Math.Round(DXTH, 4) & "/2= " & Math.Round(AtheoUP, 4) & vbCrLf

                temp2 += AtheoUP
                MyDistance += AtheoUP

              End If

              If AVGsig Then
                temp2 = MyDistance
                temp1 = 0.0

                tempECHO &= MySpaceS & "* Wall is cantilever, set concave horizontal volume Ahc= 0 and then Ahs = Aht = " & Math.Round(temp1, 3) & GeneralInfo.UnitD & " x " & GeneralInfo.UnitL & vbCrLf
              Else
                temp1 = MyDistance - temp2
                tempECHO &= MySpaceS & "* Wall has supports, set concave horizontal volume Ahc Ahc= Aht - Ahs = " & Math.Round(temp1, 3) & GeneralInfo.UnitD & " x " & GeneralInfo.UnitL & vbCrLf
              End If
              If temp1 < 0.0# Then
                temp2 = MyDistance
                temp1 = 0.0#
                tempECHO &= MySpaceS & "* ATTENTION: Wall moves back into retained soil, set concave horizontal volume Ahc= 0 and then Ahs = Aht = " & Math.Round(temp1, 3) & GeneralInfo.UnitD & " x " & GeneralInfo.UnitL & vbCrLf

              End If
          End Select

          ' When the toe moves, the sprandel height becomes the higher ground level minus the
          ' active wall bottom MyBaseE, instead of H.
          If (DXTH <> 0.0#) And (Not ST.SETTL_Spring_Clough) Then
            tempHsprandel = tempTEL - MyBaseE
            tempECHO &= MySpaceS & "* Note: Basal movements H.sprandel = ELtop - ELbot(for estimated zero movement) = " & Math.Round(tempTEL, 3) & " - " & Math.Round(MyBaseE, 3) & "= " & Math.Round(tempHsprandel, 3) & GeneralInfo.UnitL & vbCrLf
          End If

          ' Skips the empirical volume equations; the vertical volumes continue at ESC_ERR.
          GoTo ESC_ERR
        End If
      End If

      If (DXTH <> 0.0#) And (Not ST.SETTL_Spring_Clough) Then
        tempHsprandel = tempTEL - MyBaseE
        tempECHO &= MySpaceS & "* Note: Basal movements H.sprandel = ELtop - ELbot(for estimated zero movement) = " & Math.Round(tempTEL, 3) & " - " & Math.Round(MyBaseE, 3) & "= " & Math.Round(tempHsprandel, 3) & GeneralInfo.UnitL & vbCrLf
      End If

      ' Empirical branch: volumes are derived from DX_Clough, Eur and the support spacing.
      tempECHO &= MySpaceS & "* Excavation height for sprandel portion calculations: Hsprandel= " & Math.Round(tempHsprandel, 3) & vbCrLf

      'find the maximum vertical support spacing
      '--------------------------------------------
      c = ST.SurfaceL.GetUpperBound(0)
      ' tempH (Hp) is the maximum support spacing, found as in Calculate_SystemStiffness, with MyE
      ' as the top when there is no support.
      tempEL = ST.SurfaceL(c).Y

      tempEL = Math.Min(tempEL, ST.SurfaceR(0).Y)

      Try
        c = SP.GetUpperBound(0)
      Catch ex As Exception
        c = (-1)
      End Try

      j = (-1)

      If c >= 0 Then
        For i = 0 To c
          If SP(i).IsActive(MyN) Then
            If SP(i).WallIndex = Windex Or SP(i).WallIndexEnd = Windex Then
              If SP(i).Z > tempEL Then
                j += 1
                ReDim Preserve dd(j)
                dd(j) = SP(i).Z
              End If
            End If
          End If
        Next i

        If j >= 1 Then
          For i = 0 To j - 1
            For tempI2 = i + 1 To j
              If dd(tempI2) > dd(i) Then
                SwapValues(dd(tempI2), dd(i))
              End If
            Next tempI2
          Next i
        End If
      End If

      If j = (-1) Then
        j += 1
        ReDim Preserve dd(j)
        tempHU = Math.Max(ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y, ST.SurfaceR(0).Y)
        dd(j) = Math.Min(MyE, tempHU)
      End If

      If j >= 0 Then
        j += 1
        ReDim Preserve dd(j)
        dd(j) = tempEL
      End If

      If j >= 0 Then
        For i = 0 To j - 1
          tempHD = Math.Max(tempHD, dd(i) - dd(i + 1))
        Next i
      End If

      tempH = tempHD

      tempECHO &= vbCrLf & MySpaceS & "* Excavation height       H   = " & Math.Round(tempL, 3) & GeneralInfo.UnitL & vbCrLf

      tempECHO &= MySpaceS & "* Maximum support spacing Hp  = " & Math.Round(tempH, 3) & GeneralInfo.UnitL & vbCrLf

      tempECHO &= MySpaceS & "* Atmospheric pressure    Pa  = " & Math.Round(PA, 3) & vbCrLf

      'average reloading modulus of the soil along the wall
      For i = N To MyW.SpLI.GetUpperBound(0)
        ETEMP = ModMain.SoilAt_XYZ(MyN, MyW.X, MyW.EL(i), ST, MyB, MyW, MySoils, tempUserCode, False, DS1, False, False, False).Eur
        tempAVge += ETEMP
      Next i
      ' Eur is averaged over nodes from N to the last spring node. The division happens only with
      ' more than one node and a positive sum.
      If N < MyW.SpLI.GetUpperBound(0) And tempAVge > 0.0# Then
        tempAVge = tempAVge / ((MyW.SpLI.GetUpperBound(0) - N + 1))
        tempECHO &= MySpaceS & "* Average reloading young modulus for soil from excavation to bottom Eur = " & Math.Round(tempAVge, 3) & " " & GeneralInfo.UnitS & vbCrLf
      End If

      'Find controlling CLOUGH displacement
      MaxDXH = ST.DX_Clough

      ' DX_Clough here already includes any correction factors, so CLOUGH_MOD_ALLstages must have
      ' run first.
      CLOUGH_EI = ST.EI_Stiff
      'MaxDxH is max horizontal displacement according to Clough
      tempECHO &= MySpaceS & "* Clough predicted displacement Dh.max = " & Math.Round(MaxDXH, 5) & " " & GeneralInfo.UnitD & ", System stiffness= " & Math.Round(CLOUGH_EI, 3) & vbCrLf

      ' Surface displacement with supports in place. For example, Eur/Pa = 500 and stiffness 100
      ' give 100^0.2 ≈ 2.51, so Dh.surface = Dhmax × 500 / (500 + 1256) ≈ 0.285 Dhmax.
      If Not MainPhase Then
        tempStress = (MaxDXH * (tempAVge / PA)) / (500.0# + ((tempAVge / PA) * CLOUGH_EI ^ 0.2))
        tempECHO &= MySpaceS & "*     Equation for Dh.atSurface =  Dhmax * (Eur / Pa) / (500 + (Eur / Pa) * SR ^ 0.2) = " & Math.Round(tempStress, 5) & vbCrLf
      Else
        'factor after the supports are removed
        tempStress = MaxDXH * Math.Min(1.0#, ((tempAVge / PA) / 700.0#))
        ' For example, Eur/Pa = 500 gives 0.714 of Dhmax; from 700 upward the full Dhmax is used.
        tempECHO &= MySpaceS & "*     Eq. after supports are removed Dh.atSurface =  Dhmax * Min(1, (Eur / Pa) / 700) = " & Math.Round(tempStress, 5) & vbCrLf

      End If

      ' For example, Dh.surface 0.285 with H = 10 and Hp = 4 gives Ahs = 0.285 × 7 ≈ 2.0.
      temp2 = tempStress * (tempL + tempH) / 2.0#
      tempECHO &= MySpaceS & "* Sprandel lateral displacement volume Ahs = Dh.atSurface x (H + Hp)/2 = " & Math.Round(temp2, 3) & " " & GeneralInfo.UnitD & " x " & GeneralInfo.UnitL & vbCrLf

      ' tempStress  = Dh.atSurface
      If Not MainPhase Then
        ' Continuing that example, 100^0.35 ≈ 5.01, so Aht = Ahs × (1600 + 2506) / 500 ≈ 8.2 Ahs.
        MyDistance = (temp2 * (1600.0# + (tempAVge / PA) * CLOUGH_EI ^ 0.35)) / ((tempAVge / PA))
        tempECHO &= MySpaceS & "*     Equation for total hor displacement volume, Aht = Ahs * (1600 + (Eur / Pa) * SR ^ 0.35) / (Eur / Pa) = " & Math.Round(MyDistance, 5) & vbCrLf
      Else
        MyDistance = (temp2 * (300.0# + ((tempAVge / PA)))) / ((tempAVge / PA))

        tempECHO &= MySpaceS & "*     Equation for total hor displacement volume after support removal, Aht = Ahs * (300 + (Eur / Pa)) / (Eur / Pa)= " & Math.Round(MyDistance, 5) & vbCrLf

      End If
      ' (1 - Ahs/Aht) × Aht equals Aht - Ahs; in the example, 16.4 - 2.0 ≈ 14.4.
      temp1 = (1.0# - (temp2 / MyDistance)) * (MyDistance)

      tempECHO &= MySpaceS & "* Concave horizontal displacement volume  Ahc = (1 - Ahs / Aht) * Aht " & Math.Round(temp1, 5) & vbCrLf

ESC_ERR:
      '-----------------------------------------------------
      tempECHO &= vbCrLf
      ' Both branches meet here with temp2 = Ahs, temp1 = Ahc and MyDistance = Aht. The stage
      ' ratio for the support condition converts them to vertical volumes tempH1 (sprandel) and
      ' tempH2 (concave).
      If AVGsig Then

        tempH1 = temp2 * ST.SETTL_RAT_CANT
        tempH2 = temp1 * ST.SETTL_RAT_CANT      '  Calculate Avs and Avc before taking the limitations

        tempECHO &= MySpaceS & "* Cantilever case: calculate vertical displacement volumes" & vbCrLf
        tempECHO &= MySpaceS & "* Av.sprandel = Ahs x Cantilever Factor = " & Math.Round(temp2, 5) & " x " & Math.Round(ST.SETTL_RAT_CANT, 3) & " = " & Math.Round(tempH1, 5) & vbCrLf
        tempECHO &= MySpaceS & "* Av.concave  = Ahc x Cantilever Factor = " & Math.Round(temp1, 5) & " x " & Math.Round(ST.SETTL_RAT_CANT, 3) & " = " & Math.Round(tempH2, 5) & vbCrLf

      Else

        If Not MainPhase Then

          tempH1 = ST.SETTL_RAT_SUP_INPLACE * temp2
          tempH2 = ST.SETTL_RAT_SUP_INPLACE * temp1
          tempECHO &= MySpaceS & "* Av.sprandel = Ahs x Factor supports in place = " & Math.Round(temp2, 5) & " x " & Math.Round(ST.SETTL_RAT_SUP_INPLACE, 3) & " = " & Math.Round(tempH1, 5) & vbCrLf
          tempECHO &= MySpaceS & "* Av.concave  = Ahc x Factor supports in place = " & Math.Round(temp1, 5) & " x " & Math.Round(ST.SETTL_RAT_SUP_INPLACE, 3) & " = " & Math.Round(tempH2, 5) & vbCrLf
        Else
          tempH1 = ST.SETTL_RAT_SUP_REMOVED * temp2
          tempH2 = ST.SETTL_RAT_SUP_REMOVED * temp1
          tempECHO &= MySpaceS & "* Av.sprandel = Ahs x Factor supports removed = " & Math.Round(temp2, 5) & " x " & Math.Round(ST.SETTL_RAT_SUP_REMOVED, 3) & " = " & Math.Round(tempH1, 5) & vbCrLf
          tempECHO &= MySpaceS & "* Av.concave  = Ahc x Factor supports removed = " & Math.Round(temp1, 5) & " x " & Math.Round(ST.SETTL_RAT_SUP_REMOVED, 3) & " = " & Math.Round(tempH2, 5) & vbCrLf

        End If
      End If

      ST.SETTL_Ahs = temp2
      ST.SETTL_Ahc = temp1

      ST.SETTL_AVX = MyDistance
      ST.SETTL_AVY = tempH2 + tempH1

      ST.SETTL_Avc = tempH2
      ST.SETTL_Avs = tempH1

      ' maximum sprandel settlement
      DVSmax = (3.0# * tempH1) / (tempHsprandel * ST.SETTL_DsF)
      ' DVSmax = 3 Avs / (Hsprandel × DsF). The sprandel profile below is a parabola (1 - x/L)^2
      ' over L = Hsprandel × DsF, whose area is peak × L / 3.
      ST.SETTL_Dvsmax = DVSmax
      tempECHO &= MySpaceS & "* Maximum Sprandel settlement Dv.smax = 3 * Avs / (Hsprandel * DsF) = " & Math.Round(DVSmax, 3) & vbCrLf

      'COMPUTE lateral pressures by supports & soil under existing pore water pressures
      For i = 0 To Math.Min(MyW.Nd, MyW.SpLI.GetUpperBound(0))
        ' Total pressures on each face at each node: the spring reaction, the positive or negative
        ' part of QpresI, and water. They are summed with their moments about the active wall top
        ' MyE.
        tempPE = MyW.SpLI(i).R(MyN) + Math.Abs(Math.Max(MyW.QpresI(i, MyN), 0.0#)) + MyW.WpresL(i, MyN)
        tempPI = MyW.SpRI(i).R(MyN) + Math.Abs(Math.Min(MyW.QpresI(i, MyN), 0.0#)) + MyW.WpresR(i, MyN)
        TPE += tempPE
        TPI += tempPI
        tempID += tempPE * (MyE - MyW.EL(i))
        tempOD += tempPI * (MyE - MyW.EL(i))

        ' Without a nonlinear solution, summation stops at the first node below the lower ground
        ' level whose moment is zero.
        If Not ST.SpringIsCalculated Then
          If MyW.EL(i) < tempS Then
            If MyW.M(i, MyN) = 0.0# Then
              Exit For
            End If
          End If
        End If
      Next i

      Try

        ' RS1 is the depth, below the wall top, of the resultant of the net pressure between the
        ' two faces. If this throws, H is used.
        If ELswitch = (-1) Then
          'left wall
          RS1 = Math.Abs((tempID - tempOD) / (TPE - TPI))
        ElseIf ELswitch = 1 Then
          'right wall
          RS1 = Math.Abs((tempOD - tempID) / (TPI - TPE))
        End If

      Catch ex As Exception
        RS1 = tempL
      End Try

      ' RS1 is doubled and capped at 2H, and it sets the width of the concave trough.
      RS1 = 2.0# * RS1
      RS1 = Math.Min(RS1, 2.0# * tempL)

      ' With a nonlinear solution, the width is instead twice the depth from node N to node MyXs.
      If ST.SpringIsCalculated And (Not ST.SETTL_Spring_Clough) And MaxDi <> 0.0# Then
        ' height of displacement triangle from the wall displacements
        RS1 = Math.Abs(MyW.EL(N) - MyW.EL(MyXs))
        RS1 = 2.0# * RS1
      End If

      ' tempD, the Gaussian spread, is the trough width less the peak offset DcminF·H, divided by
      ' iFP.
      tempD = (RS1 - ST.SETTL_DcminF * tempL) / ST.SETTL_iFP

      ' SETTL_nD + 1 points are allocated, and any previous profile is discarded.
      ReDim ST.SETTL_xy(ST.SETTL_nD)
      ReDim ST.SETTL_dv(ST.SETTL_nD)

      Select Case ELswitch
        Case (-1)
          ' When the left ground is higher, points run leftward from the wall X and RS2 is
          ' negative. When the right ground is higher, they run rightward from the far face. The
          ' extent is the smaller of the ground width and DsF·H.
          ST.SETTL_xy(0).X = MyW.X
          RS2 = Math.Min(MyW.X - ST.SurfaceL(0).X, ST.SETTL_DsF * tempL)

          RS2 = (-RS2)
        Case 1
          ST.SETTL_xy(0).X = MyW.X + MyW.W
          RS2 = Math.Min(ST.SurfaceR(ST.SurfaceR.GetUpperBound(0)).X - MyW.X - MyW.W, ST.SETTL_DsF * tempL)

      End Select

      ETEMP = ST.SETTL_xy(0).X
      For i = 0 To ST.SETTL_nD
        ' Evenly spaced points at the higher ground level. ETEMP keeps the wall-face X for
        ' distance measurements.
        ST.SETTL_xy(i).X = ST.SETTL_xy(0).X + (RS2 * i) / ST.SETTL_nD
        ST.SETTL_xy(i).Y = tempTEL
      Next i

      ' Ztemp is the sprandel extent, and temp4 is the distance of the concave peak from the wall.
      Ztemp = tempHsprandel * ST.SETTL_DsF
      temp4 = tempL * ST.SETTL_DcminF

      ' RS2 is reused for the NORMAL_Integrate result around temp4 with spread tempD. The peak MyY
      ' is Avc over √(2π)·tempD, the area of a unit-height Gaussian, scaled by 1/(1 - RS2).
      RS2 = NORMAL_Integrate(temp4, 0.0#, temp4, tempD, 100)
      MyY = tempH2 / ((1.0# - RS2) * (Math.Sqrt(2 * Math.PI) * tempD))

      tempECHO &= MySpaceS & "* Maximum concave settlement Dv.cmax =  Avc / ((1 - NormalDistributionIntegral) x ((2 * PI^0.5 x inFP)) = " & Math.Round(MyY, 3) & vbCrLf

      ST.SETTL_Max = 0.0
      ST.SETTL_Min = 0.0
      For i = 0 To ST.SETTL_nD

        MyX = Math.Abs(ETEMP - ST.SETTL_xy(i).X)

        ' Parabolic sprandel, zero beyond Ztemp; at x = Ztemp/2 it equals DVSmax/4.
        MyW1 = DVSmax * Math.Max((Ztemp - MyX) / Ztemp, 0.0#) ^ 2.0#                       ' Sprandel settlements Dvs
        ' Gaussian concave trough centred temp4 from the wall.
        MyTEL = MyY * Math.Exp(-((MyX - temp4) ^ 2.0#) / (2.0# * tempD ^ 2.0#))            ' Concave settlements Dvc
        ' Negative totals are clipped to 0, so SETTL_Min stays at 0.
        ST.SETTL_dv(i) = Math.Max(MyTEL + MyW1, 0.0#)

        If i >= 1 Then
          ' Trapezoid areas of each part between consecutive points. MyPhid and temp3 hold the
          ' previous point's values.
          vh2x += 0.5 * (MyTEL + MyPhid) * Math.Abs(ST.SETTL_xy(i).X - ST.SETTL_xy(i - 1).X)       'Area Vertical Concave
          vh1x += 0.5 * (MyW1 + temp3) * Math.Abs(ST.SETTL_xy(i).X - ST.SETTL_xy(i - 1).X)         'Area Vertical Sprandel
        End If
        ST.SETTL_Max = Math.Max(ST.SETTL_Max, ST.SETTL_dv(i))
        ST.SETTL_Min = Math.Min(ST.SETTL_Min, ST.SETTL_dv(i))
        MyPhid = MyTEL
        temp3 = MyW1
      Next i

      Try
        ' When the integrated concave area differs from Avc, the peak is scaled by Avc/vh2x and
        ' the profile is rebuilt. tempH2 is multiplied by the same ratio, as the echo shows.
        If vh2x <> 0.0# And tempH2 <> vh2x Then

          ST.SETTL_Max = 0.0
          ST.SETTL_Min = 0.0
          RS2 = tempH2 / vh2x                   ' Avc/Avc1

          temp2 = MyY

          MyY *= (tempH2 / vh2x)                 ' maximum concave vert. settl

          tempECHO &= MySpaceS & "* Maximum concave settlement and volume Dv.cmax adjusted for integration volumes Dvc.max = Dvc.max x Avc / Avc1=  " & Math.Round(temp2, 3) & " x " & Math.Round(RS2, 3) & "= " & Math.Round(MyY, 3) & vbCrLf

          temp1 = tempH2
          tempH2 = tempH2 * RS2
          tempECHO &= MySpaceS & "* Maximum concave settlement volume Avc adjusted for integration volumes Avc = Avc x (Avc / Avc1)=  " & Math.Round(temp1, 3) & " x " & Math.Round(RS2, 3) & "= " & Math.Round(tempH2, 3) & vbCrLf

          ST.SETTL_AVY = tempH2 + tempH1
          tempECHO &= MySpaceS & "* Total settlement volume Avt= Avc + Avs  =  " & Math.Round(ST.SETTL_AVY, 3) & vbCrLf

          For i = 0 To ST.SETTL_nD

            MyX = Math.Abs(ETEMP - ST.SETTL_xy(i).X)

            MyW1 = DVSmax * Math.Max((Ztemp - MyX) / Ztemp, 0.0#) ^ 2.0#
            MyTEL = MyY * Math.Exp(-((MyX - temp4) ^ 2.0#) / (2.0# * tempD ^ 2.0#))
            ST.SETTL_dv(i) = Math.Max(MyTEL + MyW1, 0.0#)

            ST.SETTL_Max = Math.Max(ST.SETTL_Max, ST.SETTL_dv(i))
            ST.SETTL_Min = Math.Min(ST.SETTL_Min, ST.SETTL_dv(i))
          Next i
          tempECHO &= MySpaceS & "* Max settlement = " & Math.Round(ST.SETTL_Max, 3) & GeneralInfo.UnitD & vbCrLf
        End If
        ST.SETTL_Avc = tempH2
      Catch ex As Exception
      End Try

      ' Set only after the whole profile is built. The catch below reports the stage and leaves
      ' the flag False.
      ST.SETTL_Calculated = True

    Catch ex As Exception
      MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "DEEP: Error Calculating Settlements Stage " & MyN)
      tempECHO &= MySpaceS & "* Error Calculating Settlements Stage " & MyN & vbCrLf
    End Try

  End Sub

  ''' <summary>
  ''' Merges two settlement profiles of the same stage, one from each wall, onto a common set of X
  ''' positions. Values are summed at each X, each profile is interpolated between its points, and
  ''' the summed profile is written back to both stages. It acts only when both profiles were
  ''' requested and computed, ST has its right ground higher, and STR has its left ground at or
  ''' above its right.
  ''' </summary>
  Sub Combine_SETTLEMENTS(ByRef ST As Stage, ByRef STR As Stage)
    Dim i As Integer
    Dim j As Integer
    Dim c As Integer
    Dim ListOfX() As Double
    Dim dv() As Double
    Dim k As Integer
    Dim Yi As Double
    Dim myEL As Double
    Dim tempL As Double
    Dim xL As Double
    Dim xR As Double
    Dim VAL1 As Double

    If Not ST.SETTL_Calculated Then Exit Sub
    If Not STR.SETTL_Calculated Then Exit Sub

    If Not ST.SETTL_Calc Then Exit Sub
    If Not STR.SETTL_Calc Then Exit Sub

    'This Sub combines the settlements of the left and right walls

    c = ST.SurfaceL.GetUpperBound(0)
    tempL = ST.SurfaceL(c).Y

    If tempL >= ST.SurfaceR(0).Y Then
      Exit Sub
    End If

    ' Yi, the elevation of the left-wall profile, is reused for every merged point.
    Yi = ST.SETTL_xy(0).Y

    tempL = STR.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y
    If tempL < STR.SurfaceR(0).Y Then
      Exit Sub
    End If

    c = ST.SETTL_xy.GetUpperBound(0)

    ' ListOfX starts as the left-wall X positions. Right-wall positions that match none of them
    ' exactly are added.
    ReDim ListOfX(c)

    For i = 0 To c
      ListOfX(i) = ST.SETTL_xy(i).X
    Next

    ' A For loop fixes its limit on entry, so raising j inside does not lengthen this loop.
    j = STR.SETTL_xy.GetUpperBound(0)
    For i = 0 To j
      tempL = STR.SETTL_xy(i).X

      For k = 0 To c
        If tempL = ListOfX(k) Then
          GoTo 1
        End If
      Next k
      'to reach here, the value is not equal to any of the array values
      j = j + 1
      ReDim Preserve ListOfX(j)
      ListOfX(j) = tempL
1:
    Next i

    'sort the X values from low to high
    j = ListOfX.GetUpperBound(0)

    ' Exchange sort into ascending X.
    For i = 0 To j - 1
      For k = i + 1 To j
        If ListOfX(i) > ListOfX(k) Then
          SwapValues(ListOfX(i), ListOfX(k))
        End If
      Next k
    Next i

    tempL = ListOfX(0)

    VAL1 = ListOfX(j)

    ' Points outside the span between the first and last right-surface X are removed. Two or fewer
    ' remaining points abandon the merge with both profiles unchanged.
    xL = ST.SurfaceR(0).X
    xR = ST.SurfaceR(ST.SurfaceR.GetUpperBound(0)).X

    'remove the points beyond the right end of the excavation
11:
    ' Entries above xR are cut from the end, and the scan restarts at label 11 after each shrink.
    j = ListOfX.GetUpperBound(0)
    For i = j To 0 Step -1
      If ListOfX(i) > xR Then
        j = j - 1
        If j <= 1 Then Exit Sub      'consider that it does not intersect any wall
        ReDim Preserve ListOfX(j)
        GoTo 11
      End If
    Next i

    'remove the points before the left end of the excavation
2:
    ' Entries below xL are removed by shifting the rest down, and the scan restarts after each
    ' removal.
    j = ListOfX.GetUpperBound(0)
    For i = 0 To j
      If ListOfX(i) < xL Then
        For k = i To j - 1
          ListOfX(k) = ListOfX(k + 1)
        Next k
        j = j - 1
        If j <= 1 Then Exit Sub      'consider that it does not intersect any wall
        ReDim Preserve ListOfX(j)
        GoTo 2
      End If
    Next i

    j = ListOfX.GetUpperBound(0)
    ReDim dv(ListOfX.GetUpperBound(0))
    'Find total settlement in each section
    For i = 0 To ListOfX.GetUpperBound(0)
      ' An exact X match adds that left-wall value.
      myEL = ListOfX(i)

      For k = 0 To ST.SETTL_xy.GetUpperBound(0)
        If myEL = ST.SETTL_xy(k).X Then
          dv(i) += ST.SETTL_dv(k)
          Exit For
        End If
      Next k
      'values in between two points of the left wall settlements are interpolated
      If i < ListOfX.GetUpperBound(0) And i > 0 Then
        ' An interior position between two left-wall points adds the linear interpolation.
        ' Left-wall X increases along its array.
        For k = 0 To ST.SETTL_xy.GetUpperBound(0) - 1
          If ST.SETTL_xy(k).X < myEL And ST.SETTL_xy(k + 1).X > myEL Then
            tempL = Find_VALinBetweenX(ListOfX(i), ST.SETTL_xy(k).X, ST.SETTL_dv(k), ST.SETTL_xy(k + 1).X, ST.SETTL_dv(k + 1))
            dv(i) += tempL
          End If
        Next k
      End If

    Next i
    For i = 0 To ListOfX.GetUpperBound(0)
      myEL = ListOfX(i)

      For k = 0 To STR.SETTL_xy.GetUpperBound(0)
        If myEL = STR.SETTL_xy(k).X Then
          dv(i) += STR.SETTL_dv(k)
          Exit For
        End If
      Next k
      'values in between two points of the right wall settlements are interpolated
      If i < ListOfX.GetUpperBound(0) And i > 0 Then
        ' The right-wall profile runs with decreasing X, so the bracketing test is reversed.
        For k = 0 To STR.SETTL_xy.GetUpperBound(0) - 1
          If STR.SETTL_xy(k).X > myEL And STR.SETTL_xy(k + 1).X < myEL Then
            tempL = Find_VALinBetweenX(ListOfX(i), STR.SETTL_xy(k).X, STR.SETTL_dv(k), STR.SETTL_xy(k + 1).X, STR.SETTL_dv(k + 1))
            dv(i) += tempL
          End If
        Next k
      End If

    Next i

    tempL = 0.0#
    xL = 0.0#
    For i = 0 To ListOfX.GetUpperBound(0)
      tempL = Math.Max(tempL, dv(i))
    Next

    ' Both stages' arrays are resized and overwritten with the merged values at elevation Yi.
    ReDim Preserve ST.SETTL_xy(ListOfX.GetUpperBound(0))
    ReDim Preserve STR.SETTL_xy(ListOfX.GetUpperBound(0))
    ReDim Preserve ST.SETTL_dv(ListOfX.GetUpperBound(0))
    ReDim Preserve STR.SETTL_dv(ListOfX.GetUpperBound(0))
    STR.SETTL_Max = 0.0#
    ST.SETTL_Min = 0.0#
    For i = 0 To ListOfX.GetUpperBound(0)
      ST.SETTL_xy(i).X = ListOfX(i)
      ST.SETTL_xy(i).Y = Yi
      STR.SETTL_xy(i).X = ListOfX(i)
      STR.SETTL_xy(i).Y = Yi
      ST.SETTL_dv(i) = dv(i)
      STR.SETTL_dv(i) = dv(i)
      ST.SETTL_Max = Math.Max(ST.SETTL_Max, dv(i))
      ST.SETTL_Min = Math.Min(ST.SETTL_Min, dv(i))
      STR.SETTL_Max = Math.Max(ST.SETTL_Max, dv(i))
      STR.SETTL_Min = Math.Min(ST.SETTL_Min, dv(i))
    Next i

  End Sub

  ''' <summary>
  ''' Pairs stages by index. A failure on one stage is swallowed so later stages still merge, and
  ''' STR needs at least as many stages as ST.
  ''' </summary>
  Sub Combine_SETTLEMENTS_AllStages(ByRef ST() As Stage, ByRef STR() As Stage)
    Dim i As Integer
    For i = 0 To ST.GetUpperBound(0)
      Try
        Combine_SETTLEMENTS(ST(i), STR(i))
      Catch ex As Exception
      End Try

    Next
  End Sub

  ''' <summary>
  ''' Sums A·E·|cos angle| / (Lfree·S) over active, non-pile supports of type 1 or 2 attached to
  ''' wall Windex. The average is then divided by γw·hSP to make it dimensionless. Returns -1 when
  ''' no support qualifies or any lookup fails.
  ''' </summary>
  Function STORER_EquivalentStrutStiffness(ByRef MyN As Integer, ByRef SP() As Support, ByRef STR() As Strut, ByRef ST As Stage, ByRef MyI As ProjectInformation, ByRef GWT As GroundWater, ByRef Windex As Integer, ByRef hSP As Double) As Double
    'This function computes strut stiffness Ksp for STORER as described by
    'Sabatini et al. FHWA-IF-99015, (5-8, pg.80)

    'Ksp = A*Es / (Lfree * s)

    'Where
    'A:Strut cross sectional area
    'ES= Strut modulus of elasticity
    'Lfree=length of strut not involved in ground
    's = Strut spacing
    Dim ConvAE As Double = MyI.ConvAE
    Dim ConvG As Double = MyI.ConvG
    Dim ConvE As Double = MyI.ConvE
    Dim GammaW As Double
    Dim AE As Double
    Dim Es As Double
    Dim KSPi As Double
    Dim KSP As Double

    Dim Ninc As Integer
    Dim i As Integer
    Dim tempK As Double

    Ninc = 0
    KSP = -1.0

    Try
      ' Water unit weight from the ground-water record, converted by ConvG.
      GammaW = GWT.g * ConvG

      For i = 0 To SP.GetUpperBound(0)
        If SP(i).IsActive(MyN) And Not SP(i).IsPile Then
          If SP(i).Type = 1 Or SP(i).Type = 2 Then

            If SP(i).WallIndex = Windex Or SP(i).WallIndexEnd = Windex Then

              AE = STR(SP(i).Index).A * ConvAE
              Es = STR(SP(i).Index).E * ConvE
              KSPi = AE * Es * Math.Abs(Math.Cos(SP(i).Angle * Math.PI / 180.0#)) / (SP(i).Lfree * SP(i).S)
              tempK += KSPi
              Ninc += 1
            End If
          End If
        End If
      Next i

      'average support stiffness, normalized
      If Ninc >= 1 Then
        ' For example, two struts of 1000 each with γw = 0.0624 and hSP = 4 give 1000 / 0.2496 ≈
        ' 4006.
        KSP = tempK / (Ninc * GammaW * hSP)
      End If
    Catch ex As Exception
      KSP = -1.0
    End Try

    STORER_EquivalentStrutStiffness = KSP
  End Function

  ''' <summary>
  ''' Fills s with 20 result rows and one column per stage, plus a label column 0 when
  ''' IncludeHeaderB is set. Entries that were not calculated read "N/C".
  ''' </summary>
  Sub GenerateTableForSettlementsVsStages(ByRef ST() As Stage, ByRef s(,) As String, ByRef IncludeHeaderB As Boolean)
    Dim i As Integer
    Dim j As Integer
    Dim SteCal1 As String
    Dim SteCal2 As String
    Dim tempStrD As String
    Dim tempStrC As String

    j = ST.GetUpperBound(0)
    Dim NN As Integer

    ' NN shifts the stage columns right by one when labels occupy column 0.
    If IncludeHeaderB Then NN = 1
    ReDim s(19, j + NN)

    If IncludeHeaderB Then
      s(0, 0) = "Stage" 'Stage being calculated
      s(1, 0) = "Basal FS Calculated"
      s(2, 0) = "Basal FS" 'Basal FS
      s(3, 0) = "System Stiffness Calc."
      s(4, 0) = "System Stiffness EI/(gw h^4)" 'System Stiffness, dimensionless
      s(5, 0) = "Predicted Max. Wall Dx Clough (with modifications)"
      s(6, 0) = "Predicted Max. Wall Dx Clough (% Hexcavation)"

      s(7, 0) = "Predicted Max. Settlement" 'Max settlement predicted from the distribution
      s(8, 0) = "Factor Soil Modulus Am"
      s(9, 0) = "Factor Strut Stiffness As"
      s(10, 0) = "Factor Preloading Apl"
      s(11, 0) = "Factor Exc. Width Ab"
      s(12, 0) = "Factor tiebacks remain in place Acs"
      s(13, 0) = "Horizontal Dx at Surface" 'dx surface
      s(14, 0) = "Horizontal volume sprandel Ahs" 'Horizontal sprandel volume
      s(15, 0) = "Horizontal volume concave Ahc" 'concave displacement volume
      s(16, 0) = "Total horizontal volume Avx" 'Total horizontal volume
      s(17, 0) = "Vertical volume sprandel Avs" 'Vertical sprandel volume
      s(18, 0) = "Vertical volume concave Avc" 'Vertical concave volume
      s(19, 0) = "Total vertical volume Avz" 'Total vertical volume
    End If

    For i = 0 To j
      s(0, i + NN) = ST(i).Name
      If ST(i).FS_BasalIsCalculated Then
        SteCal1 = "Yes"
        ' The rounded Double is assigned to a String through implicit conversion.
        SteCal2 = Math.Round(ST(i).FS_BasalStability, 3)
      Else
        SteCal1 = "No"
        SteCal2 = "N/C"
      End If
      s(1, i + NN) = SteCal1 'Basal FS calc?
      s(2, i + NN) = SteCal2

      If ST(i).Clough_IsCalculated Then
        SteCal1 = "Yes"
        SteCal2 = Math.Round(ST(i).EI_Stiff, 1)
        tempStrD = Math.Round(ST(i).DX_Clough, 3)
        tempStrC = Math.Round(ST(i).DX_CloughP, 3)
      Else
        SteCal1 = "No"
        SteCal2 = "N/C"
        tempStrD = "N/C"
        tempStrC = "N/C"
      End If
      s(3, i + NN) = SteCal1 'System Stiffness calc?
      s(4, i + NN) = SteCal2
      s(5, i + NN) = tempStrD
      s(6, i + NN) = tempStrC

      If ST(i).SETTL_Calculated Then
        SteCal1 = Math.Round(ST(i).SETTL_Max, 3)
      Else
        SteCal1 = "N/C"
      End If
      s(7, i + NN) = SteCal1

      ' Factor rows default to the neutral value 1 unless factors were applied to a calculated
      ' stage.
      s(8, i + NN) = "1"
      s(9, i + NN) = "1"
      s(10, i + NN) = "1"
      s(11, i + NN) = "1"
      s(12, i + NN) = "1"

      If ST(i).Clough_IsCalculated Then
        If ST(i).Clough_Factors Then
          s(8, i + NN) = Math.Round(ST(i).SETTL_Am, 3)
          s(9, i + NN) = Math.Round(ST(i).SETTL_As, 3)
          s(10, i + NN) = Math.Round(ST(i).SETTL_Apl, 3)
          s(11, i + NN) = Math.Round(ST(i).SETTL_Ab, 3)

          s(12, i + NN) = Math.Round(ST(i).SETTL_Acs, 3)

        End If
      End If

      If ST(i).SETTL_Calculated Then
        s(13, i + NN) = Math.Round(ST(i).SETTL_DxSurface, 3)
        s(14, i + NN) = Math.Round(ST(i).SETTL_Ahs, 3)
        s(15, i + NN) = Math.Round(ST(i).SETTL_Ahc, 3)
        s(16, i + NN) = Math.Round(ST(i).SETTL_AVX, 3)
        s(17, i + NN) = Math.Round(ST(i).SETTL_Avs, 3)
        s(18, i + NN) = Math.Round(ST(i).SETTL_Avc, 3)
        s(19, i + NN) = Math.Round(ST(i).SETTL_AVY, 3)
      Else
        s(13, i + NN) = "N/C"
        s(14, i + NN) = "N/C"
        s(15, i + NN) = "N/C"
        s(16, i + NN) = "N/C"
        s(17, i + NN) = "N/C"
        s(18, i + NN) = "N/C"
        s(19, i + NN) = "N/C"
      End If

    Next i

  End Sub

End Module
