' Builds and uses the soil data along the vertical sides of a slope slice, solves the slice's
' force balance, and defines a soil nail record with its text round-trip. SetSideSoilProperties
' samples friction, cohesion, Ko and effective vertical stress at points down one side.
' PassSideParameters hands those arrays across the interface between neighbouring slices.
' IntegrateSideResistance integrates them into a side shear resistance. SetCosAnSinAn caches
' trigonometric values that SetSliceForceBalance then reads. SoilNail.ToString and FromString must
' keep the same field order and the same version thresholds.
Imports NORNETO.MOD_SoilCodes
Imports CBIOS4NET
Imports NORNETO.MOD_DesignSectionGeneric
Imports NORNETO.ModBorings
Imports NORNETO.MODprojectInfo
Imports NORNETO.MOD_PlateBearing
Imports NORNETO.MOD_DrawExcavation
Imports NORNETO.MOD_NewDrawingFunctions
Imports NORNETO.ModMain
Imports Xafe
Imports DeepEx
Imports NORNETO.MOD_DesignSections

Partial Module MOD_SlopeStabl

    Partial Public Class SlopeSlice
        ''' <summary>
        ''' Samples the slice side from its top (ZT1 or ZT2) down to its base point (Zs1 or Zs2), at
        ''' the X of that point, filling the five arrays in step. The arrays are ReDim'd here, so
        ''' the caller's arrays are replaced, and every array has upper bound j.
        ''' </summary>
        Public Sub SetSideSoilProperties(ByRef LeftSide As Boolean, ByRef DIV As Double, ByRef FRT() As Double, ByRef CT() As Double, ByRef EL1() As Double, ByRef SVE1() As Double, ByRef MyKo() As Double, ByRef DS As MOD_DesignSections.DesignSection,
                                         ByRef MyN As Integer, ByRef MyB As ModBorings.Boring, ByRef tempUserCode As MOD_SoilCodes.General_SoilCode, ByRef MySoils() As MODsoils.Soil)
            Dim i As Integer
            Dim j As Integer
            Dim dH As Double
            Dim ELA1 As Double
            Dim ELA2 As Double
            Dim qfluid As Double
            Dim gF As Double
            Dim XB As Double
            Dim MySoil As MODsoils.Soil
            If LeftSide = True Then
                ELA1 = Me.ZT1
                ELA2 = Me.Zs1
                gF = Me.YWL_EL
                XB = Me.Xs1
            Else
                ELA1 = Me.ZT2
                ELA2 = Me.Zs2
                gF = Me.YWR_EL
                XB = Me.Xs2
            End If
            ' CInt rounds to the nearest integer, with halves going to the even value. For a top
            ' of 10, a base of 7.5 and DIV 1, the ratio 2.5 gives j = 2, so the points are 10,
            ' 8.75 and 7.5.
            j = CInt((ELA1 - ELA2) / DIV)
            If ELA1 > ELA2 Then
                ' A side shorter than half a division would round to j = 0. Forcing j to 1 keeps
                ' both the top and the base as separate sample points.
                j = Math.Max(j, 1)
            End If
            dH = ELA1 - ELA2
            ReDim FRT(j)
            ReDim CT(j)
            ReDim EL1(j)
            ReDim SVE1(j)
            ReDim MyKo(j)
            EL1(0) = ELA1
            ' When the top equals the base, j is 0, so this overwrites EL1(0) and the side has a
            ' single point.
            EL1(j) = ELA2
            If ELA2 < ELA1 And j > 0 Then
                For i = 1 To j - 1
                    ' Interior points are spaced evenly by dH/j, so the last segment is not left
                    ' longer than the others.
                    EL1(i) = EL1(0) - dH * i / j
                Next
            End If
            For i = 0 To j
                MySoil = SoilAt_XYZ(MyN, XB, EL1(i), DS, MyB, MySoils, tempUserCode, True, DS.UseCustomLineMode, False, False)
                FRT(i) = MySoil.FR
                ' Ko = 1 - sin(FR). The angle goes straight to Math.Sin, so FR must already be in
                ' radians.
                MyKo(i) = 1 - Math.Sin(FRT(i))
                CT(i) = MySoil.c

                ' Pore pressure is the water head above the point times the fluid unit weight and
                ' ConvG. Points above the water level gF get zero.
                qfluid = Math.Max(0, gF - EL1(i)) * DS.Water(0).g * DS.ProjectInfo.ConvG
                SVE1(i) = SVE(MyN, XB, EL1(i), gF, qfluid, MyB, False, DS.ProjectInfo.UnitSystem, MySoils, DS, False, DS.UseCustomLineMode, tempUserCode, False)

            Next
        End Sub
        ''' <summary>
        ''' Copies the side data from S1 to S2, element by element. With optionPassR True, S1's
        ''' right side becomes S2's left side. Otherwise S1's left side becomes S2's right side. The
        ''' target side is resized first to the source's upper bound.
        ''' </summary>
        Public Sub PassSideParameters(ByRef S1 As SlopeSlice, ByRef S2 As SlopeSlice, optionPassR As Boolean)
            Dim tempN As Integer
            Dim i As Integer

            If optionPassR = True Then
                tempN = S1.SideR_Z.GetUpperBound(0)
                S2.RedimSideParameters(True, tempN)
                For i = 0 To tempN
                    S2.SideL_c(i) = S1.SideR_c(i)
                    S2.SideL_FR(i) = S1.SideR_FR(i)
                    S2.SideL_Ko(i) = S1.SideR_Ko(i)
                    S2.SideL_SVE(i) = S1.SideR_SVE(i)
                    S2.SideL_Z(i) = S1.SideR_Z(i)
                Next
            Else
                tempN = S1.SideL_Z.GetUpperBound(0)
                S2.RedimSideParameters(False, tempN)
                For i = 0 To tempN
                    S2.SideR_c(i) = S1.SideL_c(i)
                    S2.SideR_FR(i) = S1.SideL_FR(i)
                    S2.SideR_Ko(i) = S1.SideL_Ko(i)
                    S2.SideR_SVE(i) = S1.SideL_SVE(i)
                    S2.SideR_Z(i) = S1.SideL_Z(i)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Uses the trapezoid rule over each side's sample points, on both sides. Friction uses
        ''' Ko·SV·tan(FR) and cohesion uses c. The friction sum is scaled by DX/2 and the cohesion
        ''' sum by DX/4·Cred, and the function returns their total. SUMFT and SUMFC are also
        ''' returned through ByRef. Example: one segment from Z 10 to 8, Ko 0.5, SV 20 and 40,
        ''' tan(FR) 0.5 gives 2·(5+10) = 30, and with DX = 1 that gives SUMFT = 15.
        ''' </summary>
        Public Function IntegrateSideResistance(ByRef UseSVmax As Double, ByRef SVmax As Double,
                                                ByRef Cred As Double, ByRef SUMFT As Double, ByRef SUMFC As Double) As Double
            Dim i As Integer
            Dim j As Integer
            Dim SV1 As Double
            Dim SV2 As Double
            Dim B As Double
            Dim ZT As Double

            ZT = 0.5 * (Me.Zs1 + Me.Zs2)
            B = 0.5 * (Me.ZT1 + Me.ZT2)
            SUMFT = 0
            SUMFC = 0

            Dim tempN As Integer
            tempN = SideL_Z.GetUpperBound(0)
            ' A side with only one sample point (upper bound 0) adds nothing.
            If tempN > 0 Then
                For i = 0 To tempN - 1
                    'left side:
                    j = i + 1
                    SV1 = Me.SideL_SVE(i)
                    SV2 = Me.SideL_SVE(j)
                    ' A UseSVmax of -1 (the numeric value of VB True) caps both end stresses at
                    ' SVmax before they are multiplied.
                    If UseSVmax = -1 Then
                        SV1 = Math.Min(SV1, SVmax)
                        SV2 = Math.Min(SV2, SVmax)
                    End If
                    ' Z falls with the index, so Z(i) - Z(j) is positive when the side runs from
                    ' its top down to its base.
                    SUMFT = SUMFT + (Me.SideL_Z(i) - Me.SideL_Z(j)) * _
                       (Me.SideL_Ko(i) * SV1 * Math.Tan(Me.SideL_FR(i)) _
                   + Me.SideL_Ko(j) * SV2 * Math.Tan(Me.SideL_FR(j)))
                    SUMFC = SUMFC + (Me.SideL_Z(i) - Me.SideL_Z(j)) * (Me.SideL_c(i) + Me.SideL_c(j))
                Next
            End If


            tempN = SideR_Z.GetUpperBound(0)
            If tempN > 0 Then
                For i = 0 To tempN - 1
                    'Right side:
                    j = i + 1
                    SV1 = Me.SideR_SVE(i)
                    SV2 = Me.SideR_SVE(j)
                    If UseSVmax = -1 Then
                        SV1 = Math.Min(SV1, SVmax)
                        SV2 = Math.Min(SV2, SVmax)
                    End If
                    SUMFT = SUMFT + (Me.SideR_Z(i) - Me.SideR_Z(j)) * _
                       (Me.SideR_Ko(i) * SV1 * Math.Tan(Me.SideR_FR(i)) _
                   + Me.SideR_Ko(j) * SV2 * Math.Tan(Me.SideR_FR(j)))

                    SUMFC = SUMFC + (Me.SideR_Z(i) - Me.SideR_Z(j)) * (Me.SideR_c(i) + Me.SideR_c(j))
                Next
            End If
            SUMFT = SUMFT * (Me.DX / 2)
            SUMFC = SUMFC * (Me.DX / 4 * Cred)
            IntegrateSideResistance = SUMFT + SUMFC
        End Function

        ''' <summary>
        ''' Gives the fluid force on the base as gFluid times the submerged vertical extent times
        ''' the mean head. Example: ends at 6 and 2 with fluid at 4 clip Z1 to 4, giving DZ1 = 0,
        ''' DZ2 = 2 and a result of gFluid·2·2/2 = 2·gFluid.
        ''' </summary>
        Public Function FluidForceAtBase(ByRef ELfluid As Double, ByRef gFluid As Double, ByRef MyWidth As Double) As Double
            Dim Z1 As Double
            Dim Z2 As Double
            Dim DZ1 As Double
            Dim DZ2 As Double

            Z1 = Me.Zs1
            Z2 = Me.Zs2
            ' When Zs1 is lower, the two are swapped through SwapValues, so the code below treats
            ' Z1 as the upper end.
            If (Z1 < Z2) Then
                SwapValues(Z1, Z2)
            End If
            ' A fluid level at or below the lower end of the base gives no force.
            If (ELfluid <= Z2) Then
                Return 0
            Else
                If (ELfluid < Z1) Then
                    Z1 = ELfluid
                End If
                DZ1 = ELfluid - Z1
                DZ2 = ELfluid - Z2
                Return (gFluid * (Z1 - Z2) * (DZ1 + DZ2) / 2.0)
            End If
        End Function

        ''' <summary>
        ''' First sums the vertical loads: UtF·cos(aT), the weight scaled by (1 - Az), surface and
        ''' support loads, and the interslice shears signed by DR_Side. It then resolves that total
        ''' normal to the base with anDIR, subtracts UbF and the SFX component, and adds the net
        ''' interslice normal force signed by DR_Side.
        ''' </summary>
        Public Function CalculateQn(ByRef S As SlopeSlice) As Double
            'STEP 5
            'APPENDIX C
            Dim tempL1 As Double

            tempL1 = S.UtF * Math.Cos(S.aT) _
            + S.Wn * (1 - S.Az) + S.QsurY + S.FsupY _
            - S.DR_Side * S.TL + S.DR_Side * S.TR

            CalculateQn = tempL1 * Math.Cos(S.anDIR) _
            - S.UbF - S.SFX * Math.Sin(S.anDIR) _
            + (S.EiL - S.EiR) * S.DR_Side * Math.Sin(S.anDIR)

        End Function
        ''' <summary>
        ''' SetSliceForceBalance reads CosAn, SinAn and tanFR, so call this whenever an or FR
        ''' change, before the balance is solved.
        ''' </summary>
        Public Sub SetCosAnSinAn()
            Me.CosAn = Math.Cos(Me.an)
            Me.SinAn = Math.Sin(Me.an)
            Me.tanFR = Math.Tan(Me.FR)
        End Sub
        ''' <summary>
        ''' Solves the interslice normal force E on one side of the slice from the known force on
        ''' the other side. The matching shear is then taken as E times MP_F_xR or MP_F_xL. mBase
        ''' scales the base friction and cohesion terms, and a value of 0 removes them. SetLeftSideB
        ''' False solves the right side from EiL and TL. True solves the left side from EiR and TR.
        ''' </summary>
        Public Sub SetSliceForceBalance(ByRef mBase As Integer, ByRef tempFS As Double, ByRef SetLeftSideB As Boolean)
            Dim tempA As Double
            Dim tempB As Double
            Dim tempC As Double
            Dim tempE As Double
            Dim tempF As Double


            ' tempA is the divisor of the general solution. It becomes zero when cos(an) equals
            ' mBase·tanFR·sin(an)/FS, and that case goes to the Else branch instead.
            tempA = Me.CosAn - mBase * Me.tanFR * Me.SinAn / tempFS
            tempB = mBase * Me.c * Me.L * Me.SinAn / tempFS
            tempC = mBase * Me.c * Me.L * Me.CosAn / tempFS
            'NOTE: Added side-forces. 1 / 14 / 2005
            If tempA <> 0 Then
                tempE = Me.SinAn + mBase * Me.tanFR * Me.CosAn / tempFS
                tempF = Me.SUM_FX + tempC + (Me.SUM_FY + tempB) * tempE / tempA
                If SetLeftSideB = False Then
                    ' With MP_F_xR = 0 this reduces to EiR = tempF + EiL + TL·tempE/tempA, and TR
                    ' becomes 0.
                    Me.EiR = (tempF + Me.EiL + Me.TL * tempE / tempA) / (1 + tempE * Me.MP_F_xR)
                    Me.TR = Me.EiR * Me.MP_F_xR
                Else
                    'STEP 7
                    Me.EiL = (Me.EiR + Me.TR * tempE / tempA - tempF) / (1 - tempE * Me.MP_F_xL)
                    Me.TL = Me.EiL * Me.MP_F_xL
                End If
            Else    'tempA = 0
                ' With tempA zero, the balance is rewritten using the base normal from the
                ' vertical sum divided by CosAn, and tan(an) takes the place of the tempE/tempA
                ' ratio.
                tempE = (Me.SUM_FY + tempB) / Me.CosAn
                tempF = Me.SUM_FX + tempC + Me.SinAn * tempE
                Try
                    If SetLeftSideB = False Then
                        Me.EiR = (Me.EiL - Math.Tan(Me.an) * Me.TL - tempF) / (1 - Math.Tan(Me.an) * Me.MP_F_xR)
                        Me.TR = Me.EiR * Me.MP_F_xR
                    Else
                        Me.EiL = (tempF + Me.EiR - Math.Tan(Me.an) * Me.TR) / (1 + Math.Tan(Me.an) * Me.MP_F_xL)
                        Me.TL = Me.EiL * Me.MP_F_xL
                    End If
                Catch ex As Exception
                    If SetLeftSideB = False Then
                        Me.EiR = 0
                        Me.TR = 0
                    Else
                        Me.EiL = 0
                        Me.TL = 0
                    End If
                End Try
            End If
        End Sub

    End Class
    Partial Public Class SoilNail
        Public TiebackIndex As Integer
        Public Ltotal As Double
        Public Lfree As Double
        Public Lfix As Double
        Public Angle As Double
        Public AnglePlate As Double
        Public Emat As Double 'modulus of elasticity of Nail
        Public IsPermanent As Boolean
        Public ExamineInternal As Boolean
        Public X As Double 'start of soil nail
        Public Z As Double
        Public X1 As Double 'free-fix length
        Public Z1 As Double
        Public X2 As Double 'end of soil nail (bond length position)
        Public Z2 As Double
        ''' <summary>
        ''' Set to 10 in the constructor and written and read with the nail record.
        ''' </summary>
        Public nDIV As Double
        Public DL As Double
        Public UsePercentageLoss As Boolean
        ''' <summary>
        ''' Per-stage arrays, indexed alongside IsActive. The constructor and FromString size them
        ''' through RedimInputParameters.
        ''' </summary>
        Public UseCustomCap() As Boolean
        Public CustomCap() As Double
        Public TshearMax() As Double
        Public XintShear() As Double
        Public ZintShear() As Double
        Public XintShearMAX() As Double
        Public ZintShearMAX() As Double
        Public IintShearMAX() As Double
        Public DRside() As Integer 'determines if to add or subtract force from side
        Public Fi(,) As Double 'angle of shear
        Public T(,) As Double
        Public M(,) As Double
        Public Xi() As Double
        Public Zi() As Double
        Public qU(,) As Double
        Public SFu(,) As Double
        Public SFdistribute(,) As Double
        Public SFdistributeMOB(,) As Double
        Public FXmobilized(,) As Double
        Public MOB_Factor(,) As Double
        Public Fhead() As Double
        Public FheadMax As Double
        Public FheadMaxGlobal As Double
        Public StressCheck() As Double
        Public StressCheckGEO() As Double 'stress check for grout yielding
        Public StressCheckSTR() As Double 'stress check for reinfocing bar bending
        Public StressCheckSTRV() As Double 'stress check for reinfocing bar yielding
        Public StressCheckMax As Double
        Public StressCheckMaxSTR As Double
        Public StressCheckMaxSTRV As Double
        Public StressCheckMaxGEO As Double
        Public Pall() As Double
        Public PallSTR() As Double
        Public MultSRT() As Double
        Public PultGEO() As Double
        Public FSgeoSKIN() As Double
        Public Rmax As Double
        Public Rmin As Double
        Public RmaxGlobal As Double
        Public RminGlobal As Double
        Public StressCheckMaxGlobal As Double
        Public StressCheckMaxSTRGlobal As Double
        Public StressCheckMaxGEOGlobal As Double
        Public iSTmaxCHK As Integer
        Public iSTmaxSTR As Integer
        Public iSTmaxGEO As Integer
        Public FS_STR() As Double
        Public FS_GEO() As Double
        Public UsePlate As Boolean
        Public PlateIndex As Integer
        Public PlateBearingStrengthGEO() As Double
        Public PlateBearingStrengthSTR() As Double
        Public PlateBendingStrength() As Double
        Public PlateBendingM() As Double
        Public PlateRATM() As Double
        Public PlateRATP() As Double
        Public PlateRATMmax As Double
        Public PlateRATPmax As Double
        Public PlateRATMmaxGlobal As Double
        Public PlateRATPmaxGlobal As Double
        Public PlatePositionOption As Integer
        Public PlateConnectOffset As Double
        ''' <summary>
        ''' In FromString this defaults to the nail start (X, Z), and it is only overwritten for
        ''' version 9.041 or later.
        ''' </summary>
        Public PlateConnectPosition As Dpoint
        Public PlateUseUserStrength As Boolean
        Public PlateUserStrength As Double
        Public PlatePunchingPerimeter() As Double
        Public PlatePunchingArea() As Double
        Public PlatePunchingDistance() As Double
        Public DetectPath As DetectionPath
        ''' <summary>
        ''' nST is passed to RedimInputParameters and SetActiveFrom, and nACT to SetActiveFrom. The
        ''' length is computed once all four coordinates are set and is rounded to three decimals.
        ''' With Lfree at 0, the whole length starts as Lfix. The defaults for S and DL depend on
        ''' GeneralInfo.UnitSystem.
        ''' </summary>
        Public Sub New(ByRef nST As Integer, ByRef nACT As Integer,
         ByRef MyX As Double, ByRef MyZ As Double, ByRef MyX2 As Double, ByRef MyZ2 As Double, ByRef MyIndex As Integer)

            Me.X = MyX
            Me.Z = MyZ
            Me.X2 = MyX2
            Me.Z2 = MyZ2
            Ltotal = Me.CalcLtotal()
            Ltotal = Math.Round(Ltotal, 3)
            Me.Lfree = 0.0
            Me.Lfix = Me.Ltotal - Me.Lfree
            Me.SetAngle()
            Me.TiebackIndex = MyIndex
            Me.RedimInputParameters(nST)
            Me.nDIV = 10
            Me.SetActiveFrom(nACT, nST, True, False)
            If GeneralInfo.UnitSystem = 1 Then
                Me.S = 7
                Me.DL = 0.5
            Else
                Me.S = 1.8
                Me.DL = 0.25
            End If


        End Sub
        ''' <summary>
        ''' Writes the record in this order: a name line; a line with the index, lengths, angle, S
        ''' and flags; a coordinates line; UsePercentageLoss; AnglePlate, from 8.191; the stage
        ''' upper bound n followed by n+1 stage lines; the plate options, from 9.04; and the
        ''' connection point and facing, from 9.041. Values are joined with DIVS and formatted by
        ''' string concatenation.
        ''' </summary>
        Public Function ToString(ByRef DIVS As String, ByRef MyVER As Double) As String
            Dim i As Integer
            Dim n As Integer
            If Me.Name = "" Then
                ' An empty name is replaced by a single space, which also changes the object, so
                ' the name line always holds a character.
                Me.Name = " "
            End If
            ToString = Me.Name & vbCrLf
            ToString = ToString & Me.TiebackIndex & DIVS &
            Me.Ltotal & DIVS & Me.Lfree & DIVS & Me.Lfix & DIVS & Me.Angle & DIVS &
            Me.S & DIVS & Me.IsPermanent & DIVS & Me.ExamineInternal & DIVS & Me.IncludeShear & DIVS
            ToString = ToString & Me.X & DIVS & Me.Z & DIVS & Me.X1 & DIVS & Me.Z1 & DIVS & Me.X2 & DIVS & Me.Z2 & DIVS & Me.nDIV & DIVS & Me.DL & vbCrLf
            ToString = ToString & Me.UsePercentageLoss & vbCrLf
            If MyVER >= 8.191 Then
                ToString = ToString & Me.AnglePlate & vbCrLf
            End If
            n = Me.IsActive.GetUpperBound(0)
            ToString = ToString & n & vbCrLf
            For i = 0 To n
                ToString = ToString & Me.IsActive(i) & DIVS & Me.UseCapacityLoss(i) &
                DIVS & Me.CapLoss(i) & DIVS & Me.Tcorroded(i) & DIVS & Me.UseCustomCap(i) &
                DIVS & Me.CustomCap(i) & vbCrLf
            Next
            If MyVER >= 9.04 Then
                ToString = ToString & Me.UsePlate & DIVS
                ToString = ToString & Me.PlateIndex & DIVS
                ToString = ToString & Me.PlatePositionOption & DIVS
                ToString = ToString & Me.PlateConnectOffset & DIVS
                ToString = ToString & Me.PlateUseUserStrength & DIVS
                ToString = ToString & Me.PlateUserStrength & vbCrLf
            End If
            If MyVER >= 9.041 Then
                ToString = ToString & Me.PlateConnectPosition.X & DIVS
                ToString = ToString & Me.PlateConnectPosition.Y & DIVS
                ToString = ToString & Me.ConnectToFacing & DIVS
                ToString = ToString & Me.FacingIndex & vbCrLf
            End If
        End Function
        ''' <summary>
        ''' Reads a record written by ToString, in the same order. n is passed ByRef to every
        ''' GetTextToCharNew call as the read position. Calls that pass DIVS match the fields
        ''' ToString follows with DIVS, and calls without it match the fields that end a line.
        ''' Numbers and flags are parsed with CDbl, CInt and CBool, so the text has to use the same
        ''' format ToString produced.
        ''' </summary>
        Public Sub FromString(ByRef n As Integer, ByRef e As String, ByRef DIVS As String, ByRef MyVER As Double)
            Dim i As Integer
            Dim k As Integer
            Dim tempS As String

            Me.Name = GetTextToCharNew(e, n)
            Me.TiebackIndex = CInt(GetTextToCharNew(e, n, DIVS, True))
            Me.Ltotal = CDbl(GetTextToCharNew(e, n, DIVS, True))
            Me.Lfree = CDbl(GetTextToCharNew(e, n, DIVS, True))
            Me.Lfix = CDbl(GetTextToCharNew(e, n, DIVS, True))
            Me.Angle = CDbl(GetTextToCharNew(e, n, DIVS, True))
            Me.S = CDbl(GetTextToCharNew(e, n, DIVS, True))
            Me.IsPermanent = CBool(GetTextToCharNew(e, n, DIVS, True))
            Me.ExamineInternal = CBool(GetTextToCharNew(e, n, DIVS, True))
            Me.IncludeShear = CBool(GetTextToCharNew(e, n, DIVS, True))
            Me.X = CDbl(GetTextToCharNew(e, n, DIVS, True))
            Me.Z = CDbl(GetTextToCharNew(e, n, DIVS, True))
            Me.X1 = CDbl(GetTextToCharNew(e, n, DIVS, True))
            Me.Z1 = CDbl(GetTextToCharNew(e, n, DIVS, True))
            Me.X2 = CDbl(GetTextToCharNew(e, n, DIVS, True))
            Me.Z2 = CDbl(GetTextToCharNew(e, n, DIVS, True))
            Me.nDIV = CDbl(GetTextToCharNew(e, n, DIVS, True))
            Me.DL = CDbl(GetTextToCharNew(e, n))
            ' Records older than 8.159 have no UsePercentageLoss field, so nothing is read and the
            ' flag is set to False.
            If MyVER >= 8.159 Then
                Me.UsePercentageLoss = CBool(GetTextToCharNew(e, n))
            Else
                Me.UsePercentageLoss = False
            End If
            If MyVER >= 8.191 Then
                Me.AnglePlate = CDbl(GetTextToCharNew(e, n))
            Else
                ' Records older than 8.191 carry no plate angle, so it is set to the nail angle
                ' plus 90.
                Me.AnglePlate = Me.Angle + 90.0
            End If


            ' k is the stored upper bound, not a count, so the loop reads k+1 stage lines after
            ' resizing.
            k = CInt(GetTextToCharNew(e, n))
            Me.RedimInputParameters(k)
            For i = 0 To k
                Me.IsActive(i) = CBool(GetTextToCharNew(e, n, DIVS, True))
                Me.UseCapacityLoss(i) = CBool(GetTextToCharNew(e, n, DIVS, True))
                Me.CapLoss(i) = CDbl(GetTextToCharNew(e, n, DIVS, True))
                Me.Tcorroded(i) = CDbl(GetTextToCharNew(e, n, DIVS, True))
                Me.UseCustomCap(i) = CBool(GetTextToCharNew(e, n, DIVS, True))
                Me.CustomCap(i) = CDbl(GetTextToCharNew(e, n))
            Next
            If MyVER >= 9.04 Then
                Me.UsePlate = CBool(GetTextToCharNew(e, n, DIVS, True))
                Me.PlateIndex = CInt(GetTextToCharNew(e, n, DIVS, True))
                Me.PlatePositionOption = CInt(GetTextToCharNew(e, n, DIVS, True))
                Me.PlateConnectOffset = CDbl(GetTextToCharNew(e, n, DIVS, True))
                Me.PlateUseUserStrength = CBool(GetTextToCharNew(e, n, DIVS, True))
                Me.PlateUserStrength = CDbl(GetTextToCharNew(e, n))
                ' The connection point starts at the nail start. For 9.041 or later it is
                ' overwritten below.
                Me.PlateConnectPosition.X = X
                Me.PlateConnectPosition.Y = Z
            Else
                ' Records older than 9.04 default to a plate being used, plate 0, position option
                ' 1, no offset and no user strength.
                Me.UsePlate = True
                Me.PlateIndex = 0
                Me.PlatePositionOption = 1
                Me.PlateConnectOffset = 0
                Me.PlateUseUserStrength = False
                Me.PlateUserStrength = 0
                Me.PlateConnectPosition.X = X
                Me.PlateConnectPosition.Y = Z
            End If
            If MyVER >= 9.041 Then
                Me.PlateConnectPosition.X = CDbl(GetTextToCharNew(e, n, DIVS, True))
                Me.PlateConnectPosition.Y = CDbl(GetTextToCharNew(e, n, DIVS, True))
                Me.ConnectToFacing = CBool(GetTextToCharNew(e, n, DIVS, True))
                Me.FacingIndex = CInt(GetTextToCharNew(e, n))
            End If

        End Sub


    End Class
End Module
