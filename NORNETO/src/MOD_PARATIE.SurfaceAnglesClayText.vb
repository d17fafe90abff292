' Supports wall-analysis input and reports with surface-wedge geometry, clay strength parameters
' and per-stage driving sides. Find_AverageWedgeAngle chooses a start point at the wall or the
' right surface and a layer-bottom elevation, then passes them to Find_SurfacePointIntersect. That
' routine casts a line from the point up to the stage's ground polyline and averages the surface
' between the wall and the intersection. PARATIE_ReturnClayString stands alone and formats one
' "Clay" parameter line, optionally with design-factored strengths.
' PARATIE_DetermineDrivingSidesAndSurfaceAnglesStage fills per-stage driving-side and
' surface-slope arrays.
Option Strict Off
Option Explicit On
Imports System.Math
Imports VB = Microsoft.VisualBasic

Partial Module MOD_PARATIE

    ''' <summary>
    ''' Returns the average ground-surface inclination, in degrees, over the wedge rising from the
    ''' bottom of layer iLayer, or 0 when that bottom is not below the surface.
    ''' </summary>
    Function Find_AverageWedgeAngle(ByRef MyN As Int32, ByRef ST As Stage, ByRef MySide As Int32, ByRef MyW As Wall, ByVal AngleD As Double, ByRef iLayer As Double, ByRef MyB As Boring, ByRef MyI As ProjectInformation) As Double

        Dim tempX As Double
        Dim tempZ As Double
        Dim tempZaverage As Double
        Dim AngleAve As Double
        Dim IsLeft As Boolean
        Dim AngleDEG As Double
        Dim Xo As Double
        Dim Zo As Double
        Dim Ys As Double

        ' Stays 0 when the layer bottom is at or above the surface, or when the Try block throws,
        ' because the Catch is empty.
        Find_AverageWedgeAngle = 0

        AngleDEG = AngleD
        IsLeft = True
        Xo = MyW.X
        Ys = ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y
        ' Side 1 starts at the first right-surface point; any other value starts at the wall X
        ' with the elevation of the last left-surface point.
        If MySide = 1 Then
            IsLeft = False
            Xo = ST.SurfaceR(0).X
            Ys = ST.SurfaceR(0).Y
        End If

        Try
            ' For the deepest layer the wedge starts at the active wall bottom; otherwise it
            ' starts at the next layer's elevation, which is taken as this layer's bottom.
            If MyB.Layers.GetUpperBound(0) = iLayer Then
                Zo = ST.WallBottomActive
            Else
                Zo = MyB.EL(iLayer + 1)
            End If
            If Zo >= Ys Then
                Find_AverageWedgeAngle = 0
            Else
                ' The wedge angle is 45 + AngleD/2, so AngleD = 30 gives 60. The function name is
                ' passed as the last ByRef argument, so the averaged angle lands directly in the
                ' return value; the other outputs are discarded.
                Find_SurfacePointIntersect(MyN, ST, MyW, AngleDEG / 2 + 45.0#, IsLeft, Xo, Zo, MyI, tempX, tempZ, tempZaverage, Find_AverageWedgeAngle)
            End If
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Finds where a line from (Xo, Zo) meets the ground polyline. It returns that point, the
    ''' length-weighted mean surface elevation between Xo and the point, and the angle of the chord
    ''' from the surface above Xo to the point.
    ''' </summary>
    Sub Find_SurfacePointIntersect(ByRef MyN As Int32, ByRef ST As Stage, ByRef MyW As Wall, ByRef angleDEG As Double, ByRef LookLeft As Boolean, ByRef Xo As Double, ByRef Zo As Double, ByRef MyI As ProjectInformation, ByRef Xtop As Double, ByRef Ztop As Double, ByRef Zaverage As Double, ByRef AngleAve As Double)

        Dim dir As Double
        Dim slopeX() As Double
        Dim slopeY() As Double
        Dim Xp As Double
        Dim Yp As Double
        Dim i As Int32
        Dim iXo As Int32
        Dim c1 As Int32
        Dim c2 As Int32
        Dim SlopeLength As Double
        Dim y_S As Double
        Dim bFound As Boolean
        Dim SumDepthMult As Double
        Dim SumLength As Double

        ' Surface elevation directly above the start point; it is the fallback for Zleft and Ztop.
        y_S = Y_Surface(MyN, Xo, ST, MyW)
        ' dir is the cotangent of the angle, negated when looking left: 60 degrees gives about
        ' 0.577 looking right and about -0.577 looking left.
        If LookLeft = True Then
            dir = Tan(angleDEG * Pi / 180 + Pi / 2)
        Else
            dir = Tan(Pi / 2 - angleDEG * Pi / 180)
        End If

        Dim MySS As New SlidingSurface
        ' Builds the stage's ground polyline into slopeX/slopeY; the intersection search and the
        ' averaging walks index into these arrays.
        MySS.SetGroundSurfaceArrayStage(MyN, ST, MyW, slopeX, slopeY, True, MyI)


        Dim Zleft As Double
        Zleft = y_S

        ' On success, c1 and c2 are segment indices that the walks below use to bound the part of
        ' the polyline they traverse.
        bFound = Find_Line_SurfaceIntersectionFromPoint(Xo, Zo, dir, Xp, Yp, slopeX, slopeY, LookLeft, c1, c2)
        ' 1. find intersect on surface
        ' 2. find segment were it is
        '3 calc length average from that point
        If bFound = True Then
            Xtop = Xp
            Ztop = Yp
            ' Orders the indices so c1 <= c2, because the left walk starts at c1 and the right
            ' walk ends at c2.
            If c1 > c2 Then SwapValues(c1, c2)
            Dim Xseg, Zseg As Double
            ' Finds the segment i with slopeX(i) <= Xo < slopeX(i+1); the left walk ends at its
            ' index and the right walk begins there.
            For i = 0 To slopeX.GetUpperBound(0) - 1
                If Xo >= slopeX(i) And Xo < slopeX(i + 1) Then
                    iXo = i
                    If slopeX(i) = slopeX(i + 1) Then
                        Zleft = Min(slopeY(i), slopeY(i + 1))
                        If LookLeft = False Then iXo = i + 1
                    End If
                    GoTo Found_i
                End If
            Next i
            ' Reached only when no segment brackets Xo, for example when Xo lies at or beyond the
            ' last vertex.
            Zleft = y_S
Found_i:
            ' Looking left, the walk runs from the intersection point through each vertex up to
            ' iXo.
            If LookLeft = True Then
                Xseg = Xtop
                Zseg = Ztop
                For i = c1 To iXo - 1
                    SlopeLength = LineLength(Xseg, Zseg, slopeX(i + 1), slopeY(i + 1))
                    SumLength = SumLength + SlopeLength
                    ' Trapezoid rule: each piece adds length times the mean of its end elevations.
                    ' A 2 m piece from elevation 10 to 12 adds 22 to the sum and 2 to the length.
                    SumDepthMult = SumDepthMult + SlopeLength * (Zseg + slopeY(i + 1)) / 2
                    Xseg = slopeX(i + 1)
                    Zseg = slopeY(i + 1)
                Next i
            Else
                ' Looking right, the walk starts at the surface above Xo and runs toward the
                ' intersection.
                Xseg = Xo
                Zseg = Zleft
                For i = iXo To c2 - 1
                    ' Once the intersection lies before the next vertex, only the partial piece up
                    ' to it is added and the walk stops.
                    If Xtop < slopeX(i + 1) Then
                        SlopeLength = LineLength(Xseg, Zseg, Xtop, Ztop)
                        SumLength = SumLength + SlopeLength
                        SumDepthMult = SumDepthMult + SlopeLength * (Ztop + Zseg) / 2
                        Exit For
                    End If
                    SlopeLength = LineLength(Xseg, Zseg, slopeX(i + 1), slopeY(i + 1))
                    SumLength = SumLength + SlopeLength
                    SumDepthMult = SumDepthMult + SlopeLength * (Zseg + slopeY(i + 1)) / 2
                    Xseg = slopeX(i + 1)
                    Zseg = slopeY(i + 1)
                Next i
            End If
            ' Weighted mean elevation: 22 / 2 = 11 for the single piece in the example above.
            Zaverage = SumDepthMult / SumLength
            ' Chord angle from the surface above Xo to the intersection: Zleft = 10, Ztop = 12, Xo
            ' = 0, Xtop = 4 gives atan(0.5), about 26.57 degrees. It is negative when the
            ' intersection lies lower.
            AngleAve = Atan((Ztop - Zleft) / Abs(Xo - Xtop)) * 180 / Pi
        Else
            ' With no intersection, the top point collapses onto the surface above Xo and the
            ' angle is 0.
            Xtop = Xo
            Ztop = y_S
            Zaverage = Ztop
            AngleAve = 0
        End If

    End Sub

    ''' <summary>
    ''' Returns a "Clay" line of space-separated parameters and sets the ByRef Ka/Kp, friction-angle
    ''' and description outputs. It uses either the soil's stored values or values factored by the
    ''' stage-0 design code.
    ''' </summary>
    Function PARATIE_ReturnClayString(ByRef SL As Soil, ByVal MyU As Int32, ByVal tempCODE0 As SoilCodeCase, ByVal UseTempCode0 As Boolean, ByRef MyI As ProjectInformation, ByRef KaCV As Double, ByRef KaP As Double, ByRef KpCV As Double, ByRef KpP As Double, ByRef MyFRcv As Double, ByRef MyFRp As Double, ByRef tempSKa As String, ByRef tempSKp As String) As String


        Dim k0 As Int32
        Dim alpha As Double
        Dim UnitConvert As Double


        k0 = -1
        UnitConvert = 1000
        ' Su is divided by 1000 for unit systems below 2; for 2 and above it is divided by the
        ' project's ConvC factor.
        If MyU >= 2 Then
            UnitConvert = MyI.ConvC
        End If

        ' The flag written as the line's first field: 1 for undrained soil, 0 otherwise.
        If SL.IsUndrained = True Then
            k0 = 1
        Else
            k0 = 0
        End If


        Dim sStage, sKp, sKa As String
        Dim DrillAngle, DrillAngle_ave As Double
        Dim Phi_DrillAngle, Phi_DrillAngle_ave As Double
        Dim Ka_DrillAngle, Ka_DrillAngle_ave As Double
        Dim KaP_drill, KaP_drill_Ave As Double
        Dim KaCV_Drill, KaCV_Drill_Ave As Double
        Dim KpCV_Drill, KpCV_Drill_Ave As Double
        Dim KpP_drill, KpP_drill_Ave As Double
        Dim Kw, Ku As Double
        Dim StageFlag As Integer
        Dim StageConstBeg, StageConstEnd As String

        Dim DriveEarth As Double
        Dim Fres, tempFres As Double

        If UseTempCode0 = False Then
            PARATIE_ReturnClayString += "*Set User Specified Default KaP, KpP for clay type soil" & vbCrLf
            PARATIE_ReturnClayString += "* Base parameters: FRcv= " & Round(SL.FRcv, 3) & ", KaCV= " & Round(SL.KaCV, 3) & ", KpCV= " & Round(SL.KpCV, 3) & ", FRpeak= " & Round(SL.FRpeak, 3) & ", KaP= " & Round(SL.KaP, 3) & ", KpP= " & Round(SL.KpP, 3) & "Su= " & Round(SL.Su / UnitConvert, 3) & ""
            ' Field order: flag, FRcv, KaCV, KpCV, FR, KaP, KpP, converted Su, Eu, Kwu. This
            ' assignment replaces the text built by the two lines above.
            PARATIE_ReturnClayString = "Clay " & k0 & " " & SL.FRcv & " " & SL.KaCV & " " & SL.KpCV & " " & SL.FR & " " & SL.KaP & " " & SL.KpP & " " & SL.Su / UnitConvert & " " & SL.Eu & " " & SL.Kwu & vbCrLf

            KaCV = SL.KaCV
            KaP = SL.KaP
            KpCV = SL.KpCV
            KpP = SL.KpP
            MyFRcv = SL.FRcv
            MyFRp = SL.FRpeak
            ' Unfactored values are reported as applying to every stage.
            tempSKa = "Clay model: Default Ka (from soil type dialog) used in all stages"
            tempSKp = "Clay model: Dafault Kp (from soil type dialog) used in all stages"
        Else

            'use FS values and rules to determine ka and kp 
            Dim TempDriveEarth, tempRES, tempGSTAB, tempGDSTAB, FS_LV, FS_Lp, FS_EQ, FS_ANCH_T, FS_ANC_P As Double

            TempDriveEarth = 1.0#
            tempRES = 1.0#
            tempGSTAB = 1.0#
            tempGDSTAB = 1.0#
            FS_LV = 1.0#
            FS_Lp = 1.0#
            FS_EQ = 1.0#
            FS_ANCH_T = 1.0#
            FS_ANC_P = 1.0#
            DriveEarth = 1.0#
            Fres = 1.0#

            ' F_Fr reduces both friction angles and F_Su divides Su; the remaining factors are
            ' read for the message text.
            tempFres = tempCODE0.F_Fr
            Dim FS_Su As Double
            FS_Su = tempCODE0.F_Su
            Ku = tempCODE0.F_gDSTAB
            Kw = tempCODE0.F_gSTAB

            Phi_DrillAngle_ave = SL.FRpeak * Pi / 180
            Dim Phi_cv_ave As Double
            Phi_cv_ave = SL.FRcv * Pi / 180
            Dim tempSu As Double
            ' Design Su is the stored Su divided by the strength factor and the unit conversion.
            tempSu = SL.Su / FS_Su / UnitConvert
            ' Design peak angle is atan(tan(phi)/F_Fr): 30 degrees with F_Fr = 1.25 gives about
            ' 24.79 degrees.
            DrillAngle_ave = Round(Atan(Tan(Phi_DrillAngle_ave) / tempFres) * 180 / Pi, 3)
            FS_Su = tempCODE0.F_Su

            DriveEarth = tempCODE0.F_DriveEarth
            Fres = tempCODE0.F_RES
            tempRES = tempCODE0.F_RES
            ' When results are multiplied globally at the end, neither the driving nor the
            ' resisting factor is applied to Ka or Kp here.
            If tempCODE0.UseGlobalMultiplierInParatie = True Then
                tempRES = 1.0#
                DriveEarth = 1.0#
            End If
            ' The reciprocal is used only in the message text.
            Fres = 1 / tempCODE0.F_RES

            tempGSTAB = tempCODE0.F_gSTAB
            FS_LV = tempCODE0.F_LV
            FS_Lp = tempCODE0.F_LP
            FS_EQ = tempCODE0.F_EQ
            FS_ANCH_T = tempCODE0.F_ANCH_T
            FS_ANC_P = tempCODE0.F_ANCH_P

            Dim Text0, Text1, Text2, Ext0 As String
            Text0 = "* Des Approach from stage 0, Kp and Ka for Clay type soil. FS_Su = " & Round(FS_Su, 3) & vbCrLf
            Text0 += "* Kp, Ka cannot be modified in future stages. FrCalc = ATAN(tan(FR)/FS)= ATAN[tan(FR)/" & Round(tempFres, 3) & "]" & vbCrLf
            Text0 += "* FS_FR = " & tempFres & ", FS_Su'= " & FS_Su & vbCrLf
            Text0 += "* Base Earth act: Unfav. FS_DriveEarth= " & Round(tempCODE0.F_DriveEarth, 3) & ", Earth resist Fearth.res= " & Round(tempCODE0.F_RES, 3) & "" & vbCrLf
            Text0 += "* Base param: FRcv= " & Round(SL.FRcv, 3) & ", KaCV= " & Round(SL.KaCV, 3) & ", KpCV= " & Round(SL.KpCV, 3) & ", FRpeak= " & Round(SL.FRpeak, 3) & ", KaP= " & Round(SL.KaP, 3) & ", KpP= " & Round(SL.KpP, 3) & "Su= " & Round(SL.Su / UnitConvert, 3) & ""

            If tempCODE0.UseGlobalMultiplierInParatie = True Then
                Text0 += "*IMPORTANT: Strength adjustments FS_DriveEarth and FS_Resist not applied here because global results are multiplied at end by FS_DriveEarth" & vbCrLf
                Ext0 = Text0 & "* IMPORTANT: Used Unfavorable FS_DriveEarth= " & Round(DriveEarth, 3) & ", Earth resistance Fearth.res= " & Round(Fres, 3) & "" & vbCrLf
            End If
            Dim tan_PhiDdeg As Double

            ' Despite the name, this holds the design peak angle in radians, rounded to 3
            ' decimals.
            tan_PhiDdeg = Round(DrillAngle_ave * Pi / 180, 3)
            Phi_DrillAngle = Round(SL.FRpeak, 3)
            ' A global flag selects between Rankine-ratio scaling of the stored KpP and a Caquot
            ' table value.
            If Auto_SoilKP_Caquot = False Then
                Dim temp_AembK0_d As Double
                ' Ratio of Rankine Kp at the design angle to Rankine Kp at the base angle: 24.79
                ' against 30 degrees gives about 2.444 / 3.0, or 0.815, which scales KpP before
                ' division by the resistance factor.
                temp_AembK0_d = Round((1.0 + Sin(tan_PhiDdeg)) / (1.0 - Sin(tan_PhiDdeg)) / ((1.0 + Sin(Phi_DrillAngle_ave)) / (1.0 - Sin(Phi_DrillAngle_ave))), 4)
                KpP_drill_Ave = SL.KpP * temp_AembK0_d
                KpP_drill_Ave *= 1.0# / tempRES
                Text1 = "*KpPcalc= (1/ Fres) x KpP x New Rankine Kp(" & tan_PhiDdeg & " deg) / Base Rankine Kp(" & Phi_DrillAngle & " deg) = " & Round(KpP_drill_Ave, 3) & vbCrLf
            Else
                Dim STUS As Double = 0
                Dim tempPaqNoCohesion As Double = 0
                Dim bLimitWoS As Boolean = True
                Dim bSubtractCohesion As Boolean = True
                Dim tempPaqNoCohesion0 As Double
                ' In this branch the table value replaces the stored KpP, which is not used; only
                ' the resistance factor is then applied.
                tempPaqNoCohesion0 = Kp_ButteeTable(STUS, tempPaqNoCohesion, tan_PhiDdeg, bLimitWoS, bSubtractCohesion)
                KpP_drill_Ave = tempPaqNoCohesion0
                KpP_drill_Ave *= 1.0# / tempRES
                Text1 = "*KpPcalc= (1 / Fres) x KpP Caquot (" & tan_PhiDdeg & " = " & Round(KpP_drill_Ave, 3) & vbCrLf
            End If


            KpP_drill_Ave = Round(KpP_drill_Ave, 4)

            Dim temp_AembKaA_d As Double
            ' Same scaling with Rankine Ka, which rises as the angle falls. Ka is multiplied by
            ' the driving factor instead of being divided by the resistance factor.
            temp_AembKaA_d = (1.0 - Sin(tan_PhiDdeg)) / (1.0 + Sin(tan_PhiDdeg)) / ((1.0 - Sin(Phi_DrillAngle_ave)) / (1.0 + Sin(Phi_DrillAngle_ave)))
            KaP_drill_Ave = SL.KaP * temp_AembKaA_d * DriveEarth
            KaP_drill_Ave = Round(KaP_drill_Ave, 4)

            Text1 += "* KaPcalc=  FS_DriveEarth x KaP x New Rankine Ka(" & DrillAngle_ave & " deg) / Base Rankine Ka(" & Phi_DrillAngle & " deg) = " & Round(KaP_drill_Ave, 3) & vbCrLf


            ' Reused as the base constant-volume angle in radians for the ratios below.
            Phi_DrillAngle_ave = SL.FRcv * Pi / 180
            Dim FrCV As Double
            ' Design constant-volume angle in degrees, reduced by the same F_Fr rule as the peak
            ' angle.
            FrCV = Round(Atan(Tan(SL.FRcv * Pi / 180) / tempFres) * 180 / Pi, 3)
            Dim FrCV_rad As Double
            FrCV_rad = Round(FrCV * Pi / 180, 3)


            Dim tan_PhicvDeg As Double
            Dim FrCV_deg As Double
            FrCV_deg = SL.FRcv

            ' The constant-volume Kp follows the same two routes as the peak value, using the
            ' rounded radian design angle.
            If Auto_SoilKP_Caquot = False Then
                Dim temp_AembK0_cv As Double
                temp_AembK0_cv = (1.0 + Sin(FrCV_rad)) / (1.0 - Sin(FrCV_rad)) / ((1.0 + Sin(Phi_DrillAngle_ave)) / (1.0 - Sin(Phi_DrillAngle_ave)))
                KpCV_Drill_Ave = SL.KpCV * Round(temp_AembK0_cv, 4)
                KpCV_Drill_Ave *= 1.0# / tempRES
                Text1 += "* KpCVcalc= (1/ Fres) x KpCV x New Rankine Kp(" & FrCV & " deg) / Base Rankine Kp(" & SL.FRcv & " deg) = " & Round(KpCV_Drill_Ave, 3) & vbCrLf
            Else
                Dim STUS As Double = 0
                Dim tempPaqNoCohesion As Double = 0
                Dim bLimitWoS As Boolean = True
                Dim bSubtractCohesion As Boolean = True
                Dim tempPaqNoCohesion0 As Double
                tempPaqNoCohesion0 = Kp_ButteeTable(STUS, tempPaqNoCohesion, FrCV_rad, bLimitWoS, bSubtractCohesion)
                KpCV_Drill_Ave = tempPaqNoCohesion0
                KpCV_Drill_Ave *= 1.0# / tempRES
                Text1 += "* KpCVcalc= (1 / Fres) x KpCV Caquot (" & FrCV_rad & " = " & Round(KpCV_Drill_Ave, 3) & vbCrLf
            End If

            KpCV_Drill_Ave = Round(KpCV_Drill_Ave, 4)
            ' The callers receive the design friction angles, not the stored ones.
            MyFRcv = FrCV
            MyFRp = DrillAngle_ave

            Dim temp_AembKaA_cv As Double
            temp_AembKaA_cv = (1.0 - Sin(FrCV_rad)) / (1.0 + Sin(FrCV_rad)) / ((1.0 - Sin(Phi_DrillAngle_ave)) / (1.0 + Sin(Phi_DrillAngle_ave)))
            KaCV_Drill_Ave = SL.KaCV * temp_AembKaA_cv * DriveEarth
            KaCV_Drill_Ave = Round(KaCV_Drill_Ave, 4)
            Text1 += "* KaCVcalc= FS_DriveEarth x KaCV x New Rankine Ka(" & FrCV & " deg) / Base Rankine Ka(" & SL.FRcv & " deg) = " & Round(KaCV_Drill_Ave, 3) & vbCrLf

            ' tempSKa gets the formula lines and tempSKp gets the factor header.
            tempSKa = Text1
            tempSKp = Text0
            KaCV = KaCV_Drill_Ave 'rankine values
            KaP = KaP_drill_Ave 'rankine values
            KpCV = KpCV_Drill_Ave 'drill
            KpP = KpP_drill_Ave 'drill
            ' Same field order as the unfactored line, filled with design angles, factored
            ' coefficients and design Su.
            PARATIE_ReturnClayString += "Clay " & k0 & " " & FrCV & " " & Round(KaCV_Drill_Ave, 4) & " " & KpCV_Drill_Ave & " " & DrillAngle_ave & " " & KaP_drill_Ave & " " & Round(KpP_drill_Ave, 4) & " " & tempSu & " " & SL.Eu & " " & SL.Kwu & vbCrLf
        End If

    End Function

    ''' <summary>
    ''' Sizes the per-stage output arrays to the stage count, sets each stage's driving side, and
    ''' selects which surface slope counts as uphill and which as downhill.
    ''' </summary>
    Function PARATIE_DetermineDrivingSidesAndSurfaceAnglesStage(ByRef ST() As Stage, ByRef STF() As Stage, ByRef MyW As Wall, ByRef GWT As GroundWater, ByRef DS As DesignSection, ByRef MySoils() As Soil, ByRef MyB As Boring, ByRef MyI As ProjectInformation, ByRef tempUserCode As General_SoilCode, ByRef UseSingleAlphaUphill() As Boolean, ByRef AlphaUphill() As Double, ByRef UseSingleAlphaDownHill() As Boolean, ByRef AlphaDownHill() As Double, ByRef DR_Side() As Int32, ByRef Windex As Int32, ByRef UseCustomLineMode As Boolean, ByRef DR_SideFinal As Int32)

        Dim DR_SideCount As Int32
        Dim DrideSide As Int32
        Dim i As Int32
        Dim ij As Int32
        Dim bUpHill As Boolean
        Dim bDownHill As Boolean
        Dim SurfaceAlpha As Double
        Dim SurfaceBeta As Double


        ' Every output array gets the same upper bound as ST, so each stage has exactly one slot.
        DR_SideCount = ST.GetUpperBound(0)
        ReDim UseSingleAlphaUphill(DR_SideCount)
        ReDim AlphaUphill(DR_SideCount)
        ReDim UseSingleAlphaDownHill(DR_SideCount)
        ReDim AlphaDownHill(DR_SideCount)
        ReDim DR_Side(DR_SideCount)
        For i = 0 To DR_SideCount

            bUpHill = True
            bDownHill = True
            DrideSide = 0
            SurfaceAlpha = 0
            SurfaceBeta = 0

            ' A result of 0 is treated below as "undetermined".
            DrideSide = DrivingSide(i, MyW, ST(i), STF(i), GWT, MyB, MyI.UnitSystem, MySoils, tempUserCode, DS, Windex, UseCustomLineMode)
            DR_Side(i) = DrideSide


        Next i

        ' An undetermined stage takes the side of the next later stage that has one, so {0, 0, -1,
        ' 0} becomes {-1, -1, -1, 0}.
        For i = 0 To DR_SideCount - 1
            If DR_Side(i) = 0 Then
                For ij = i + 1 To DR_SideCount
                    If DR_Side(ij) <> 0 Then
                        DR_Side(i) = DR_Side(ij)
                        Exit For
                    End If
                Next ij
            End If
        Next i
        ' Stages still undetermined, such as trailing ones, get DR_SideFinal: with 1 the example
        ' ends as {-1, -1, -1, 1}.
        For i = 0 To DR_SideCount
            If DR_Side(i) = 0 Then
                DR_Side(i) = DR_SideFinal
            End If
        Next i

        For i = 0 To DR_SideCount
            ' The flag passed to SingleStageSurfaceAlpha is flipped by driving side, so the uphill
            ' and downhill slopes trade surfaces when the side changes sign.
            If DR_Side(i) > 0 Then bUpHill = ModMain.SingleStageSurfaceAlpha(SurfaceAlpha, ST(i), False) Else bUpHill = ModMain.SingleStageSurfaceAlpha(SurfaceAlpha, ST(i), True)
            If DR_Side(i) > 0 Then bDownHill = ModMain.SingleStageSurfaceAlpha(SurfaceBeta, ST(i), True) Else bDownHill = ModMain.SingleStageSurfaceAlpha(SurfaceBeta, ST(i), False)

            UseSingleAlphaUphill(i) = bUpHill
            UseSingleAlphaDownHill(i) = bDownHill
            AlphaUphill(i) = SurfaceAlpha
            AlphaDownHill(i) = SurfaceBeta
        Next

    End Function

End Module
