''' <summary>
''' Models helical anchors, each a shaft carrying one or more helix plates, as records used by the
''' support analysis: section data, plate geometry, capacity options and an embedded Tieback record
''' for bond settings and colours. SetDefault_HelicalAnchors builds a catalog in unit system 1 and
''' converts it with ModifyUnits, which each class applies to its own fields. ToString and
''' FromString, with the HelicalAnchorsToString and StringToHelicals wrappers, write and read the
''' same fields in the same order, and version numbers decide which optional fields and plate lines
''' are present, so both sides must change together. Helical_GEOCAP turns an anchor placed on a
''' Support into ultimate and design geotechnical capacities, and Draw renders the support, its
''' plates and its stress labels on a Graphics surface.
''' </summary>
Module MOD_Helical
    Public EnableHelicalAnchors As Boolean = False
    ''' <summary>
    ''' One helix plate. Helical_Anchor keeps these in MyPlates; when UseDifferentPlates is False
    ''' only element 0 drives geometry, capacity, drawing and output, otherwise there is one element
    ''' per plate.
    ''' </summary>
    Public Class Helical_Plate
        ''' <summary>
        ''' Spacing along the shaft. With different plates, plate k's S is the step from plate k-1
        ''' to plate k in Helical_GEOCAP; with uniform plates, plate 0's S is the step between every
        ''' pair. It is scaled by U.L, while Dh, Th and Pitch use U.Dx.
        ''' </summary>
        Public S As Double
        Public Dh As Double
        Public Th As Double
        ''' <summary>
        ''' Upper limit on one plate's bearing in the bearing-plate method, and the per-plate term
        ''' summed in the torque-rating method.
        ''' </summary>
        Public Qs As Double
        Public QsAll As Double
        ''' <summary>
        ''' Area multiplied by the soil resistance in the bearing-plate method; it is converted by
        ''' U.L squared, not by U.Dx.
        ''' </summary>
        Public AhelixEffective As Double
        Public Pitch As Double
        Public IsRectangular As Boolean
        Public IsConcrete As Boolean

        ''' <summary>
        ''' Defaults for a new plate: the spacing is three times the default Dh (3 × 8 = 24) in the
        ''' same number units, whereas the catalog sets S = 3 × Dh / 12 after choosing Dh.
        ''' </summary>
        Public Sub New()
            Dh = 8
            S = 3 * Dh
            Th = 0.5
            Qs = 80
            QsAll = 40
            AhelixEffective = 1
            Pitch = 3
            IsRectangular = False
        End Sub

        ''' <summary>
        ''' Converts each numeric field in place by multiplying it with the factor for its
        ''' dimension, so it must run once per change of unit system; a second call applies the
        ''' factor again. Area uses U.L squared and, when rounding, twice the length digits: with
        ''' U.L = 2 an area of 1 becomes 4. The two Boolean flags are untouched, and rounding
        ''' happens only when DoRound is True.
        ''' </summary>
        Sub ModifyUnits(ByRef U As UnitConversion, ByRef DoRound As Boolean)
            S *= U.L
            Dh *= U.Dx
            Th *= U.Dx
            Pitch *= U.Dx
            AhelixEffective *= U.L ^ 2

            Qs *= U.F
            QsAll *= U.F
            If DoRound = True Then
                S = Math.Round(S, U.rL)
                Dh = Math.Round(Dh, U.rDx)
                Th = Math.Round(Th, U.rDx)
                AhelixEffective = Math.Round(AhelixEffective, U.rL * 2)
                Pitch = Math.Round(Pitch, U.rDx)
                Qs = Math.Round(Qs, U.rF)
                QsAll = Math.Round(QsAll, U.rF)
            End If
        End Sub

        ''' <summary>
        ''' Builds one plate line: Dh, S, Th, Qs, QsAll, AhelixEffective, then IsRectangular and
        ''' IsConcrete from version 8.18, then Pitch and a line break. FromString reads in exactly
        ''' this order, so a new field must go into both at the same position behind a version test.
        ''' The function name is the accumulator and starts as Nothing, which string concatenation
        ''' treats as empty.
        ''' </summary>
        Function ToString(ByRef D As String, ByRef MyVER As Double) As String
            ToString += Dh & D
            ToString += S & D
            ToString += Th & D
            ToString += Qs & D
            ToString += QsAll & D
            ToString += AhelixEffective & D
            ' Plate lines for older versions carry no flags; FromString mirrors this by setting
            ' both to False.
            If MyVER >= 8.18 Then
                ToString += IsRectangular & D
                ToString += IsConcrete & D
            End If
            ToString += Pitch & vbCrLf
        End Function

        ''' <summary>
        ''' Reads one plate line written by ToString, with each call moving nST past the next
        ''' delimiter D; Pitch is read up to vbCrLf so nST ends at the start of the following line.
        ''' Each piece is assigned to a typed field and must convert to it, the flags from their
        ''' written True or False text.
        ''' </summary>
        Function FromString(ByRef e1 As String, ByRef nST As Integer, ByRef D As String, ByRef MyVER As Double)

            Dh = GetTextToCharNew(e1, nST, D)
            S = GetTextToCharNew(e1, nST, D)
            Th = GetTextToCharNew(e1, nST, D)
            Qs = GetTextToCharNew(e1, nST, D)
            QsAll = GetTextToCharNew(e1, nST, D)
            AhelixEffective = GetTextToCharNew(e1, nST, D)
            If MyVER >= 8.18 Then
                IsRectangular = GetTextToCharNew(e1, nST, D)
                IsConcrete = GetTextToCharNew(e1, nST, D)
            Else
                IsRectangular = False
                IsConcrete = False
            End If
            Pitch = GetTextToCharNew(e1, nST, vbCrLf)

        End Function

    End Class
    ''' <summary>
    ''' One anchor type: shaft section values (Dp, Tp, A, I, Sxx, Zxx, r, J), torque values Ty and
    ''' Tplastic, Fy, Fu and E, the options read by Helical_GEOCAP, the plate list, and a Tieback
    ''' record MyTB whose bond and colour settings are reused for shaft friction and drawing.
    ''' </summary>
    Public Class Helical_Anchor
        Public Name As String
        Public MAN As String
        Public TEL As String
        Public WEB As String
        Public Dp As Double
        Public Tp As Double
        Public A As Double
        Public I As Double
        Public Sxx As Double
        Public Zxx As Double
        Public r As Double
        Public J As Double
        Public Ty As Double
        Public Tplastic As Double
        Public UseDifferentPlates As Boolean
        Public MyPlates() As Helical_Plate          'contains helical plate data
        Public Nhelix As Integer                    '# of plates
        Public InitialOffset As Double              'lead length to first plate from connection to shaft

        Public Fy As Double
        Public Fu As Double
        Public E As Double

        Public QuT As Double
        Public Qshaft As Double
        Public DFRP As Double
        Public DFRC As Double
        ''' <summary>
        ''' When set, LimitSVE caps the stress used in each plate's bearing term and the method text
        ''' mentions the limit.
        ''' </summary>
        Public UseLimitingEffectiveStress As Boolean
        Public LimitSVE As Double

        Public UseSoilBonds As Boolean
        ''' <summary>
        ''' Held as a Double and tested against -1.0, the numeric value VB gives True, so -1 turns
        ''' shaft friction on and 0 leaves it off.
        ''' </summary>
        Public IncludeShaftFriction As Double
        Public ShaftIsGrouted As Boolean
        Public ShaftGroutDiameter As Double
        ''' <summary>
        ''' Multiplied by TorqueRating in the torque-rating method; ModifyUnits scales it by 1 /
        ''' U.L, and Estimate_Kt gives an estimate of it from the shaft diameter.
        ''' </summary>
        Public kT As Double
        Public TorqueRating As Double
        Public UseTorqueRatingMethod As Boolean

        Public MyTB As Tieback
        Public ElasticModification As Double

        ''' <summary>
        ''' Defaults for a new anchor. MyPlates gets one slot but no plate object, so callers such
        ''' as FromString and SetDefault_HelicalAnchors must put a Helical_Plate there before
        ''' ModifyUnits, ToString or the capacity code use it. Nhelix stays 0 until set.
        ''' </summary>
        Public Sub New()
            Name = "Helical"
            MAN = " "
            TEL = " "
            WEB = " "
            Dp = 2.375
            Tp = 0.5

            ReDim MyPlates(0)
            UseDifferentPlates = False

            Fy = 60
            QuT = 40
            Qshaft = 50
            kT = 10
            TorqueRating = 4
            UseTorqueRatingMethod = False
            MyTB.StrandColor = Color.Black
            MyTB.FixColor = Color.LightGray
        End Sub

        Public Function Copy(ByVal H1 As Helical_Anchor, ByRef H2 As Helical_Anchor)
            Dim k As Integer
            ReDim Preserve H2.MyPlates(H1.MyPlates.GetUpperBound(0))
            For k = 0 To H1.MyPlates.GetUpperBound(0)
                H2.MyPlates(k) = New Helical_Plate
                H2.MyPlates(k) = H1.MyPlates(k)
            Next

            H2 = H1

        End Function

        ''' <summary>
        ''' Returns the ultimate geotechnical capacity of anchor H installed as support SP and,
        ''' through QDES, its design capacity, and writes a short method text into
        ''' SP.CapGEOcalc(MyN). There are three paths: a user value from TB, the torque-rating
        ''' method, or the bearing-plate method, which walks the plates along the support axis, sums
        ''' individual plate bearing, compares it with a soil-cylinder path between plates and can
        ''' add shaft friction from the tieback routine. On the user-value path QDES stays 0.
        ''' </summary>
        Function Helical_GEOCAP(ByVal MyN As Integer, ByRef ST As Stage, ByRef MySTF As Stage, ByRef H As Helical_Anchor, ByRef MyW As Wall, ByRef TB As Tieback, ByRef SP As Support,
                                ByRef MyB As Boring, ByRef GWT As GroundWater, ByVal MyU As Integer, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode,
                                ByRef DS1 As DesignSection, ByRef GammaBearing As Double, ByRef GammaShaft As Double, ByRef QDES As Double,
                                ByRef UseCustomLineMode As Boolean, ByRef UseSlopeCodeB As Boolean) As Double

            Dim c2, Phi, PhiFactor, QultShaft, concucone As Double
            Dim bR As Double = 1.0
            Dim Kp As Double = Math.Exp(Math.PI * Math.Tan(Phi)) * PhiFactor
            Dim Qshaft_TB, Qult As Double
            Dim QultGEO As Double = 0.0
            Dim iH1 As Integer
            Dim L, AreaPlate As Double
            Dim Sv As Soil
            Dim mLprojLength, Xprojection, Zprojection As Double
            ' Both come from the first plate: Hstep is the uniform spacing along the axis, and
            ' Lcontact is Dh multiplied by ConvDX, used as the diameter of the soil cylinder
            ' between plates.
            Dim Hstep As Double = H.MyPlates(0).S
            Dim Lcontact As Double = H.MyPlates(0).Dh * DS1.ProjectInfo.ConvDX
            ' QDES is ByRef and the sums below add to it, so it is cleared first.
            QDES = 0
            Qult = 0.0
            Dim iPlateIndex As Integer
            Dim SQS, QDESplate, QDESshaft, SumQs As Double
            Dim MyMessage, secondMessage As String
            Dim Xhelical2, Zhelical2, Qfriction, Ub, Cu, Qbearing, Z_water, Phi0, Qbearing0, Cu0 As Double

            If TB.UserGeoCap = True Then
                Qult = TB.FmaxGEO
                Qshaft_TB = TB.FmaxGEO
                QultGEO = Qult
                MyMessage = " User geotech capacity"
            Else
                Dim UF_LbfFt3, UF_Ft As Double
                ' Torque-rating method: ultimate capacity is kT × TorqueRating, capped by the
                ' total plate Qs. Example: kT 10 and TorqueRating 4 give 40; one plate with Qs 80
                ' keeps 40, and with GammaBearing 2 QDES becomes 20.
                If H.UseTorqueRatingMethod = True Then
                    MyMessage = " Torque rating method"
                    Qult = H.kT * H.TorqueRating
                    ' Uniform plates count plate 0's Qs Nhelix times, so three plates at 80 sum to
                    ' 240; different plates add the Qs of every array entry, whatever Nhelix is.
                    If H.UseDifferentPlates = False Then
                        SumQs = H.MyPlates(0).Qs * H.Nhelix
                    Else
                        For iH1 = 0 To H.MyPlates.GetUpperBound(0)
                            SumQs += H.MyPlates(iH1).Qs
                        Next
                    End If
                    Qult = Math.Min(Qult, SumQs)
                    QultGEO = Qult
                    QDES = Qult / GammaBearing
                Else
                    mLprojLength = Math.Tan(SP.Angle * Math.PI / 180.0) 'slope of the axis of support
                    ' c2 is the support angle in radians; (Xprojection, Zprojection) is the anchor
                    ' end, reached by going Lfix + Lfree back from (SP.X, SP.Z) along the axis. At
                    ' 0° that end is at X − (Lfix + Lfree) with Z unchanged.
                    c2 = (SP.Angle * Math.PI) / 180.0
                    Xprojection = SP.X - (SP.Lfix + SP.Lfree) * Math.Cos(c2)
                    Zprojection = SP.Z - (SP.Lfix + SP.Lfree) * Math.Sin(c2)

                    ' The water level depends on which side of the wall X the anchor end lies:
                    ' GWT.Z at or before MyW.X, GWT.Zexc beyond it.
                    If Xprojection <= MyW.X Then
                        Z_water = GWT.Z(MyN)
                    Else
                        Z_water = GWT.Zexc(MyN)
                    End If

                    ' Cohesion is divided by UF_LbfFt3 below; it is 1000 for unit system 1 and
                    ' comes from project settings otherwise, so with MyU = 1 a c of 500 gives Cu =
                    ' 0.5.
                    UF_LbfFt3 = 1000.0
                    UF_Ft = 12.0

                    If MyU >= 2 Then
                        UF_LbfFt3 = MODprojectInfo.GeneralInfo.ConvC
                        UF_Ft = MODprojectInfo.GeneralInfo.ConvLD
                    End If

                    ' The area is taken once from the first plate and used for every plate in the
                    ' loop, including when plates differ.
                    AreaPlate = H.MyPlates(0).AhelixEffective
                    MyMessage = "Bearing plate method"
                    If H.UseLimitingEffectiveStress = True Then MyMessage &= ", with limiting stress"

                    ' The first plate sits InitialOffset from the anchor end, measured back toward
                    ' the support point; later plates lie further along that direction.
                    Xhelical2 = Xprojection + (H.InitialOffset) * Math.Cos(c2)
                    Zhelical2 = Zprojection + (H.InitialOffset) * Math.Sin(c2)

                    ' Uniform plates are placed from the anchor end at InitialOffset + (iH1 − 1) ×
                    ' Hstep, so an offset of 0.5 and S of 3 put the third plate 6.5 along the
                    ' axis; different plates step from the previous plate by the current plate's
                    ' S. iPlateIndex stays 0 for uniform plates and for the first plate, so those
                    ' are capped by plate 0's Qs.
                    For iH1 = 1 To H.Nhelix
                        If iH1 > 1 Then
                            If H.UseDifferentPlates = True Then
                                iPlateIndex = iH1 - 1
                                Hstep = H.MyPlates(iPlateIndex).S
                                Xhelical2 = Xhelical2 + Hstep * Math.Cos(c2)
                                Zhelical2 = Zhelical2 + Hstep * Math.Sin(c2)
                            Else
                                Xhelical2 = Xprojection + (Hstep * (iH1 - 1) + H.InitialOffset) * Math.Cos(c2)
                                Zhelical2 = Zprojection + (Hstep * (iH1 - 1) + H.InitialOffset) * Math.Sin(c2)
                            End If
                        End If
                        'determine the soil for the soil layer
                        Sv = ModMain.SoilAt_XYZ(MyN, Xhelical2, Zhelical2, ST, MyB, MyW, MySoils, tempUserCode, False, DS1, UseCustomLineMode, False, False)

                        ' Cu is the soil cohesion at the plate divided by the unit factor; Phi is
                        ' kept in radians for the tangent in the cylinder term, and bR is reset to
                        ' 1 for each plate.
                        Cu = Sv.c / UF_LbfFt3
                        Phi = (Sv.FR * Math.PI) / 180.0 'change to radians
                        ' Kp comes from the friction angle in degrees as 0.5 × (12 × FR)^(FR /
                        ' 54); for FR = 30 this is 0.5 × 360^0.556 ≈ 13.2. It replaces the value
                        ' set at the top of the function.
                        Kp = 0.5 * (Math.Pow(Sv.FR * 12, (Sv.FR / 54)))
                        bR = 1.0

                        ' Ub, the water pressure at the plate, is passed to SVE together with
                        ' Z_water.
                        Ub = MODwater.Water_UatXYZ(MyN, GWT, MyW, ST, MySTF, Xhelical2, Zhelical2, MyW.Y, MyU, DS1.ProjectInfo, DS1)
                        ' A custom water surface replaces Z_water with its level at the plate; any
                        ' exception in that lookup is ignored and the level chosen earlier is
                        ' kept.
                        Try
                            If GWT.UseCustomSurface(MyN) = True Then
                                Z_water = Y_water(MyN, GWT, Xhelical2, MyW.X)
                            End If
                        Catch ex As Exception
                        End Try

                        ' Qbearing is the stress returned by ModMain.SVE at the plate, capped at
                        ' LimitSVE when that option is on; it feeds both the plate bearing term
                        ' and the cylinder term.
                        Qbearing = ModMain.SVE(MyN, Xhelical2, Zhelical2, Z_water, Ub, ST, MyB, MyW, False, MyU, MySoils, DS1, True, UseCustomLineMode, MOD_SoilCodes.SoilCodes(0), False)
                        If H.UseLimitingEffectiveStress = True Then
                            Qbearing = Math.Min(Qbearing, H.LimitSVE)
                        End If

                        ' Plate bearing is (9 Cu + bR Kp q) × AreaPlate, capped at the plate's Qs.
                        ' Example: Cu 0.5, Kp 13.2, q 1.0 and area 0.74 give (4.5 + 13.2) × 0.74 ≈
                        ' 13.1, under a Qs of 80, with a design share of 13.1 / GammaBearing. Qult
                        ' collects the ultimate values of all plates and QDES their design shares.
                        Qfriction = (9 * Cu + bR * Kp * Qbearing) * AreaPlate
                        Qfriction = Math.Min(Qfriction, H.MyPlates(iPlateIndex).Qs)
                        QDESplate = Qfriction / GammaBearing
                        Qult += Qfriction

                        QDES = QDES + QDESplate

                        ' Cylinder path: each plate after the first adds resistance over a
                        ' cylinder of diameter Lcontact and length Hstep, using the mean Cu plus
                        ' the mean stress times the tangent of the mean friction angle. Example:
                        ' Lcontact 1, Hstep 3, mean Cu 0.5, mean q 1 and mean angle 30° give π × 3
                        ' × (0.5 + 0.577) ≈ 10.2. Phi0, Qbearing0 and Cu0 carry the current plate
                        ' into the next pair, so they are saved after the term is computed.
                        If H.Nhelix > 1 Then
                            'find QultShaft and QDESshaft
                            If iH1 > 1 Then
                                concucone = Math.PI * Lcontact * Hstep * (0.5 * (Cu0 + Cu) + 0.5 * (Qbearing0 + Qbearing) * Math.Tan(0.5 * (Phi0 + Phi)))
                                QDESshaft = concucone / GammaShaft
                                QultShaft += concucone
                                SQS = SQS + QDESshaft
                            End If

                            Phi0 = Phi
                            Qbearing0 = Qbearing
                            Cu0 = Cu
                        End If
                    Next
                    ' The cylinder path ends on the last plate's own bearing, which Qfriction and
                    ' QDESplate still hold from the final loop pass; with a single plate both
                    ' paths equal that plate's bearing.
                    If H.Nhelix > 1 Then
                        QultShaft += Qfriction
                        SQS = SQS + QDESplate
                    Else
                        QultShaft = Qfriction
                        SQS = QDESplate
                    End If

                    ' Shaft friction is considered only when the flag is -1; the length checked is
                    ' from the anchor end to the last plate, InitialOffset + (Nhelix − 1) × Hstep.
                    If H.IncludeShaftFriction = -1.0 Then
                        MyMessage &= ", includes shaft friction."
                        L = Hstep * (H.Nhelix - 1) + H.InitialOffset
                        ' Only when that length is shorter than Lfix is the tieback capacity
                        ' routine run, on a temporary support whose Lfix is that length and a
                        ' tieback copy with the user capacity turned off.
                        If L < SP.Lfix Then
                            Dim SP_TEMP(0) As Support
                            SP_TEMP(0) = SP
                            SP_TEMP(0).Lfix = L
                            Dim TB_TEMP As Tieback = TB
                            With TB_TEMP
                                .UserGeoCap = False
                                ' A grouted shaft bonds over the grout diameter; a plain shaft
                                ' uses Dp with adhesion multipliers DFRP / 100 and DFRC / 100, so
                                ' 50 becomes 0.5.
                                If H.ShaftIsGrouted = True Then
                                    .Dfix = H.ShaftGroutDiameter
                                Else
                                    .Dfix = H.Dp
                                    .UseAdhesionFactors = True
                                    .DFRmult = H.DFRP / 100
                                    .UseDFR_mult = True
                                    .UseC_mult = True
                                    .Cmult = H.DFRC / 100
                                End If
                            End With
                            ' The shaft capacity is added to both the plate sum and the cylinder
                            ' sum, and its design share (divided by GammaShaft) to both design
                            ' sums, so the final minima still compare like with like.
                            Qshaft_TB = ModMain.Tieback_CAPG(MyN, SP_TEMP(0), ST, GWT, MyW, MyB, 10, MyU, MySoils, tempUserCode, DS1, UseSoilBonds, TB_TEMP, UseCustomLineMode, UseSlopeCodeB, secondMessage)
                            Qult += Qshaft_TB
                            QultShaft += Qshaft_TB
                            SQS += Qshaft_TB / GammaShaft
                            QDES = QDES + Qshaft_TB / GammaShaft
                        End If
                    End If

                    'take the minimum QultGeo
                    QultGEO = Math.Min(Qult, QultShaft)
                    ' Ultimate and design values each take the smaller of the two paths
                    ' separately, so the two minima may come from different paths.
                    QDES = Math.Min(QDES, SQS)
                End If
            End If

            ' The method text is stored for stage MyN; an exception there is ignored so the
            ' capacity is still returned.
            Try
                SP.CapGEOcalc(MyN) = MyMessage
            Catch ex As Exception
            End Try
            Return QultGEO
        End Function

        ''' <summary>
        ''' Estimates kT from the shaft diameter with the power law 16.243 × D^−0.561 evaluated in
        ''' unit system 1. Other systems first convert the diameter into system 1 and then divide
        ''' the result by the length ratio, because kT is per length, just as ModifyUnits scales it
        ''' by 1 / U.L. Example with MyU = 1 and D = 2.875: 16.243 × 2.875^−0.561 ≈ 8.98.
        ''' </summary>
        Public Function Estimate_Kt(ByRef Dshaft As Double, ByRef MyU As Integer) As Double
            Dim Dshaft2 As Double = Dshaft
            Dim UF_L As Double = 1.0
            If MyU <> 1 Then
                ' UnitConvert is indexed from 0 for unit system 1, hence MyU − 1.
                Dshaft2 *= UnitConvert(0).Dx / UnitConvert(MyU - 1).Dx
                UF_L = UnitConvert(0).L / UnitConvert(MyU - 1).L
            End If

            Estimate_Kt = 16.243 * Math.Pow(Dshaft2, -0.561)

            Estimate_Kt *= 1.0 / UF_L
        End Function


        ''' <summary>
        ''' Draws support MySP as a helical anchor for stage MyStage: the grouted zone if any, each
        ''' plate as a short slanted stroke, the shaft from the anchor end to the support point,
        ''' then an optional prestress label and GEO/STR labels. World points map to screen as Xo +
        ''' (X − Xmin) × ReverseX × ScaleX, and the same way for Z and Y. The parameter MyTB is the
        ''' anchor type, and its own MyTB field holds the tieback colours.
        ''' </summary>
        Sub Draw(ByRef g As Graphics, ByVal MySP As Support, ByVal MyTB As Helical_Anchor, ByVal MyStage As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphSetting,
                      ByVal MyI As ProjectInformation, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef ShowStressCheckB As Boolean,
                      ByRef ResultOptionB As Integer, ByRef MyFont As Font)

            Dim iL, x1, y1, x2, y2, xh1, yh1, iPlate, x1p, Y1p As Integer
            Dim MyPen As New Pen(Color.DimGray)
            Dim XLoc, YLoc As Single
            Dim MySolidBrush As New SolidBrush(Color.Black)

            Dim ScaleX As Double = MyG.ScaleX
            Dim ScaleY As Double = MyG.ScaleY
            Dim ReverseX, ReverseY As Integer
            Dim Xmin, Ymin As Double
            ' A reversed axis flips the sign and measures from the maximum: with ReverseX set, a
            ' point 5 below Xmax maps to Xo + 5 × ScaleX.
            If MyG.ReverseX = False Then
                ReverseX = 1
                Xmin = MyG.Xmin
            Else
                ReverseX = -1
                Xmin = MyG.Xmax
            End If
            If MyG.ReverseY = False Then
                ReverseY = 1
                Ymin = MyG.Ymin
            Else
                ReverseY = -1
                Ymin = MyG.Ymax
            End If

            'plot location of the helical anchors along the slope/support
            x1 = CInt(Xo + (MySP.X - Xmin) * ReverseX * ScaleX)
            ' Three screen points are used: (x1, y1) is the support point, (x2, y2) the end of the
            ' free length, and (xh1, yh1) the anchor end, Lfree + Lfix back along the axis.
            y1 = CInt(Yo + (MySP.Z - Ymin) * ReverseY * ScaleY)
            x2 = CInt(Xo + ((MySP.X - MySP.Lfree * Math.Cos(MySP.Angle * Math.PI / 180.0)) - Xmin) * ReverseX * ScaleX)
            y2 = CInt(Yo + ((MySP.Z - MySP.Lfree * Math.Sin(MySP.Angle * Math.PI / 180.0)) - Ymin) * ReverseY * ScaleY)

            xh1 = CInt(Xo + ((MySP.X - (MySP.Lfree + MySP.Lfix) * Math.Cos(MySP.Angle * Math.PI / 180.0)) - Xmin) * ReverseX * ScaleX)
            yh1 = CInt(Yo + ((MySP.Z - (MySP.Lfree + MySP.Lfix) * Math.Sin(MySP.Angle * Math.PI / 180.0)) - Ymin) * ReverseY * ScaleY)

            ' Inactive supports get a dashed DimGray pen of width 6; active ones get a solid pen
            ' at least as wide as the grout diameter on screen.
            MyPen.Color = Color.DimGray
            MyPen.DashStyle = Drawing2D.DashStyle.Dash
            MyPen.Width = 6

            If MySP.IsActive(MyStage) Then
                MyPen.DashStyle = Drawing2D.DashStyle.Solid
                MyPen.Color = Color.Black
                MyPen.Width = 2

                ' The grout band is drawn first at full width; the pen is then narrowed by 2 and
                ' recoloured so the next line sits inside the band.
                MyPen.Width = Math.Max(MyPen.Width, MyTB.ShaftGroutDiameter * MyI.ConvDX * ScaleX)
                If ShowTransparentB = True Then
                    MyPen.Color = System.Drawing.Color.FromArgb(TranLevel, CInt(MyPen.Color.R), CInt(MyPen.Color.G), CInt(MyPen.Color.B))
                End If
                If MyTB.ShaftIsGrouted = True Then
                    g.DrawLine(MyPen, xh1, yh1, x2, y2)
                End If
                MyPen.Color = MyTB.MyTB.FixColor
                MyPen.Width -= 2
            End If

            If ShowTransparentB = True Then
                MyPen.Color = System.Drawing.Color.FromArgb(TranLevel, CInt(MyPen.Color.R), CInt(MyPen.Color.G), CInt(MyPen.Color.B))
            End If
            ' Active supports are reset to black and, when stress checks are shown, recoloured by
            ' SupportStressColor; an exception there leaves the pen black.
            If MySP.IsActive(MyStage) Then MyPen.Color = Color.Black
            Try
                If ShowStressCheckB = True And MySP.IsActive(MyStage) = True Then
                    MyPen.Color = SupportStressColor(MySP, MyStage, 2, ResultOptionB)
                End If
            Catch ex As Exception
            End Try

            'draw ground bond segment of anchor (shaft)
            If MyTB.ShaftIsGrouted = True Then
                ' Second, narrower pass over the grouted zone.
                g.DrawLine(MyPen, xh1, yh1, x2, y2)
            End If

            'draw helical plates
            Dim x3plate, y3plate, x4plate, y4plate, Plate_ThicknessScreen, Plate_DiameterScreen, Plate_PitchScreen As Integer
            ' The plate's half-extents on screen are half the pitch and half the diameter
            ' projected through the support angle, so on a horizontal shaft a plate spans about
            ' Pitch across and Dh up and down. The minimums of 1 and 3 pixels keep small plates
            ' visible. iPlate is still 0 here, so the first plate sets the size for uniform
            ' plates.
            Dim DeltaX_plate As Double

            Plate_PitchScreen = CInt(0.5 * ScaleX * MyTB.MyPlates(iPlate).Pitch * MyI.ConvDX * Math.Cos(MySP.Angle * Math.PI / 180.0) +
                                     0.5 * ScaleY * MyTB.MyPlates(iPlate).Dh * MyI.ConvDX * Math.Sin(MySP.Angle * Math.PI / 180.0))
            Plate_DiameterScreen = CInt(0.5 * ScaleX * MyTB.MyPlates(iPlate).Pitch * MyI.ConvDX * Math.Sin(MySP.Angle * Math.PI / 180.0) +
                                        0.5 * ScaleY * MyTB.MyPlates(iPlate).Dh * MyI.ConvDX * Math.Cos(MySP.Angle * Math.PI / 180.0))
            Plate_PitchScreen = Math.Max(Math.Abs(Plate_PitchScreen), 1)
            Plate_DiameterScreen = Math.Max(Math.Abs(Plate_DiameterScreen), 3)

            ' Plate stroke width is the plate thickness on screen, at least 2 pixels.
            Plate_ThicknessScreen = CInt(Math.Max(2, ScaleX * MyTB.MyPlates(iPlate).Th * MyI.ConvDX))
            MyPen.Width = Plate_ThicknessScreen

            Dim total_helical As Double
            ' Distance from the support point to the first plate along the axis: Lfree + Lfix less
            ' the offset multiplied by ConvDX.
            total_helical = MySP.Lfree + MySP.Lfix - MyTB.InitialOffset * MyI.ConvDX

            ' Uniform plates sit at total_helical − (iL − 1) × S from the support point, so each
            ' next plate is one spacing closer to it; each stroke runs from (x − pitch, y −
            ' diameter) to (x + pitch, y + diameter).
            If MyTB.UseDifferentPlates = False Then
                For iL = 1 To MyTB.Nhelix
                    DeltaX_plate = (iL - 1) * MyTB.MyPlates(iPlate).S
                    x1p = CInt(Xo + ((MySP.X - (total_helical - DeltaX_plate) * Math.Cos(MySP.Angle * Math.PI / 180.0)) - Xmin) * ReverseX * ScaleX)
                    Y1p = CInt(Yo + ((MySP.Z - (total_helical - DeltaX_plate) * Math.Sin(MySP.Angle * Math.PI / 180.0)) - Ymin) * ReverseY * ScaleY)

                    x3plate = x1p - Plate_PitchScreen
                    y3plate = Y1p - Plate_DiameterScreen
                    x4plate = x1p + Plate_PitchScreen
                    y4plate = Y1p + Plate_DiameterScreen
                    g.DrawLine(MyPen, x3plate, y3plate, x4plate, y4plate)
                Next iL
            Else
                ' Different plates start from the first plate's screen point and move it on each
                ' pass by (iL − 1) times that plate's S, resizing the stroke from that plate's
                ' Pitch and Dh.
                x1p = CInt(Xo + ((MySP.X - total_helical * Math.Cos(MySP.Angle * Math.PI / 180.0)) - Xmin) * ReverseX * ScaleX)
                Y1p = CInt(Yo + ((MySP.Z - total_helical * Math.Sin(MySP.Angle * Math.PI / 180.0)) - Ymin) * ReverseY * ScaleY)
                For iL = 1 To MyTB.Nhelix
                    iPlate = iL - 1
                    Plate_PitchScreen = CInt(0.5 * ScaleX * MyTB.MyPlates(iPlate).Pitch * MyI.ConvDX * Math.Cos(MySP.Angle * Math.PI / 180.0) +
                                             0.5 * ScaleY * MyTB.MyPlates(iPlate).Dh * MyI.ConvDX * Math.Sin(MySP.Angle * Math.PI / 180.0))
                    Plate_DiameterScreen = CInt(0.5 * ScaleX * MyTB.MyPlates(iPlate).Pitch * MyI.ConvDX * Math.Sin(MySP.Angle * Math.PI / 180.0) +
                                             0.5 * ScaleY * MyTB.MyPlates(iPlate).Dh * MyI.ConvDX * Math.Cos(MySP.Angle * Math.PI / 180.0))
                    Plate_PitchScreen = Math.Max(Math.Abs(Plate_PitchScreen), 1)
                    Plate_DiameterScreen = Math.Max(Math.Abs(Plate_DiameterScreen), 3)

                    DeltaX_plate = (iL - 1) * MyTB.MyPlates(iPlate).S
                    x1p = CInt(x1p + DeltaX_plate * Math.Cos(MySP.Angle * Math.PI / 180.0) * ReverseX * ScaleX)
                    Y1p = CInt(Y1p + DeltaX_plate * Math.Sin(MySP.Angle * Math.PI / 180.0) * ReverseY * ScaleY)

                    x3plate = x1p - Plate_PitchScreen
                    y3plate = Y1p - Plate_DiameterScreen
                    x4plate = x1p + Plate_PitchScreen
                    y4plate = Y1p + Plate_DiameterScreen
                    g.DrawLine(MyPen, x3plate, y3plate, x4plate, y4plate)
                Next iL
            End If

            ' The shaft is drawn over the full length from the anchor end to the support point, as
            ' wide as Dp on screen but at least 2 pixels, and DarkGray when active.
            MyPen.Width = Math.Max(2, MyTB.Dp * MyI.ConvDX * ScaleX)
            MyPen.Color = Color.DimGray
            If MySP.IsActive(MyStage) = True Then MyPen.Color = Color.DarkGray

            If ShowTransparentB = True Then
                MyPen.Color = System.Drawing.Color.FromArgb(TranLevel, CInt(MyPen.Color.R), CInt(MyPen.Color.G), CInt(MyPen.Color.B))
            End If
            If MySP.IsActive(MyStage) = True And ShowStressCheckB = True Then
                MyPen.Color = SupportStressColor(MySP, MyStage, 1, ResultOptionB)
            End If
            g.DrawLine(MyPen, xh1, yh1, x1, y1)
            ' The prestress label shows the prestress divided by the support spacing S, rounded,
            ' with the force and length unit names. It is placed near the midpoint between the
            ' anchor end and the free-length end by moving left 5 pixels per character, so a
            ' 10-character label starts 50 pixels left.
            If MySP.IsPrestressed(MyStage) = True And MySP.IsActive(MyStage) = True Then
                Dim MyPrestress As String = "p " & Math.Round(MySP.Prestress(MyStage) / MySP.S) & " " & MyI.UnitF & "/" & MyI.UnitL
                XLoc = CSng((xh1 + x2) / 2 - MyPrestress.Length * 5)
                YLoc = CSng((yh1 + y2) / 2 - 6)
                g.DrawString(MyPrestress, MyFont, MySolidBrush, XLoc, YLoc)
            End If

            ' GEO and STR ratios are rounded to 3 decimals; Show_Envelopes switches each to its
            ' envelope value, and Show_GlobalEnvelopes, checked last, overrides both.
            If MySP.IsActive(MyStage) = True And ShowStressCheckB = True And Show_MinMax = True Then
                Dim MyMessage, MyMessageGEO, MyMessageSTR As String
                MyMessageGEO = Math.Round(MySP.StressCheckGEO(MyStage), 3)
                If Show_Envelopes = True Then
                    MyMessageGEO = Math.Round(MySP.StressCheckMaxGEO, 3)
                End If
                If Show_GlobalEnvelopes = True Then MyMessageGEO = Math.Round(MySP.StressCheckMaxGEOGlobal, 3)
                MyMessageGEO = "GEO= " & MyMessageGEO

                MyMessageSTR = Math.Round(MySP.StressCheckSTR(MyStage), 3)
                If Show_Envelopes = True Then
                    MyMessageSTR = Math.Round(MySP.StressCheckMaxSTR, 3)
                End If
                If Show_GlobalEnvelopes = True Then MyMessageSTR = Math.Round(MySP.StressCheckMaxSTRGlobal, 3)
                MyMessageSTR = "STR= " & MyMessageSTR

                MyMessage = MyMessageGEO & vbCrLf & MyMessageSTR

                ' MyFlip is 1 when the axis cosine is positive and 0 when it is negative, so the
                ' text ends at the anchor end in the first case and starts there in the second;
                ' vertically it is centred on the anchor end.
                Dim MyFlip As Double = Math.Cos(MySP.Angle * Math.PI / 180.0) / Math.Abs(Math.Cos(MySP.Angle * Math.PI / 180.0))
                If MyFlip < 0 Then MyFlip = 0

                XLoc = CSng(xh1 - g.MeasureString(MyMessage, MyFont, 200).ToSize.Width * MyFlip)
                YLoc = CSng(yh1 - 0.5 * g.MeasureString(MyMessage, MyFont, 200).ToSize.Height)

                g.DrawString(MyMessage, MyFont, MySolidBrush, XLoc, YLoc)
            End If

        End Sub
        ''' <summary>
        ''' Converts each stored anchor dimension by its unit factor and then every plate, so like
        ''' the plate version it must run once per change of unit system. kT is divided by U.L
        ''' because it is per length; DFRP and DFRC are percentages and stay as they are. Every
        ''' MyPlates entry must exist.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversion, ByRef DoRound As Boolean)
            Dim k As Integer
            Dp *= U.Dx
            Tp *= U.Dx
            A *= U.A
            I *= U.I
            Sxx *= U.Sx
            Zxx *= U.Sx
            r *= U.Dx
            J *= U.I
            Ty *= U.M
            Tplastic *= U.M
            InitialOffset *= U.L
            Fy *= U.fc
            Fu *= U.fc
            QuT *= U.F
            Qshaft *= U.F

            kT *= 1 / U.L
            TorqueRating *= U.M

            ' aC1 and aC2 are set to fixed values, while Clim1, Clim2 and LimitSVE scale with U.S.
            MyTB.aC1 = 0.8
            MyTB.aC2 = 0.5
            MyTB.Clim1 *= U.S
            MyTB.Clim2 *= U.S
            LimitSVE *= U.S

            If DoRound = True Then
                Dp = Math.Round(Dp, U.rDx)
                Tp = Math.Round(Tp, U.rDx)
                A = Math.Round(A, U.rA)
                I = Math.Round(I, U.rI)
                Sxx = Math.Round(Sxx, U.rSx)
                Zxx = Math.Round(Zxx, U.rSx)
                r = Math.Round(r, U.rDx)
                J = Math.Round(J, U.rI)
                Ty = Math.Round(Ty, U.rM)
                Tplastic = Math.Round(Tplastic, U.rM)
                InitialOffset = Math.Round(InitialOffset, U.rL)
                Fy = Math.Round(Fy, U.rfc)
                Fu = Math.Round(Fu, U.rfc)
                QuT = Math.Round(QuT, U.rF)
                Qshaft = Math.Round(Qshaft, U.rF)

                kT = Math.Round(kT, U.rL)
                TorqueRating = Math.Round(TorqueRating, U.rF)
            End If

            For k = 0 To MyPlates.GetUpperBound(0)
                MyPlates(k).ModifyUnits(U, DoRound)
            Next
        End Sub


        ''' <summary>
        ''' Writes one anchor record: the name on its own line; then the text fields, section
        ''' values, first-plate geometry and options separated by D, ending with
        ''' UseTorqueRatingMethod and a line break; then the tieback block from TiebackToString;
        ''' then, from version 8.149, the plate lines. FromString reads in the same order, so both
        ''' must change together.
        ''' </summary>
        Function ToString(ByRef D As String, ByRef MyVER As Double) As String
            ' Empty text fields become a single space so each one writes at least one character
            ' before its delimiter; this changes the object's fields as well as the output.
            If Name = "" Then Name = " "
            If MAN = "" Then MAN = " "
            If TEL = "" Then TEL = " "
            If WEB = "" Then WEB = " "

            ToString += Name & vbCrLf
            ToString += MAN & D
            ToString += TEL & D
            ToString += WEB & D
            ToString += Dp & D
            ToString += Tp & D

            ToString += A & D
            ToString += I & D
            ToString += Sxx & D
            ToString += Zxx & D
            ToString += r & D
            ToString += J & D
            ToString += Ty & D
            ToString += Tplastic & D
            ' First-plate values go into the main line for every version, so files older than
            ' 8.149, which have no plate lines, still carry one plate.
            ToString += MyPlates(0).S & D
            ToString += MyPlates(0).Dh & D
            ToString += MyPlates(0).Th & D
            ToString += MyPlates(0).AhelixEffective & D
            ToString += MyPlates(0).Pitch & D
            ToString += Nhelix & D
            ToString += InitialOffset & D
            ToString += Fy & D
            ToString += Fu & D
            ToString += E & D

            ToString += QuT & D
            ToString += Qshaft & D
            ToString += DFRP & D
            ToString += DFRC & D
            ToString += UseLimitingEffectiveStress & D
            ToString += LimitSVE & D
            ToString += UseSoilBonds & D
            ToString += IncludeShaftFriction & D
            ToString += ShaftIsGrouted & D
            ToString += ShaftGroutDiameter & D
            ToString += MyPlates(0).Qs & D
            ToString += MyPlates(0).QsAll & D
            ToString += kT & D
            ToString += TorqueRating & D
            ' ElasticModification appears from version 8.147 and UseDifferentPlates from 8.149.
            If MyVER >= 8.147 Then ToString += ElasticModification & D
            If MyVER >= 8.149 Then
                ToString += UseDifferentPlates & D
            End If
            ToString += UseTorqueRatingMethod & vbCrLf

            ' The tieback block carries the anchor name, so MyTB.Name is synced first.
            MyTB.Name = Name
            TiebackToString(ToString, MyTB, D, MyVER)

            ' With different plates each array entry gets its own line, otherwise only plate 0
            ' does; FromString reads Nhelix lines in the first case, so the array must hold Nhelix
            ' entries when written.
            If MyVER >= 8.149 Then
                Dim k As Integer
                Dim ToStringHelical As String
                If UseDifferentPlates = True Then
                    For k = 0 To MyPlates.GetUpperBound(0)
                        ToStringHelical = MyPlates(k).ToString(D, MyVER)
                        ToString += ToStringHelical
                    Next
                Else
                    ToStringHelical = MyPlates(0).ToString(D, MyVER)
                    ToString += ToStringHelical
                End If
            End If
        End Function

        ''' <summary>
        ''' Reads one record written by ToString, in the same order, advancing nST. The main line
        ''' rebuilds plate 0 from its first-plate fields so older files still get a plate, and from
        ''' version 8.149 the plate lines after the tieback block replace those values.
        ''' </summary>
        Function FromString(ByRef H As Helical_Anchor, ByRef e1 As String, ByRef nST As Integer, ByRef D As String, ByRef MyVER As Double)
            Dim k As Integer

            ' The name is a line of its own, so it is read up to vbCrLf.
            Name = GetTextToCharNew(e1, nST, vbCrLf)
            MAN = GetTextToCharNew(e1, nST, D)
            TEL = GetTextToCharNew(e1, nST, D)
            WEB = GetTextToCharNew(e1, nST, D)
            Dp = GetTextToCharNew(e1, nST, D)
            Tp = GetTextToCharNew(e1, nST, D)

            A = GetTextToCharNew(e1, nST, D)
            I = GetTextToCharNew(e1, nST, D)
            Sxx = GetTextToCharNew(e1, nST, D)
            Zxx = GetTextToCharNew(e1, nST, D)
            r = GetTextToCharNew(e1, nST, D)
            J = GetTextToCharNew(e1, nST, D)
            Ty = GetTextToCharNew(e1, nST, D)
            Tplastic = GetTextToCharNew(e1, nST, D)

            ' MyPlates is reset to one new plate, dropping whatever the constructor or an earlier
            ' read left there.
            ReDim MyPlates(0)
            MyPlates(0) = New Helical_Plate
            MyPlates(0).S = GetTextToCharNew(e1, nST, D)
            MyPlates(0).Dh = GetTextToCharNew(e1, nST, D)
            MyPlates(0).Th = GetTextToCharNew(e1, nST, D)
            MyPlates(0).AhelixEffective = GetTextToCharNew(e1, nST, D)
            MyPlates(0).Pitch = GetTextToCharNew(e1, nST, D)

            ' Nhelix decides how many plate lines follow when UseDifferentPlates is set.
            Nhelix = GetTextToCharNew(e1, nST, D)
            InitialOffset = GetTextToCharNew(e1, nST, D)

            Fy = GetTextToCharNew(e1, nST, D)
            Fu = GetTextToCharNew(e1, nST, D)
            E = GetTextToCharNew(e1, nST, D)

            QuT = GetTextToCharNew(e1, nST, D)
            Qshaft = GetTextToCharNew(e1, nST, D)

            DFRP = GetTextToCharNew(e1, nST, D)
            DFRC = GetTextToCharNew(e1, nST, D)
            UseLimitingEffectiveStress = GetTextToCharNew(e1, nST, D)
            LimitSVE = GetTextToCharNew(e1, nST, D)

            UseSoilBonds = GetTextToCharNew(e1, nST, D)
            IncludeShaftFriction = GetTextToCharNew(e1, nST, D)

            ShaftIsGrouted = GetTextToCharNew(e1, nST, D)
            ShaftGroutDiameter = GetTextToCharNew(e1, nST, D)
            MyPlates(0).Qs = GetTextToCharNew(e1, nST, D)
            MyPlates(0).QsAll = GetTextToCharNew(e1, nST, D)
            kT = GetTextToCharNew(e1, nST, D)
            TorqueRating = GetTextToCharNew(e1, nST, D)
            ' Older files get ElasticModification 4 and UseDifferentPlates False.
            If MyVER >= 8.147 Then ElasticModification = GetTextToCharNew(e1, nST, D) Else ElasticModification = 4
            If MyVER >= 8.149 Then
                UseDifferentPlates = GetTextToCharNew(e1, nST, D)
            Else
                UseDifferentPlates = False
            End If

            UseTorqueRatingMethod = GetTextToCharNew(e1, nST, vbCrLf)

            ' StringToTieback reads the tieback block and returns the position after it; the plate
            ' lines must be read only after this.
            nST = StringToTieback(e1, nST, MyTB, D, MyVER)
            If MyVER >= 8.149 Then
                If UseDifferentPlates = True Then
                    ' Each slot is replaced by a new plate read from its own line, so even plate
                    ' 0's main-line values are overwritten.
                    ReDim Preserve MyPlates(Nhelix - 1)
                    For k = 0 To Nhelix - 1
                        MyPlates(k) = New Helical_Plate
                        MyPlates(k).FromString(e1, nST, D, MyVER)
                    Next
                Else
                    ' With uniform plates the single plate line overwrites plate 0, including the
                    ' IsRectangular and IsConcrete flags that the main line lacks.
                    MyPlates(0).FromString(e1, nST, D, MyVER)
                End If
            End If
        End Function


        ''' <summary>
        ''' Collects into Iused the index of each helical anchor used by supports across all design
        ''' sections and returns True if any section uses one. Iused is appended to, not cleared, so
        ''' entries already present remain.
        ''' </summary>
        Function UsedHelicals(ByRef DS() As DesignSection, ByRef Iused() As Integer) As Boolean
            Dim dsT As Boolean
            Dim U_Helical As Boolean
            Dim I2 As Integer
            Dim k As Integer
            For k = 0 To DS.GetUpperBound(0)
                dsT = UsedHelicals(DS(k), Iused)
                If dsT = True Then U_Helical = True
            Next

            ' After all sections are scanned, duplicates and -1 entries are dropped.
            If U_Helical = True Then
                'remove duplicates
                I2 = Array_removeDuplicates(Iused)

                'then take out any -1s (assigned to non-helix anchor)
                For k = Iused.GetUpperBound(0) To 0 Step -1
                    ' Walking down from the top keeps each removal from shifting entries that are
                    ' not yet checked.
                    If Iused(k) = -1 Then Array_RemoveItem(Iused, k)
                Next
            End If

            UsedHelicals = U_Helical
        End Function
        ''' <summary>
        ''' Appends DS.Supports(k).Index for each support of Type 0 flagged as helical and returns
        ''' True if at least one was found; the 0 and -1 assigned to the Boolean result are VB's
        ''' False and True. A section with no supports returns False and leaves Iused unchanged.
        ''' </summary>
        Function UsedHelicals(ByRef DS As DesignSection, ByRef Iused() As Integer) As Boolean
            If DS.Supports Is Nothing Then
                UsedHelicals = 0
            Else
                Dim Up As Integer
                Dim k As Integer
                ' A Nothing Iused starts the upper bound at -1, so the first index lands in slot
                ' 0.
                If Iused Is Nothing Then
                    Up = -1
                Else
                    Up = Iused.GetUpperBound(0)
                End If

                For k = 0 To DS.Supports.GetUpperBound(0)
                    If DS.Supports(k).Type = 0 Then     'anchor
                        If DS.Supports(k).IsHelicalAnchor = True Then
                            Up += 1
                            ReDim Preserve Iused(Up)
                            Iused(Up) = DS.Supports(k).Index
                            UsedHelicals = -1
                        End If
                    End If
                Next
            End If
        End Function
    End Class
    ''' <summary>
    ''' Writes the helical block: a header line, the upper bound of H (one less than the anchor
    ''' count, so 18 anchors write 17), each anchor record, and a footer line. StringToHelicals
    ''' reads it back in that order.
    ''' </summary>
    Sub HelicalAnchorsToString(ByRef e As String, ByRef H() As Helical_Anchor, ByRef D As String, ByRef MyVER As Double)
        Dim j, iMax As Integer
        iMax = H.GetUpperBound(0)
        e += "* HELICAL ANCHOR DATA" & vbCrLf
        e += iMax & vbCrLf
        For j = 0 To iMax
            e += H(j).ToString(D, MyVER)
        Next
        e += "* END HELICAL ANCHOR DATA" & vbCrLf
    End Sub

    ''' <summary>
    ''' Reads the block written by HelicalAnchorsToString: the header line, the count line, one
    ''' record per anchor, and the footer line.
    ''' </summary>
    Sub StringToHelicals(ByRef e As String, ByRef H() As Helical_Anchor, ByRef nST As Integer, ByRef D As String, ByRef MyVER As Double)
        'reads string from the data file

        Dim Version As String = GetTextToCharNew(e, nST, vbCrLf)
        Dim NumberOfAnchor, k As Integer

        NumberOfAnchor = CInt(GetTextToCharNew(e, nST, vbCrLf))

        ' The stored number is the upper bound, so ReDim H(NumberOfAnchor) gives NumberOfAnchor +
        ' 1 anchors, matching what was written.
        ReDim H(NumberOfAnchor)
        For k = 0 To NumberOfAnchor
            H(k) = New Helical_Anchor()
            ' Each anchor is created first so FromString fills a fresh object that starts from the
            ' constructor defaults.
            H(k).FromString(H(k), e, nST, D, MyVER)
        Next

        ' The footer line is consumed so nST points past the block.
        Version = GetTextToCharNew(e, nST, vbCrLf)

    End Sub

    ''' <summary>
    ''' Fills H with 18 catalog anchors, indices 0 to 17, in unit system 1, then sets shared
    ''' defaults on each and converts them to system MyU when it is not 1. Entries 0 to 3 give
    ''' section values directly; entries 4 to 17 derive A, I, Sxx, Zxx, r and J from Dp and Tp, and
    ''' most of them derive Ty from TorqueRating × kT.
    ''' </summary>
    Sub SetDefault_HelicalAnchors(ByRef H() As Helical_Anchor, ByVal MyU As Integer)
        ReDim H(17)
        Dim i As Integer
        Dim k As Integer
        k = 0
        H(k) = New Helical_Anchor
        H(k).Name = "Shaft 2-3/8 x 12 inch helix"
        H(k).MAN = "RAM JACK"
        H(k).WEB = "www.ramjack.com"
        H(k).TEL = "Not specified"
        H(k).Dp = 2.375
        H(k).Tp = 0.19
        H(k).A = 1.304
        H(k).Fy = 60
        H(k).Fu = 80
        H(k).I = 0.784
        H(k).Sxx = 0.66
        H(k).Zxx = 0.909
        H(k).r = 0.755
        H(k).J = 1.568
        H(k).Ty = 4.13
        H(k).Tplastic = 4.47
        H(k).Qshaft = 43.5

        ReDim H(k).MyPlates(0)
        H(k).MyPlates(0) = New Helical_Plate
        H(k).UseDifferentPlates = False
        H(k).MyPlates(0).Dh = 12
        H(k).MyPlates(0).Th = 0.375
        H(k).MyPlates(0).AhelixEffective = 0.755
        H(k).MyPlates(0).Qs = 87
        H(k).MyPlates(0).QsAll = 43.5
        ' The spacing is three plate diameters divided by 12, so a Dh of 12 gives S = 3.
        H(k).MyPlates(0).S = 3 * H(k).MyPlates(0).Dh / 12.0

        H(k).kT = 10
        H(k).TorqueRating = 4
        H(k).UseTorqueRatingMethod = False
        H(k).UseSoilBonds = False

        k = 1
        H(k) = New Helical_Anchor
        H(k).Name = "Shaft 2-7/8 x 12 inch helix"
        H(k).MAN = "RAM JACK"
        H(k).WEB = "www.ramjack.com"
        H(k).TEL = "Not specified"

        H(k).Dp = 2.875
        H(k).Tp = 0.217
        H(k).A = 1.812
        H(k).Fy = 60
        H(k).Fu = 80
        H(k).I = 1.611
        H(k).Sxx = 1.121
        H(k).Zxx = 1.536
        H(k).r = 0.923
        H(k).J = 3.222
        H(k).Ty = 7.8
        H(k).Tplastic = 8.5
        H(k).Qshaft = 43.5

        ReDim H(k).MyPlates(0)
        H(k).MyPlates(0) = New Helical_Plate
        H(k).UseDifferentPlates = False
        H(k).MyPlates(0).Dh = 12
        H(k).MyPlates(0).Th = 0.5
        H(k).MyPlates(0).AhelixEffective = 0.74
        H(k).MyPlates(0).Qs = 128
        H(k).MyPlates(0).QsAll = 64.0
        H(k).MyPlates(0).S = 3 * H(k).MyPlates(0).Dh / 12.0

        H(k).kT = 9
        H(k).TorqueRating = 4
        H(k).UseTorqueRatingMethod = False
        H(k).UseSoilBonds = False

        k = 2
        H(k) = New Helical_Anchor
        H(k).Name = "Shaft 3-1/2 x 12 inch helix"
        H(k).MAN = "RAM JACK"
        H(k).WEB = "www.ramjack.com"
        H(k).TEL = "Not specified"

        H(k).Dp = 3.5
        H(k).Tp = 0.254
        H(k).A = 2.59
        H(k).Fy = 60
        H(k).Fu = 80
        H(k).I = 3.432
        H(k).Sxx = 1.961
        H(k).Zxx = 2.682
        H(k).r = 1.151
        H(k).J = 6.865
        H(k).Ty = 12.1
        H(k).Tplastic = 13
        H(k).Qshaft = 43.5

        ReDim H(k).MyPlates(0)
        H(k).MyPlates(0) = New Helical_Plate
        H(k).UseDifferentPlates = False
        H(k).MyPlates(0).Dh = 12
        H(k).MyPlates(0).Th = 0.5
        H(k).MyPlates(0).AhelixEffective = 0.719
        H(k).MyPlates(0).Qs = 161
        H(k).MyPlates(0).QsAll = 80.5
        H(k).MyPlates(0).S = 3 * H(k).MyPlates(0).Dh / 12.0

        H(k).kT = 8
        H(k).TorqueRating = 12
        H(k).UseTorqueRatingMethod = False
        H(k).UseSoilBonds = False

        k = 3
        H(k) = New Helical_Anchor
        H(k).Name = "Shaft 4-1/2 x 12 inch helix"
        H(k).MAN = "RAM JACK"
        H(k).WEB = "www.ramjack.com"
        H(k).TEL = "Not specified"

        H(k).Dp = 4.5
        H(k).Tp = 0.438
        H(k).A = 5.589
        H(k).Fy = 60
        H(k).Fu = 80
        H(k).I = 11.66
        H(k).Sxx = 5.183
        H(k).Zxx = 7.255
        H(k).r = 1.445
        H(k).J = 23.32
        H(k).Ty = 23
        H(k).Tplastic = 25.2

        ReDim H(k).MyPlates(0)
        H(k).MyPlates(0) = New Helical_Plate
        H(k).UseDifferentPlates = False

        H(k).Qshaft = 43.5
        H(k).MyPlates(0).Dh = 12
        H(k).MyPlates(0).Th = 0.5
        H(k).MyPlates(0).AhelixEffective = 0.675
        H(k).MyPlates(0).Qs = 189
        H(k).MyPlates(0).QsAll = 94.5
        H(k).MyPlates(0).S = 3 * H(k).MyPlates(0).Dh / 12.0

        H(k).kT = 8
        H(k).TorqueRating = 21

        k = 4
        H(k) = New Helical_Anchor
        H(k).Name = "MH313-Galvanized"
        H(k).MAN = "Magnum piering"
        H(k).WEB = "www.magnumpiering.com"
        H(k).TEL = "1-800-822-7437"

        H(k).Dp = 3
        H(k).Tp = 0.125
        ' Shaft area is the annulus π/4 × (Dp² − (Dp − 2Tp)²); for Dp 3 and Tp 0.125 it is π/4 ×
        ' 1.4375 ≈ 1.129.
        H(k).A = Math.PI / 4.0 * (H(k).Dp ^ 2 - (H(k).Dp - 2 * H(k).Tp) ^ 2)
        H(k).kT = 8
        H(k).Fy = 65
        H(k).Fu = 80
        ' I, Sxx, Zxx and J come from the pipe helpers, rounded with digits from project settings;
        ' r is √(I / A).
        H(k).I = PipeI(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundDX)
        H(k).Sxx = PipeSxx(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundSX)
        H(k).Zxx = PipeZ(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundSX)
        H(k).r = Math.Round(Math.Sqrt(H(k).I / H(k).A), MODprojectInfo.GeneralInfo.RoundA)
        H(k).J = PipeJ(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundIX)
        H(k).Ty = 32
        ' Tplastic scales Ty by 80/65, the same ratio as these entries' Fu to Fy, and rounds to
        ' one decimal, so 32 gives 39.4.
        H(k).Tplastic = Math.Round(H(k).Ty * 80 / 65.0, 1)
        H(k).Qshaft = 70

        ReDim H(k).MyPlates(0)
        H(k).MyPlates(0) = New Helical_Plate
        H(k).UseDifferentPlates = False
        H(k).MyPlates(0).Dh = 12
        H(k).MyPlates(0).Th = 0.5
        H(k).MyPlates(0).AhelixEffective = 0.74
        H(k).MyPlates(0).Qs = 128
        H(k).MyPlates(0).QsAll = 64.0
        H(k).MyPlates(0).S = 3 * H(k).MyPlates(0).Dh / 12.0

        H(k).TorqueRating = 4
        H(k).UseTorqueRatingMethod = False
        H(k).UseSoilBonds = False

        k = 5
        H(k) = New Helical_Anchor
        H(k).Name = "MH313R-Galvanized"
        H(k).MAN = "Magnum piering"
        H(k).WEB = "www.magnumpiering.com"
        H(k).TEL = "1-800-822-7437"

        H(k).Dp = 3
        H(k).Tp = 0.125
        H(k).Qshaft = 70
        H(k).A = Math.PI / 4.0 * (H(k).Dp ^ 2 - (H(k).Dp - 2 * H(k).Tp) ^ 2)
        H(k).kT = 8
        H(k).TorqueRating = 6
        H(k).Fy = 65
        H(k).Fu = 80
        H(k).I = PipeI(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundDX)
        H(k).Sxx = PipeSxx(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundSX)
        H(k).Zxx = PipeZ(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundSX)
        H(k).r = Math.Round(Math.Sqrt(H(k).I / H(k).A), MODprojectInfo.GeneralInfo.RoundA)
        H(k).J = PipeJ(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundIX)
        ' Ty is TorqueRating × kT rounded to a whole number, e.g. 6 × 8 = 48, and Tplastic is then
        ' 48 × 80 / 65 ≈ 59.1.
        H(k).Ty = Math.Round(H(k).TorqueRating * H(k).kT, 0)
        H(k).Tplastic = Math.Round(H(k).Ty * 80 / 65.0, 1)

        ReDim H(k).MyPlates(0)
        H(k).MyPlates(0) = New Helical_Plate
        H(k).UseDifferentPlates = False
        H(k).MyPlates(0).Dh = 12
        H(k).MyPlates(0).Th = 0.5
        H(k).MyPlates(0).AhelixEffective = 0.74
        H(k).MyPlates(0).Qs = 128
        H(k).MyPlates(0).QsAll = 64.0
        H(k).MyPlates(0).S = 3 * H(k).MyPlates(0).Dh / 12.0

        H(k).UseTorqueRatingMethod = False
        H(k).UseSoilBonds = False

        k = 6
        H(k) = New Helical_Anchor
        H(k).Name = "MH325-Galvanized"
        H(k).MAN = "Magnum piering"
        H(k).WEB = "www.magnumpiering.com"
        H(k).TEL = "1-800-822-7437"

        H(k).Dp = 3
        H(k).Tp = 0.25
        H(k).Qshaft = 136
        H(k).A = Math.PI / 4.0 * (H(k).Dp ^ 2 - (H(k).Dp - 2 * H(k).Tp) ^ 2)
        H(k).kT = 8
        H(k).TorqueRating = 8.7
        H(k).Fy = 65
        H(k).Fu = 80
        H(k).I = PipeI(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundDX)
        H(k).Sxx = PipeSxx(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundSX)
        H(k).Zxx = PipeZ(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundSX)
        H(k).r = Math.Round(Math.Sqrt(H(k).I / H(k).A), MODprojectInfo.GeneralInfo.RoundA)
        H(k).J = PipeJ(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundIX)
        H(k).Ty = Math.Round(H(k).TorqueRating * H(k).kT, 0)
        H(k).Tplastic = Math.Round(H(k).Ty * 80 / 65.0, 1)

        ReDim H(k).MyPlates(0)
        H(k).MyPlates(0) = New Helical_Plate
        H(k).UseDifferentPlates = False
        H(k).MyPlates(0).Dh = 12
        H(k).MyPlates(0).Th = 0.5
        H(k).MyPlates(0).AhelixEffective = 0.74
        H(k).MyPlates(0).Qs = 128
        H(k).MyPlates(0).QsAll = 64.0
        H(k).MyPlates(0).S = 3 * H(k).MyPlates(0).Dh / 12.0

        H(k).UseTorqueRatingMethod = False
        H(k).UseSoilBonds = False

        k = 7
        H(k) = New Helical_Anchor
        H(k).Name = "MH325R-Galvanized"
        H(k).MAN = "Magnum piering"
        H(k).WEB = "www.magnumpiering.com"
        H(k).TEL = "1-800-822-7437"

        H(k).Dp = 3
        H(k).Tp = 0.25
        H(k).Qshaft = 136
        H(k).A = Math.PI / 4.0 * (H(k).Dp ^ 2 - (H(k).Dp - 2 * H(k).Tp) ^ 2)
        H(k).kT = 8
        H(k).TorqueRating = 12.7
        H(k).Fy = 65
        H(k).Fu = 80
        H(k).I = PipeI(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundDX)
        H(k).Sxx = PipeSxx(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundSX)
        H(k).Zxx = PipeZ(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundSX)
        H(k).r = Math.Round(Math.Sqrt(H(k).I / H(k).A), MODprojectInfo.GeneralInfo.RoundA)
        H(k).J = PipeJ(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundIX)
        H(k).Ty = Math.Round(H(k).TorqueRating * H(k).kT, 0)
        H(k).Tplastic = Math.Round(H(k).Ty * 80 / 65.0, 1)

        ReDim H(k).MyPlates(0)
        H(k).MyPlates(0) = New Helical_Plate
        H(k).UseDifferentPlates = False
        H(k).MyPlates(0).Dh = 12
        H(k).MyPlates(0).Th = 0.5
        H(k).MyPlates(0).AhelixEffective = 0.74
        H(k).MyPlates(0).Qs = 128
        H(k).MyPlates(0).QsAll = 64.0
        H(k).MyPlates(0).S = 3 * H(k).MyPlates(0).Dh / 12.0

        H(k).UseTorqueRatingMethod = False
        H(k).UseSoilBonds = False

        k = 8
        H(k) = New Helical_Anchor
        H(k).Name = "MH425-Galvanized"
        H(k).MAN = "Magnum piering"
        H(k).WEB = "www.magnumpiering.com"
        H(k).TEL = "1-800-822-7437"

        H(k).Dp = 4
        H(k).Tp = 0.25
        H(k).Qshaft = 210
        H(k).A = Math.PI / 4.0 * (H(k).Dp ^ 2 - (H(k).Dp - 2 * H(k).Tp) ^ 2)
        H(k).kT = 5.7
        H(k).TorqueRating = 24
        H(k).Fy = 65
        H(k).Fu = 80
        H(k).I = PipeI(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundDX)
        H(k).Sxx = PipeSxx(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundSX)
        H(k).Zxx = PipeZ(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundSX)
        H(k).r = Math.Round(Math.Sqrt(H(k).I / H(k).A), MODprojectInfo.GeneralInfo.RoundA)
        H(k).J = PipeJ(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundIX)
        H(k).Ty = Math.Round(H(k).TorqueRating * H(k).kT, 0)
        H(k).Tplastic = Math.Round(H(k).Ty * 80 / 65.0, 1)

        ReDim H(k).MyPlates(0)
        H(k).MyPlates(0) = New Helical_Plate
        H(k).UseDifferentPlates = False
        H(k).MyPlates(0).Dh = 12
        H(k).MyPlates(0).Th = 0.5
        H(k).MyPlates(0).AhelixEffective = 0.74
        H(k).MyPlates(0).Qs = 128
        H(k).MyPlates(0).QsAll = 64.0
        H(k).MyPlates(0).S = 3 * H(k).MyPlates(0).Dh / 12.0
        H(k).UseTorqueRatingMethod = False
        H(k).UseSoilBonds = False

        k = 9
        H(k) = New Helical_Anchor
        H(k).Name = "MH425R-Galvanized"
        H(k).MAN = "Magnum piering"
        H(k).WEB = "www.magnumpiering.com"
        H(k).TEL = "1-800-822-7437"

        H(k).Dp = 4
        H(k).Tp = 0.25
        H(k).Qshaft = 210
        H(k).A = Math.PI / 4.0 * (H(k).Dp ^ 2 - (H(k).Dp - 2 * H(k).Tp) ^ 2)
        H(k).kT = 5.7
        H(k).TorqueRating = 28
        H(k).Fy = 65
        H(k).Fu = 80
        H(k).I = PipeI(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundDX)
        H(k).Sxx = PipeSxx(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundSX)
        H(k).Zxx = PipeZ(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundSX)
        H(k).r = Math.Round(Math.Sqrt(H(k).I / H(k).A), MODprojectInfo.GeneralInfo.RoundA)
        H(k).J = PipeJ(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundIX)
        H(k).Ty = Math.Round(H(k).TorqueRating * H(k).kT, 0)
        H(k).Tplastic = Math.Round(H(k).Ty * 80 / 65.0, 1)

        ReDim H(k).MyPlates(0)
        H(k).MyPlates(0) = New Helical_Plate
        H(k).UseDifferentPlates = False
        H(k).MyPlates(0).Dh = 12
        H(k).MyPlates(0).Th = 0.5
        H(k).MyPlates(0).AhelixEffective = 0.74
        H(k).MyPlates(0).Qs = 128
        H(k).MyPlates(0).QsAll = 64.0
        H(k).MyPlates(0).S = 3 * H(k).MyPlates(0).Dh / 12.0
        H(k).UseTorqueRatingMethod = False
        H(k).UseSoilBonds = False

        k = 10
        H(k) = New Helical_Anchor
        H(k).Name = "MH431-Galvanized"
        H(k).MAN = "Magnum piering"
        H(k).WEB = "www.magnumpiering.com"
        H(k).TEL = "1-800-822-7437"

        H(k).Dp = 4
        H(k).Tp = 0.31
        H(k).Qshaft = 262
        H(k).A = Math.PI / 4.0 * (H(k).Dp ^ 2 - (H(k).Dp - 2 * H(k).Tp) ^ 2)
        H(k).kT = 5.7
        H(k).TorqueRating = 29
        H(k).Fy = 65
        H(k).Fu = 80
        H(k).I = PipeI(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundDX)
        H(k).Sxx = PipeSxx(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundSX)
        H(k).Zxx = PipeZ(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundSX)
        H(k).r = Math.Round(Math.Sqrt(H(k).I / H(k).A), MODprojectInfo.GeneralInfo.RoundA)
        H(k).J = PipeJ(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundIX)
        H(k).Ty = Math.Round(H(k).TorqueRating * H(k).kT, 0)
        H(k).Tplastic = Math.Round(H(k).Ty * 80 / 65.0, 1)

        ReDim H(k).MyPlates(0)
        H(k).MyPlates(0) = New Helical_Plate
        H(k).UseDifferentPlates = False
        H(k).MyPlates(0).Dh = 12
        H(k).MyPlates(0).Th = 0.5
        H(k).MyPlates(0).AhelixEffective = 0.74
        H(k).MyPlates(0).Qs = 128
        H(k).MyPlates(0).QsAll = 64.0
        H(k).MyPlates(0).S = 3 * H(k).MyPlates(0).Dh / 12.0
        H(k).UseTorqueRatingMethod = False
        H(k).UseSoilBonds = False

        k = 11
        H(k) = New Helical_Anchor
        H(k).Name = "MH431R-Galvanized"
        H(k).MAN = "Magnum piering"
        H(k).WEB = "www.magnumpiering.com"
        H(k).TEL = "1-800-822-7437"

        H(k).Dp = 4
        H(k).Tp = 0.31
        H(k).Qshaft = 262
        H(k).A = Math.PI / 4.0 * (H(k).Dp ^ 2 - (H(k).Dp - 2 * H(k).Tp) ^ 2)
        H(k).kT = 5.7
        H(k).TorqueRating = 34
        H(k).Fy = 65
        H(k).Fu = 80
        H(k).I = PipeI(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundDX)
        H(k).Sxx = PipeSxx(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundSX)
        H(k).Zxx = PipeZ(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundSX)
        H(k).r = Math.Round(Math.Sqrt(H(k).I / H(k).A), MODprojectInfo.GeneralInfo.RoundA)
        H(k).J = PipeJ(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundIX)
        H(k).Ty = Math.Round(H(k).TorqueRating * H(k).kT, 0)
        H(k).Tplastic = Math.Round(H(k).Ty * 80 / 65.0, 1)

        ReDim H(k).MyPlates(0)
        H(k).MyPlates(0) = New Helical_Plate
        H(k).UseDifferentPlates = False
        H(k).MyPlates(0).Dh = 12
        H(k).MyPlates(0).Th = 0.5
        H(k).MyPlates(0).AhelixEffective = 0.74
        H(k).MyPlates(0).Qs = 128
        H(k).MyPlates(0).QsAll = 64.0
        H(k).MyPlates(0).S = 3 * H(k).MyPlates(0).Dh / 12.0

        H(k).UseTorqueRatingMethod = False
        H(k).UseSoilBonds = False

        k = 12
        H(k) = New Helical_Anchor
        H(k).Name = "MH625-Galvanized"
        H(k).MAN = "Magnum piering"
        H(k).WEB = "www.magnumpiering.com"
        H(k).TEL = "1-800-822-7437"

        H(k).Dp = 5.72
        H(k).Tp = 0.25
        H(k).Qshaft = 272
        H(k).A = Math.PI / 4.0 * (H(k).Dp ^ 2 - (H(k).Dp - 2 * H(k).Tp) ^ 2)
        H(k).kT = 4.6
        H(k).TorqueRating = 40
        H(k).Fy = 65
        H(k).Fu = 80
        H(k).I = PipeI(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundDX)
        H(k).Sxx = PipeSxx(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundSX)
        H(k).Zxx = PipeZ(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundSX)
        H(k).r = Math.Round(Math.Sqrt(H(k).I / H(k).A), MODprojectInfo.GeneralInfo.RoundA)
        H(k).J = PipeJ(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundIX)
        H(k).Ty = Math.Round(H(k).TorqueRating * H(k).kT, 0)
        H(k).Tplastic = Math.Round(H(k).Ty * 80 / 65.0, 1)

        ReDim H(k).MyPlates(0)
        H(k).MyPlates(0) = New Helical_Plate
        H(k).UseDifferentPlates = False
        H(k).MyPlates(0).Dh = 12
        H(k).MyPlates(0).Th = 0.5
        H(k).MyPlates(0).AhelixEffective = 0.74
        H(k).MyPlates(0).Qs = 128
        H(k).MyPlates(0).QsAll = 64.0
        H(k).MyPlates(0).S = 3 * H(k).MyPlates(0).Dh / 12.0

        H(k).UseTorqueRatingMethod = False
        H(k).UseSoilBonds = False

        k = 13
        H(k) = New Helical_Anchor
        H(k).Name = "MH625R-Galvanized"
        H(k).MAN = "Magnum piering"
        H(k).WEB = "www.magnumpiering.com"
        H(k).TEL = "1-800-822-7437"

        H(k).Dp = 5.72
        H(k).Tp = 0.25
        H(k).Qshaft = 272
        H(k).A = Math.PI / 4.0 * (H(k).Dp ^ 2 - (H(k).Dp - 2 * H(k).Tp) ^ 2)
        H(k).kT = 4.6
        H(k).TorqueRating = 45
        H(k).Fy = 65
        H(k).Fu = 80
        H(k).I = PipeI(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundDX)
        H(k).Sxx = PipeSxx(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundSX)
        H(k).Zxx = PipeZ(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundSX)
        H(k).r = Math.Round(Math.Sqrt(H(k).I / H(k).A), MODprojectInfo.GeneralInfo.RoundA)
        H(k).J = PipeJ(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundIX)
        H(k).Ty = Math.Round(H(k).TorqueRating * H(k).kT, 0)
        H(k).Tplastic = Math.Round(H(k).Ty * 80 / 65.0, 1)

        ReDim H(k).MyPlates(0)
        H(k).MyPlates(0) = New Helical_Plate
        H(k).UseDifferentPlates = False
        H(k).MyPlates(0).Dh = 12
        H(k).MyPlates(0).Th = 0.5
        H(k).MyPlates(0).AhelixEffective = 0.74
        H(k).MyPlates(0).Qs = 128
        H(k).MyPlates(0).QsAll = 64.0
        H(k).MyPlates(0).S = 3 * H(k).MyPlates(0).Dh / 12.0

        H(k).UseTorqueRatingMethod = False
        H(k).UseSoilBonds = False

        k = 14
        H(k) = New Helical_Anchor
        H(k).Name = "MH637-Galvanized"
        H(k).MAN = "Magnum piering"
        H(k).WEB = "www.magnumpiering.com"
        H(k).TEL = "1-800-822-7437"

        H(k).Dp = 5.72
        H(k).Tp = 0.37
        H(k).Qshaft = 392
        H(k).A = Math.PI / 4.0 * (H(k).Dp ^ 2 - (H(k).Dp - 2 * H(k).Tp) ^ 2)
        H(k).kT = 4.6
        H(k).TorqueRating = 58
        H(k).Fy = 65
        H(k).Fu = 80
        H(k).I = PipeI(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundDX)
        H(k).Sxx = PipeSxx(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundSX)
        H(k).Zxx = PipeZ(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundSX)
        H(k).r = Math.Round(Math.Sqrt(H(k).I / H(k).A), MODprojectInfo.GeneralInfo.RoundA)
        H(k).J = PipeJ(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundIX)
        H(k).Ty = Math.Round(H(k).TorqueRating * H(k).kT, 0)
        H(k).Tplastic = Math.Round(H(k).Ty * 80 / 65.0, 1)

        ReDim H(k).MyPlates(0)
        H(k).MyPlates(0) = New Helical_Plate
        H(k).UseDifferentPlates = False
        H(k).MyPlates(0).Dh = 12
        H(k).MyPlates(0).Th = 0.5
        H(k).MyPlates(0).AhelixEffective = 0.74
        H(k).MyPlates(0).Qs = 128
        H(k).MyPlates(0).QsAll = 64.0
        H(k).MyPlates(0).S = 3 * H(k).MyPlates(0).Dh / 12.0
        H(k).UseTorqueRatingMethod = False
        H(k).UseSoilBonds = False

        k = 15
        H(k) = New Helical_Anchor
        H(k).Name = "MH637R-Galvanized"
        H(k).MAN = "Magnum piering"
        H(k).WEB = "www.magnumpiering.com"
        H(k).TEL = "1-800-822-7437"

        H(k).Dp = 5.72
        H(k).Tp = 0.37
        H(k).Qshaft = 392
        H(k).A = Math.PI / 4.0 * (H(k).Dp ^ 2 - (H(k).Dp - 2 * H(k).Tp) ^ 2)
        H(k).kT = 4.6
        H(k).TorqueRating = 65
        H(k).Fy = 65
        H(k).Fu = 80
        H(k).I = PipeI(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundDX)
        H(k).Sxx = PipeSxx(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundSX)
        H(k).Zxx = PipeZ(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundSX)
        H(k).r = Math.Round(Math.Sqrt(H(k).I / H(k).A), MODprojectInfo.GeneralInfo.RoundA)
        H(k).J = PipeJ(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundIX)
        H(k).Ty = Math.Round(H(k).TorqueRating * H(k).kT, 0)
        H(k).Tplastic = Math.Round(H(k).Ty * 80 / 65.0, 1)

        ReDim H(k).MyPlates(0)
        H(k).MyPlates(0) = New Helical_Plate
        H(k).UseDifferentPlates = False
        H(k).MyPlates(0).Dh = 12
        H(k).MyPlates(0).Th = 0.5
        H(k).MyPlates(0).AhelixEffective = 0.74
        H(k).MyPlates(0).Qs = 128
        H(k).MyPlates(0).QsAll = 64.0
        H(k).MyPlates(0).S = 3 * H(k).MyPlates(0).Dh / 12.0
        H(k).UseTorqueRatingMethod = False
        H(k).UseSoilBonds = False

        k = 16
        H(k) = New Helical_Anchor
        H(k).Name = "MH646-Galvanized"
        H(k).MAN = "Magnum piering"
        H(k).WEB = "www.magnumpiering.com"
        H(k).TEL = "1-800-822-7437"

        H(k).Dp = 5.72
        H(k).Tp = 0.46
        H(k).Qshaft = 506
        H(k).A = Math.PI / 4.0 * (H(k).Dp ^ 2 - (H(k).Dp - 2 * H(k).Tp) ^ 2)
        H(k).kT = 4.6
        H(k).TorqueRating = 74
        H(k).Fy = 65
        H(k).Fu = 80
        H(k).I = PipeI(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundDX)
        H(k).Sxx = PipeSxx(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundSX)
        H(k).Zxx = PipeZ(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundSX)
        H(k).r = Math.Round(Math.Sqrt(H(k).I / H(k).A), MODprojectInfo.GeneralInfo.RoundA)
        H(k).J = PipeJ(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundIX)
        H(k).Ty = Math.Round(H(k).TorqueRating * H(k).kT, 0)
        H(k).Tplastic = Math.Round(H(k).Ty * 80 / 65.0, 1)

        ReDim H(k).MyPlates(0)
        H(k).MyPlates(0) = New Helical_Plate
        H(k).UseDifferentPlates = False
        H(k).MyPlates(0).Dh = 12
        H(k).MyPlates(0).Th = 0.5
        H(k).MyPlates(0).AhelixEffective = 0.74
        H(k).MyPlates(0).Qs = 128
        H(k).MyPlates(0).QsAll = 64.0
        H(k).MyPlates(0).S = 3 * H(k).MyPlates(0).Dh / 12.0
        H(k).UseTorqueRatingMethod = False
        H(k).UseSoilBonds = False

        k = 17
        H(k) = New Helical_Anchor
        H(k).Name = "MH646R-Galvanized"
        H(k).MAN = "Magnum piering"
        H(k).WEB = "www.magnumpiering.com"
        H(k).TEL = "1-800-822-7437"

        H(k).Dp = 5.72
        H(k).Tp = 0.46
        H(k).Qshaft = 506
        H(k).A = Math.PI / 4.0 * (H(k).Dp ^ 2 - (H(k).Dp - 2 * H(k).Tp) ^ 2)
        H(k).kT = 4.6
        H(k).TorqueRating = 83
        H(k).Fy = 65
        H(k).Fu = 80
        H(k).I = PipeI(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundDX)
        H(k).Sxx = PipeSxx(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundSX)
        H(k).Zxx = PipeZ(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundSX)
        H(k).r = Math.Round(Math.Sqrt(H(k).I / H(k).A), MODprojectInfo.GeneralInfo.RoundA)
        H(k).J = PipeJ(H(k).Dp, H(k).Tp, MODprojectInfo.GeneralInfo.RoundIX)
        H(k).Ty = Math.Round(H(k).TorqueRating * H(k).kT, 0)
        H(k).Tplastic = Math.Round(H(k).Ty * 80 / 65.0, 1)

        ReDim H(k).MyPlates(0)
        H(k).MyPlates(0) = New Helical_Plate
        H(k).UseDifferentPlates = False
        H(k).MyPlates(0).Dh = 12
        H(k).MyPlates(0).Th = 0.5
        H(k).MyPlates(0).AhelixEffective = 0.74
        H(k).MyPlates(0).Qs = 128
        H(k).MyPlates(0).QsAll = 64.0
        H(k).MyPlates(0).S = 3 * H(k).MyPlates(0).Dh / 12.0

        H(k).UseTorqueRatingMethod = False
        H(k).UseSoilBonds = False

        ' Shared defaults for each catalog anchor. QuT and Qshaft are recomputed as A × Fu and A ×
        ' Fy, replacing the Qshaft values set in the entries above.
        For i = 0 To ModMain.HelicalAnchors.GetUpperBound(0)
            H(i).QuT = H(i).A * H(i).Fu
            H(i).Qshaft = H(i).A * H(i).Fy
            H(i).UseTorqueRatingMethod = False
            H(i).UseSoilBonds = False
            H(i).ShaftIsGrouted = False
            ' The grout diameter defaults to the shaft diameter; IncludeShaftFriction 0 leaves
            ' shaft friction off, and DFRC 66 and DFRP 50 are percentages that Helical_GEOCAP
            ' divides by 100.
            H(i).ShaftGroutDiameter = H(i).Dp
            H(i).UseLimitingEffectiveStress = False

            H(i).IncludeShaftFriction = 0
            H(i).DFRC = 66
            H(i).DFRP = 50

            H(i).MyTB.UseC_mult = True
            H(i).MyTB.Cmult = 1
            H(i).MyTB.Clim1 = 1
            H(i).MyTB.Clim2 = 2
            H(i).MyTB.aC1 = 0.8
            H(i).MyTB.aC2 = 0.5
            H(i).MyTB.UseDFR_mult = True
            H(i).MyTB.IsPressured = False
            H(i).MyTB.Pressure = 20
            H(i).MyTB.FSgeo = 2
            H(i).MyTB.AllSTR = 0.5
            ' AllSTR is 0.5 unless the first tieback's AllSTR is at least 0.7, in which case that
            ' value is copied.
            If ModMain.Tiebacks(0).AllSTR >= 0.7 Then H(i).MyTB.AllSTR = ModMain.Tiebacks(0).AllSTR
            ' Each catalog anchor starts with one plate of pitch 3 and an InitialOffset of 0.5, in
            ' system 1 units.
            H(i).Nhelix = 1
            H(i).MyPlates(0).Pitch = 3

            H(i).InitialOffset = 0.5
            H(i).MyTB.UseWire = True
            H(i).E = 29000
            H(i).MyTB.StrandColor = Color.Black
            H(i).MyTB.FixColor = Color.LightGray
            H(i).ElasticModification = 5.0

        Next

        'convert to proper units
        If MyU <> 1 Then
            ' The catalog values are in system 1, so one converter from UnitConvert(0) to
            ' UnitConvert(MyU − 1) is built and applied with rounding; this must come after all
            ' the derived values above.
            Dim UC As UnitConversion
            UC = DetermineUnitConvertor(UnitConvert(0), UnitConvert(MyU - 1))
            For i = 0 To ModMain.HelicalAnchors.GetUpperBound(0)
                H(i).ModifyUnits(UC, True)
            Next

        End If


    End Sub
End Module
