''' <summary>
''' Steel strut helpers: closed-form hollow-pipe section properties, a linear strut
''' force-displacement law with compression and tension caps and an accumulated permanent offset,
''' and radius approximations built from Iyy, A and tw. Strut records are written to a delimited
''' text format and read back field by field in the same order, with optional trailing lines gated
''' by a version number, and they can be printed as a property table. The redesign functions find
''' supports that share one strut index and pick the most stressed one. They hand a SteelBeam copy
''' of that strut to an optimizer, write the accepted section back into the shared Strut array by
''' index, and recheck the other supports so their capacities and stress ratios follow the new
''' section. A plan-drawing routine and collectors of used strut indexes complete the module.
''' </summary>
Module MOD_Struts

    ''' <summary>
    ''' Second moment of area of a hollow circle, pi/64 * (OD^4 - ID^4), with ID = MyOD - 2 * MyT.
    ''' Example: MyOD = 10 and MyT = 0.5 give ID = 9, so pi/64 * (10000 - 6561) = pi/64 * 3439,
    ''' about 168.81 before rounding. A negative thickness is clamped to 0, which makes both terms
    ''' equal and returns 0.
    ''' </summary>
    Public Function PipeI(ByVal MyOD As Double, ByVal MyT As Double, ByVal roundD As Integer) As Double
        'INPUT SWITCH to REMOVE FALSE VALUES
        MyT = Math.Max(MyT, 0)
        Dim MyV As Double
        Dim Mys As String
        '
        'MODULAR OBJECT FOR CALCULATIONS REFERENCED FROM WORD V. SIMPLIFIED 7.6.2
        Dim MyO As Double = Math.PI / 64 * (MyOD ^ 4 - (MyOD - 2 * MyT) ^ 4)

        ' Rounding to roundD decimals is the only step after the full-precision formula;
        ' Math.Round throws for a digit count outside 0 to 15.
        MyV = Math.Round(MyO, roundD)
        Return MyV
    End Function
    ''' <summary>
    ''' Annulus area pi/4 * (OD^2 - ID^2). With MyOD = 10 and MyT = 0.5 this is pi/4 * (100 - 81),
    ''' about 14.92. A clamped negative thickness gives 0.
    ''' </summary>
    Public Function PipeA(ByVal MyOD As Double, ByVal MyT As Double, ByVal roundD As Integer) As Double
        'INPUT SWITCH to REMOVE FALSE VALUES
        MyT = Math.Max(MyT, 0)
        Dim MyV As Double
        Dim Mys As String

        Dim MyO As Double = Math.PI / 4 * (MyOD ^ 2 - (MyOD - 2 * MyT) ^ 2)

        MyV = Math.Round(MyO, roundD)
        Return MyV
    End Function
    ''' <summary>
    ''' Elastic section modulus: the same inertia as PipeI, divided by the outer radius MyOD / 2.
    ''' For the 10 by 0.5 pipe, 168.81 / 5 is about 33.76.
    ''' </summary>
    Public Function PipeSxx(ByVal MyOD As Double, ByVal MyT As Double, ByVal roundD As Integer) As Double
        'INPUT SWITCH to REMOVE FALSE VALUES
        MyT = Math.Max(MyT, 0)
        Dim MyV As Double
        Dim Mys As String
        '
        'MODULAR OBJECT FOR CALCULATIONS REFERENCED FROM WORD V. SIMPLIFIED 7.6.2
        Dim MyI As Double = Math.PI / 64 * (MyOD ^ 4 - (MyOD - 2 * MyT) ^ 4)
        Dim MyO As Double
        Try
            ' Double division does not throw in .NET, so the Catch does not cover MyOD = 0. With
            ' zero thickness the result is 0/0 = NaN, and with a positive thickness it is an
            ' infinity; Math.Round passes both through unchanged.
            MyO = MyI / (MyOD / 2)
        Catch ex As Exception : MyO = 0
        End Try

        MyV = Math.Round(MyO, roundD)
        Return MyV
    End Function
    ''' <summary>
    ''' Hollow-circle plastic modulus (OD^3 - ID^3) / 6. For the 10 by 0.5 pipe this is (1000 - 729)
    ''' / 6 = 45.1667.
    ''' </summary>
    Public Function PipeZ(ByVal MyOD As Double, ByVal MyT As Double, ByVal roundD As Integer) As Double
        'INPUT SWITCH to REMOVE FALSE VALUES
        MyT = Math.Max(MyT, 0)
        Dim MyV As Double
        Dim Mys As String
        '
        'MODULAR OBJECT FOR CALCULATIONS REFERENCED FROM WORD V. SIMPLIFIED 7.6.2
        Dim MyO As Double
        Try
            MyO = (MyOD ^ 3 - (MyOD - 2 * MyT) ^ 3) / 6
        Catch ex As Exception : MyO = 0
        End Try

        ' Rounded to one more decimal than requested, unlike PipeI, PipeA and PipeSxx. With roundD
        ' = 2 the 10 by 0.5 pipe returns 45.167.
        MyV = Math.Round(MyO, roundD + 1)
        Return MyV
    End Function
    ''' <summary>
    ''' Polar moment pi * (OD^4 - ID^4) / 32, exactly twice the unrounded PipeI value, about 337.62
    ''' for the 10 by 0.5 pipe.
    ''' </summary>
    Public Function PipeJ(ByVal MyOD As Double, ByVal MyT As Double, ByVal roundD As Integer) As Double
        'INPUT SWITCH to REMOVE FALSE VALUES
        MyT = Math.Max(MyT, 0)
        Dim MyV As Double
        Dim Mys As String
        '
        'MODULAR OBJECT FOR CALCULATIONS REFERENCED FROM WORD V. SIMPLIFIED 7.6.2
        Dim MyO As Double
        Try
            MyO = (Math.PI * (MyOD ^ 4 - (MyOD - 2 * MyT) ^ 4)) / 32
        Catch ex As Exception : MyO = 0
        End Try

        ' Also rounded to roundD + 1 decimals, so the result can carry one digit more than 2 *
        ' PipeI.
        MyV = Math.Round(MyO, roundD + 1)
        Return MyV
    End Function
    ''' <summary>
    ''' Axial force for a total displacement dx, from a linear spring of stiffness CE*E*A*CAE /
    ''' (L*CL) about a reference state: force Fo at displacement dx0 plus the accumulated permanent
    ''' offset dPlastic. The force is capped above by FmaxC and below by FmaxT, so FmaxT is expected
    ''' to lie below Fo. When a cap is hit, dPlastic (ByRef) moves so that the same dx lands exactly
    ''' on the cap on the next call. Callers must therefore keep passing the same dPlastic variable
    ''' across iterations.
    ''' </summary>
    Public Function Strut_R(ByVal MyN As Integer, ByRef MyST As Strut, ByVal dx As Double, ByVal dx0 As Double, _
                            ByVal Fo As Double, ByVal L As Double, ByVal FmaxC As Double, ByVal FmaxT As Double, _
                            ByRef dPlastic As Double, ByRef MyI As ProjectInformation) As Double
        Dim MyV As Double
        '
        'COMPUTE STRUT RESISTANCE CONSIDERING INITIAL ELONGATION
        Dim L_EL As Double
        Dim L_PLC As Double
        Dim L_PLT As Double
        Dim L_DEF As Double
        ' The three project factors appear only as products inside the stiffness, so values of 1
        ' for all three mean the inputs are already in consistent units.
        Dim CL As Double = MyI.ConvLD
        Dim CE As Double = MyI.ConvE
        Dim CAE As Double = MyI.ConvAE


        ' Worked example with all factors 1, E = 29000, A = 10, L = 100 (stiffness 2900), Fo = 10
        ' and FmaxC = 30. L_PLC = 100 * 20 / 290000, about 0.006897, is the elastic travel from Fo
        ' to the compression cap. With dx - dx0 - dPlastic = 0.01 the elastic force is 10 + 29 =
        ' 39, above the cap. If any step throws, the function returns the default 0.
        Try
            'TOTAL DISTANCE THAT STRUT HAS TO TRAVEL TO BREAK
            'WE ARE ASSUMING ALL OF IT ELASTIC FOR NOW
            L_PLC = CL * L * (FmaxC - Fo) / (CE * MyST.E * MyST.A * CAE)
            ' Same travel toward the tension cap; it is negative when FmaxT is below Fo.
            L_PLT = CL * L * (FmaxT - Fo) / (CE * MyST.E * MyST.A * CAE)

            'COMPUTE CURRENT LEVEL OF STRAIN.
            L_DEF = dx - dx0 - dPlastic

            'CALC FORCE
            MyV = Fo + CE * MyST.E * MyST.A * CAE * L_DEF / (L * CL)

            'CHECK FOR BREAK
            If MyV > FmaxC Then
                'ALSO NEED TO ADJUST DPLASTIC SO IT DOES NOT DECREASE WHEN IN COMPRESSION
                dPlastic = dPlastic + L_DEF - L_PLC
                ' Continuing the example, dPlastic grows by 0.01 - 0.006897 = 0.003103 and the
                ' force is held at 30. The next call with the same dx gets L_DEF = 0.006897 and
                ' computes exactly 30, so repeated calls do not keep accumulating offset.
                MyV = FmaxC
            Else
                ' The tension side mirrors compression: dPlastic shifts by the overshoot past
                ' L_PLT (a negative amount) and the force is pinned to FmaxT. Only one cap can
                ' apply per call, and a force strictly between the caps leaves dPlastic unchanged.
                If MyV < FmaxT Then
                    dPlastic = dPlastic + L_DEF - L_PLT
                    MyV = FmaxT
                End If
            End If
        Catch ex As Exception

        End Try


        'FORCE
        Return MyV
    End Function
    ''' <summary>
    ''' Inverse of Strut_R: for a force MyR it returns the displacement dPlastic + dx0 + (MyR - Fo)
    ''' / stiffness, using the same stiffness and unit factors. The result is not clamped; instead
    ''' it is compared with the displacements where the caps would be reached, and HasYieldedC or
    ''' HasYieldedT is raised. Both flags are only ever set here and never cleared, so callers must
    ''' reset them before a fresh check.
    ''' </summary>
    Public Function Strut_Dx(ByVal MyN As Integer, ByRef MyST As Strut, ByVal MyR As Double, ByVal dx0 As Double,
                             ByVal Fo As Double, ByVal L As Double, ByVal FmaxC As Double, ByVal FmaxT As Double,
                             ByRef dPlastic As Double, ByRef HasYieldedC As Boolean, ByRef HasYieldedT As Boolean,
                             ByRef MyI As ProjectInformation) As Double
        Dim MyV As Double
        'COMPUTE STRUT RESISTANCE CONSIDERING INITIAL ELONGATION
        Dim L_PLC As Double
        Dim L_PLT As Double
        Dim CL As Double = MyI.ConvLD
        Dim CE As Double = MyI.ConvE
        Dim CAE As Double = MyI.ConvAE
        'GET MATERIAL INFO

        Try
            'TOTAL DISTANCE THAT STRUT HAS TO TRAVEL TO BREAK
            'WE ARE ASSUMING ALL OF IT ELASTIC FOR NOW
            L_PLC = dPlastic + dx0 + CL * L * (FmaxC - Fo) / (CE * MyST.E * MyST.A * CAE)
            ' L_PLC, L_PLT and MyV share the base dPlastic + dx0. With a positive stiffness, the
            ' two comparisons therefore reduce to MyR against FmaxC and FmaxT.
            L_PLT = dPlastic + dx0 + CL * L * (FmaxT - Fo) / (CE * MyST.E * MyST.A * CAE)

            ' Example with stiffness 2900, Fo = 10, dx0 = 0 and dPlastic = 0: MyR = 20 gives 10 /
            ' 2900, about 0.00345. MyR = 40 with FmaxC = 30 gives 0.010345, which is above L_PLC =
            ' 0.006897, so HasYieldedC is set.
            MyV = dPlastic + dx0 + CL * L * (MyR - Fo) / (CE * MyST.E * MyST.A * CAE)

            'CHECK FOR BREAK
            If MyV > L_PLC Then
                HasYieldedC = True
            Else
                If MyV < L_PLT Then
                    HasYieldedT = True
                End If
            End If
        Catch ex As Exception

        End Try


        'DISPLACEMENT
        Return MyV
    End Function
    Public Function Radius_Gyration(ByVal I As Double, ByVal A As Double) As Double
        Dim rV As Double = 0
        Try
            rV = (I / A) ^ 0.5
        Catch ex As Exception

        End Try
        Return rV
    End Function
    ''' <summary>
    ''' Builds two radii of the form sqrt((Iyy/2 - h*tw^3/36) / (A/2 - h*tw/3)), first with h = D
    ''' and then with h = T. The returned value is the T-based radius plus 0.0455 * sqrt(Iyy/A) /
    ''' 3.5885. A negative ratio inside Math.Sqrt gives NaN, which carries through to the result.
    ''' </summary>
    Public Function rT_Beam(ByVal Iyy As Double, ByVal A As Double, ByVal tw As Double, _
                            ByVal T As Double, ByVal D As Double, ByVal k As Double) As Double
        'SOLVE TOP OF THE WEB FIRST
        '
        Dim num As Double = Iyy / 2 - D * (tw ^ 3) / 36
        ' Half the area less D*tw/3; this is the h = D denominator.
        Dim den As Double = A / 2 - D * tw / 3
        Dim rTOP As Double = Math.Sqrt(num / den)
        '
        'SOLVE BOTTOM OF WEB
        num = Iyy / 2 - T * (tw ^ 3) / 36
        ' num and den are reused for the h = T pair, and only this second pair feeds the returned
        ' value.
        den = A / 2 - T * tw / 3
        ' Example: Iyy = 100, A = 20, tw = 0.5, T = 10. Then num = 50 - 1.25/36, about 49.965, and
        ' den = 10 - 5/3, about 8.333, so rBOT is about sqrt(5.996) = 2.449. sqrt(Iyy/A) is about
        ' 2.236, so the result is about 2.449 + 0.0455 * 0.623 = 2.477.
        Dim rBOT As Double = Math.Sqrt(num / den)
        '
        Return rBOT + 0.0455 * (Math.Sqrt(Iyy / A) / 3.5885)
    End Function
    ''' <summary>
    ''' Repeats the rT_Beam steps and returns rT^2 * den / Bf. Here den is the h = T denominator
    ''' left by the second step, so swapping the two steps would change the result. Continuing the
    ''' rT_Beam example with Bf = 8: 2.477^2 * 8.333 / 8 is about 6.39. Bf = 0 gives an infinity,
    ''' since Double division does not throw.
    ''' </summary>
    Public Function Sxc_Beam(ByVal Iyy As Double, ByVal A As Double, ByVal tw As Double, _
                            ByVal T As Double, ByVal D As Double, ByVal k As Double, ByVal Bf As Double) As Double
        'SOLVE TOP OF THE WEB FIRST
        '
        Dim num As Double = Iyy / 2 - D * (tw ^ 3) / 36
        Dim den As Double = A / 2 - D * tw / 3
        Dim rTOP As Double = Math.Sqrt(num / den)
        '
        'SOLVE BOTTOM OF WEB
        num = Iyy / 2 - T * (tw ^ 3) / 36
        den = A / 2 - T * tw / 3
        Dim rBOT As Double = Math.Sqrt(num / den)
        '
        Dim rT As Double = rBOT + 0.0455 * (Math.Sqrt(Iyy / A) / 3.5885)

        ' Equals the Iyc_Beam result divided by Bf for the same inputs.
        Return rT ^ 2 * den / Bf
    End Function
    ''' <summary>
    ''' Same steps as Sxc_Beam without the division by Bf: rT^2 * den, about 51.13 in the rT_Beam
    ''' example.
    ''' </summary>
    Public Function Iyc_Beam(ByVal Iyy As Double, ByVal A As Double, ByVal tw As Double, _
                            ByVal T As Double, ByVal D As Double, ByVal k As Double, ByVal Bf As Double) As Double
        'SOLVE TOP OF THE WEB FIRST
        '
        Dim num As Double = Iyy / 2 - D * (tw ^ 3) / 36
        Dim den As Double = A / 2 - D * tw / 3
        Dim rTOP As Double = Math.Sqrt(num / den)
        '
        'SOLVE BOTTOM OF WEB
        num = Iyy / 2 - T * (tw ^ 3) / 36
        den = A / 2 - T * tw / 3
        Dim rBOT As Double = Math.Sqrt(num / den)
        '
        Dim rT As Double = rBOT + 0.0455 * (Math.Sqrt(Iyy / A) / 3.5885)

        Return rT ^ 2 * den
    End Function
    ''' <summary>
    ''' Returns r = A * g * c, where c depends on MyU. Example: A = 14.92, g = 100 and MyU = 1 give
    ''' 14.92 * 100 / 144, about 10.36. The function has no declared return type, so the Double
    ''' comes back as Object.
    ''' </summary>
    Public Function Calc_AreaLineLoad(ByRef g As Double, ByRef A As Double, ByRef MyU As Integer, ByRef MyI As ProjectInformation)
        Dim r, x, c As Double
        ' MyU = 1 uses c = 1/144, and MyU of 2 or more uses c = 1/ConvLD^2. For MyU of 0 or below
        ' no case matches, c stays 0 and the result is 0.
        Select Case MyU
            Case 1
                x = 12 ^ 2
                c = 1 / x
            Case Is >= 2
                x = MyI.ConvLD ^ 2
                c = 1 / x
        End Select
        '
        r = A * g * c

        Return r

    End Function


    'STRUT PROPERTIES
    Public Structure Strut
        ''' <summary>
        ''' Name and Section are the first two lines of the text record. The redesign functions
        ''' overwrite both with the designation chosen by the optimizer.
        ''' </summary>
        Public Name As String
        Public Section As String
        ''' <summary>
        ''' These flags choose the property set. PrintStrutData prints flange columns for IsBeam or
        ''' IsCustom and the wall thickness tP for IsPipe. The redesign functions send IsBeam to the
        ''' beam optimizer and IsPipe to the pipe optimizer.
        ''' </summary>
        Public IsPipe As Boolean
        Public IsBeam As Boolean
        Public IsCustom As Boolean
        Public IsComposite As Boolean
        ''' <summary>
        ''' The compactness integers, MyColor, the concrete-fill fields, Fall and Fmax are not
        ''' written by StrutToString. StringToStrut leaves them as they were in S, except MyColor,
        ''' which it sets to LightGray.
        ''' </summary>
        Public WebIsCompact As Integer
        Public WebIsCompactB As Integer
        Public FlangeIsCompact As Integer
        Public FlangeIsCompactB As Integer


        Public MyColor As Color

        'STRUT CENTER OF STIFFNESS starting from right and starting from top
        Public Rotation As Double
        ''' <summary>
        ''' Rotation is compared with exactly 0 and 90 by the redesign functions to decide how
        ''' custom unbraced lengths map to Lx and Ly, and it is passed to the check as AnB. IsFlat
        ''' makes the plan drawing use D and tf instead of bf and tw.
        ''' </summary>
        Public IsFlat As Boolean
        'CODE REFERENCES FROM AISC 13TH EDITION: https://www.aisc.org/Bookstore/AISC-Steel-Construction-Manual-14th-Edition-Digital/
        Public E As Double
        '
        'AISC 13TH Table 1-1: Structural Properties of Solid Bars and Pipe with 35 ksi yield
        'AISC 13TH Table 1-12: Standard Pipe Properties
        'AISC13TH Part 1, PDF #11
        '
        'AISC 13TH Table 1-16: Rolled Shape
        'AISC 13TH Table 1-16a: Properties
        'AISC 13TH Part 1 and 2 at web smaller PDF's
        'PDF LOCATED: ".\2081-v02-composite-beams.pdf" TABLE 3-19 "321"
        Public Ixx As Double
        Public Iyy As Double
        Public Sxx As Double
        Public Syy As Double
        Public A As Double
        ''' <summary>
        ''' For pipes, D is also the outer diameter: the plan drawing uses D - 2 * tP as the inner
        ''' one.
        ''' </summary>
        Public D As Double
        'FOR PIPES ONLY
        Public tP As Double
        '
        Public bf As Double
        Public tf As Double
        Public tw As Double
        Public T As Double
        Public k As Double
        ''' <summary>
        ''' E and A form the E*A part of the stiffness in Strut_R and Strut_Dx, so a zero in either
        ''' makes that stiffness zero.
        ''' </summary>
        Public Fy As Double
        Public Fall As Double
        Public Fmax As Double
        'AISC Available Beams Tables.pdf, #6 to 10
        'AISC13TH Part 1 and 2 at rules PDF's
        Public rX As Double
        Public rY As Double
        '
        Public rT As Double
        Public J As Double
        'AISC Available Beams Tables.pdf, #112 to 125
        'AISC13TH Part 1 and 2 at rules PDF's
        Public W As Double
        Public Cw As Double
        '
        Public Zxx As Double
        Public Zyy As Double
        '
        'CONCRETE FILL PROPERTIES (optional)
        Public FillWithConcrete As Boolean
        Public FcConc As Double
        Public Econc As Double

        ''' <summary>
        ''' Written only in records of version 8.08 or later. The redesign functions pass it to the
        ''' optimizers as the strut's material index.
        ''' </summary>
        Public SteelMatIndex As Integer
        '
        'CONCRETE FILL PROPERTIES (optional)
        Public ConcMatIndex As Integer

        ''' <summary>
        ''' Written only from version 8.115 on; reading an older record sets it to True.
        ''' </summary>
        Public ModelAsElastic As Boolean


    End Structure

    ''' <summary>
    ''' Appends one record to e: a Name line, a Section line, one line of 28 values joined by DIVS
    ''' and ending with Zyy, and, depending on MyVER, an index line and a ModelAsElastic line. The
    ''' order must match StringToStrut exactly, because that reader tracks its position from field
    ''' lengths. With MyVER left at Double.MaxValue, every optional line is written.
    ''' </summary>
    Public Sub StrutToString(ByRef e As String, ByRef S As Strut, ByRef DIVS As String, Optional ByVal MyVER As Double = Double.MaxValue)
        e += S.Name + vbNewLine

        e += S.Section + vbNewLine
        ' The & operator turns numbers into text under the current culture and Booleans into
        ' "True" or "False", so DIVS must not appear inside any formatted value.
        e += S.A & DIVS & S.bf & DIVS & S.Cw & DIVS & S.D & DIVS & S.E & DIVS & S.Fy & DIVS
        e += S.IsBeam & DIVS & S.IsComposite & DIVS & S.IsPipe & DIVS & S.IsCustom & DIVS
        e += S.IsFlat & DIVS & S.Ixx & DIVS & S.Iyy & DIVS & S.J & DIVS & S.k & DIVS & S.Rotation & DIVS
        e += S.rT & DIVS & S.rX & DIVS & S.rY & DIVS
        e += S.Sxx & DIVS & S.Syy & DIVS & S.T & DIVS & S.tf & DIVS & S.tP & DIVS & S.tw & DIVS & S.W & DIVS
        e += S.Zxx & DIVS & S.Zyy & vbNewLine

        ' These two lines are read from versions 8.08 and 8.115 on.
        If MyVER >= 8.08 Then e += S.ConcMatIndex & DIVS & S.SteelMatIndex & vbNewLine

        ' Example: MyVER = 8.1 adds the "ConcMatIndex DIVS SteelMatIndex" line but not the
        ' ModelAsElastic line.
        If MyVER >= 8.115 Then e += S.ModelAsElastic & vbNewLine


    End Sub
    ''' <summary>
    ''' Reads one record written by StrutToString, starting at character index nST, and returns the
    ''' index just past it; feeding that value back in reads the next record. After each field, the
    ''' position advances by the field's length plus 1 for DIVS or plus 2 for vbNewLine. DIVS must
    ''' therefore be one character and line breaks two characters. MyVER must match the writer's
    ''' version, since it decides which trailing lines are expected.
    ''' </summary>
    Public Function StringToStrut(ByRef e As String, nST As Integer,
                                  ByRef S As Strut, ByRef DIVS As String, ByRef MyVER As Double) As Integer
        'GIVE STRING e AND INDEX
        'WRITE PROPERTIES
        'RETURN NEW INDEX
        Dim f As String
        ' u is the last valid index of e and is passed as the end limit to every GetTextToChar
        ' call.
        Dim u As Object = e.Length - 1
        Dim n As Integer
        n = nST

        ' For Name and Section, the advance is measured on the string that was read.
        S.Name = GetTextToChar(e, n, u, vbNewLine, True)
        f = S.Name.ToString
        n = n + f.Length + 2

        S.Section = GetTextToChar(e, n, u, vbNewLine, True)
        f = S.Section.ToString
        n = n + f.Length + 2

        'MAIN PROPERTIES
        S.A = GetTextToChar(e, n, u, DIVS, True)
        ' For most numeric and Boolean fields, the advance is measured on the converted value's
        ' ToString rather than on the raw text. The position stays right only when the stored text
        ' is exactly how that value formats, as it is when StrutToString wrote it under the same
        ' culture. Example: "12.5" converts back to four characters, so n moves by 5.
        f = S.A.ToString
        n = n + f.Length + 1

        S.bf = GetTextToChar(e, n, u, DIVS, True)
        f = S.bf.ToString
        n = n + f.Length + 1

        S.Cw = GetTextToChar(e, n, u, DIVS, True)
        f = S.Cw.ToString
        n = n + f.Length + 1

        S.D = GetTextToChar(e, n, u, DIVS, True)
        f = S.D.ToString
        n = n + f.Length + 1

        S.E = GetTextToChar(e, n, u, DIVS, True)
        f = S.E.ToString
        n = n + f.Length + 1

        S.Fy = GetTextToChar(e, n, u, DIVS, True)
        f = S.Fy.ToString
        n = n + f.Length + 1
        '
        S.IsBeam = GetTextToChar(e, n, u, DIVS, True)
        ' A Boolean formats back as "True" or "False", matching the text StrutToString wrote.
        f = S.IsBeam.ToString
        n = n + f.Length + 1

        S.IsComposite = GetTextToChar(e, n, u, DIVS, True)
        f = S.IsComposite.ToString
        n = n + f.Length + 1

        S.IsPipe = GetTextToChar(e, n, u, DIVS, True)
        f = S.IsPipe.ToString
        n = n + f.Length + 1

        S.IsCustom = GetTextToChar(e, n, u, DIVS, True)
        f = S.IsCustom.ToString
        n = n + f.Length + 1
        '
        S.IsFlat = GetTextToChar(e, n, u, DIVS, True)
        f = S.IsFlat.ToString
        n = n + f.Length + 1

        S.Ixx = GetTextToChar(e, n, u, DIVS, True)
        f = S.Ixx.ToString
        n = n + f.Length + 1

        S.Iyy = GetTextToChar(e, n, u, DIVS, True)
        f = S.Iyy.ToString
        n = n + f.Length + 1

        S.J = GetTextToChar(e, n, u, DIVS, True)
        f = S.J.ToString
        n = n + f.Length + 1

        S.k = GetTextToChar(e, n, u, DIVS, True)
        f = S.k.ToString
        n = n + f.Length + 1

        S.Rotation = GetTextToChar(e, n, u, DIVS, True)
        f = S.Rotation.ToString
        n = n + f.Length + 1
        '
        S.rT = GetTextToChar(e, n, u, DIVS, True)
        f = S.rT.ToString
        n = n + f.Length + 1

        S.rX = GetTextToChar(e, n, u, DIVS, True)
        f = S.rX.ToString
        n = n + f.Length + 1

        S.rY = GetTextToChar(e, n, u, DIVS, True)
        f = S.rY.ToString
        n = n + f.Length + 1
        '
        S.Sxx = GetTextToChar(e, n, u, DIVS, True)
        f = S.Sxx.ToString
        n = n + f.Length + 1

        ' Syy is measured on the raw text f rather than on the converted value.
        f = GetTextToChar(e, n, u, DIVS, True)
        S.Syy = f
        f = S.Syy.ToString
        n = n + f.Length + 1

        S.T = GetTextToChar(e, n, u, DIVS, True)
        f = S.T.ToString
        n = n + f.Length + 1
        '
        S.tf = GetTextToChar(e, n, u, DIVS, True)
        f = S.tf.ToString
        n = n + f.Length + 1

        S.tP = GetTextToChar(e, n, u, DIVS, True)
        f = S.tP.ToString
        n = n + f.Length + 1

        S.tw = GetTextToChar(e, n, u, DIVS, True)
        f = S.tw.ToString
        n = n + f.Length + 1

        S.W = GetTextToChar(e, n, u, DIVS, True)
        f = S.W.ToString
        n = n + f.Length + 1
        '
        S.Zxx = GetTextToChar(e, n, u, DIVS, True)
        f = S.Zxx.ToString
        n = n + f.Length + 1

        ' Zyy closes the values line, so its step is its length plus 2 for the line break.
        S.Zyy = GetTextToChar(e, n, u, vbNewLine, True)
        f = S.Zyy.ToString
        n = n + f.Length + 2

        ' From version 8.08, "ConcMatIndex DIVS SteelMatIndex" sits on its own line, and both
        ' fields are measured on the raw text. Older records leave both indexes as they were in S.
        If MyVER >= 8.08 Then
            f = GetTextToChar(e, n, u, DIVS, True)
            S.ConcMatIndex = f
            n = n + f.Length + 1

            f = GetTextToChar(e, n, u, vbNewLine, True)
            S.SteelMatIndex = f
            n = n + f.Length + 2
        End If
        '
        If MyVER >= 8.115 Then
            ' From version 8.115 a ModelAsElastic line follows; older records default it to True.
            f = GetTextToChar(e, n, u, vbNewLine, True)
            S.ModelAsElastic = f
            n = n + f.Length + 2
        Else
            S.ModelAsElastic = True
        End If


        'FINALLY...ADD DATA
        S.MyColor = Color.LightGray

        ' n now points at the first character after this record's last line break.
        Return n

    End Function


    ''' <summary>
    ''' Prints MyTITL and a table of section properties with 18 columns, one row per strut in S, and
    ''' returns the Y coordinate just below the last row. In MyDATA, row 0 holds column names, row 1
    ''' holds unit labels chosen by MyI.UnitSystem, and row i holds strut i - 2. Drawing starts at
    ''' (MyHDX, MyHDY) on ev.Graphics.
    ''' </summary>
    Public Function PrintStrutData(ByRef S() As Strut, MyHDX As Integer, MyHDY As Integer, ByRef ev As System.Drawing.Printing.PrintPageEventArgs,
                                   MyTITL As String, ByRef MyI As ProjectInformation) As Integer
        Dim MyDATA(,) As String
        Dim MyX() As Integer
        Dim Mys As String
        Dim ZT As PointF
        ZT = New PointF

        Dim MyYi As Single
        '
        Dim kk As Integer = 14.0
        Dim hd As Font = New Font("Arial", kk, FontStyle.Bold)
        Dim BL As System.Drawing.Pen = New Pen(Color.Black)
        Dim BR As System.Drawing.Brush
        Dim MySB As SolidBrush = New SolidBrush(Color.Black)
        '
        'PRINT STRUT PROPERTIES
        '
        Dim nST As Integer = S.GetUpperBound(0)
        '
        ReDim Preserve MyDATA(18, nST + 2)
        ' MyDATA is sized (18, nST + 2) and MyX holds 19 widths. Index 0 is kept out of the
        ' columns, so columns run from 1 to 18.
        ReDim MyX(18)
        MyDATA(1, 0) = "Name"
        MyDATA(2, 0) = "Section"
        MyDATA(3, 0) = "W"
        MyDATA(4, 0) = "A"
        MyDATA(5, 0) = "D"
        MyDATA(6, 0) = "tw or tP"
        MyDATA(7, 0) = "bf"
        MyDATA(8, 0) = "tf"
        MyDATA(9, 0) = "k"
        MyDATA(10, 0) = "Ixx"
        MyDATA(11, 0) = "Sxx"
        MyDATA(12, 0) = "rX"
        MyDATA(13, 0) = "Iyy"
        MyDATA(14, 0) = "Syy"
        MyDATA(15, 0) = "rY"
        MyDATA(16, 0) = "rT"
        MyDATA(17, 0) = "Cw"
        MyDATA(18, 0) = "fy"
        '
        Select Case MyI.UnitSystem
            Case 1
                MyDATA(1, 1) = ""
                MyDATA(2, 1) = ""
                MyDATA(3, 1) = "(plf)"
                MyDATA(4, 1) = "(in^2)"
                MyDATA(5, 1) = "(in)"
                MyDATA(6, 1) = "(in)"
                MyDATA(7, 1) = "(in)"
                MyDATA(8, 1) = "(in)"
                MyDATA(9, 1) = "(in)"
                MyDATA(10, 1) = "(in^4)"
                MyDATA(11, 1) = "(in^3)"
                MyDATA(12, 1) = "(in)"
                MyDATA(13, 1) = "(in^4)"
                MyDATA(14, 1) = "(in^3)"
                MyDATA(15, 1) = "(in)"
                MyDATA(16, 1) = "(in)"
                MyDATA(17, 1) = "(in^6)"
                MyDATA(18, 1) = "(ksi)"
            Case 2
                MyDATA(1, 1) = ""
                MyDATA(2, 1) = ""
                MyDATA(3, 1) = "(kN/m)"
                MyDATA(4, 1) = "(cm2)"
                MyDATA(5, 1) = "(cm)"
                MyDATA(6, 1) = "(cm)"
                MyDATA(7, 1) = "(cm)"
                MyDATA(8, 1) = "(cm)"
                MyDATA(9, 1) = "(cm)"
                MyDATA(10, 1) = "(cm4)"
                MyDATA(11, 1) = "(cm3)"
                MyDATA(12, 1) = "(cm)"
                MyDATA(13, 1) = "(cm4)"
                MyDATA(14, 1) = "(cm3)"
                MyDATA(15, 1) = "(cm)"
                MyDATA(16, 1) = "(cm)"
                MyDATA(17, 1) = "(cm6)"
                MyDATA(18, 1) = "(MPa)"
        End Select
        '
        'SORT DATA
        For i As Integer = 2 To nST + 2
            ' Beams and custom sections fill all 18 columns. Values are rounded before being
            ' stored as text, for example Ixx to whole units and Sxx to one decimal.
            If S(i - 2).IsBeam Or S(i - 2).IsCustom Then
                MyDATA(1, i) = S(i - 2).Name
                MyDATA(2, i) = S(i - 2).Section
                MyDATA(3, i) = Math.Round(S(i - 2).W, 1)
                MyDATA(4, i) = Math.Round(S(i - 2).A, 2)
                MyDATA(5, i) = Math.Round(S(i - 2).D, 1)
                MyDATA(6, i) = Math.Round(S(i - 2).tw, 3)
                MyDATA(7, i) = Math.Round(S(i - 2).bf, 3)
                MyDATA(8, i) = Math.Round(S(i - 2).tf, 3)
                MyDATA(9, i) = Math.Round(S(i - 2).k, 3)
                MyDATA(10, i) = Math.Round(S(i - 2).Ixx, 0)
                MyDATA(11, i) = Math.Round(S(i - 2).Sxx, 1)
                MyDATA(12, i) = Math.Round(S(i - 2).rX, 2)
                MyDATA(13, i) = Math.Round(S(i - 2).Iyy, 0)
                MyDATA(14, i) = Math.Round(S(i - 2).Syy, 1)
                MyDATA(15, i) = Math.Round(S(i - 2).rY, 2)
                MyDATA(16, i) = Math.Round(S(i - 2).rT, 2)
                MyDATA(17, i) = Math.Round(S(i - 2).Cw, 1)
                MyDATA(18, i) = Math.Round(S(i - 2).Fy, 1)
            End If
            ' A pipe shows tP in the "tw or tP" column and single spaces for bf, tf, k and Cw.
            If S(i - 2).IsPipe Then
                MyDATA(1, i) = S(i - 2).Name
                MyDATA(2, i) = S(i - 2).Section
                MyDATA(3, i) = Math.Round(S(i - 2).W, 1)
                MyDATA(4, i) = Math.Round(S(i - 2).A, 2)
                MyDATA(5, i) = Math.Round(S(i - 2).D, 1)
                MyDATA(6, i) = Math.Round(S(i - 2).tP, 3)
                MyDATA(7, i) = " "
                MyDATA(8, i) = " "
                MyDATA(9, i) = " "
                MyDATA(10, i) = Math.Round(S(i - 2).Ixx, 0)
                MyDATA(11, i) = Math.Round(S(i - 2).Sxx, 1)
                MyDATA(12, i) = Math.Round(S(i - 2).rX, 2)
                MyDATA(13, i) = Math.Round(S(i - 2).Iyy, 0)
                MyDATA(14, i) = Math.Round(S(i - 2).Syy, 1)
                MyDATA(15, i) = Math.Round(S(i - 2).rY, 2)
                MyDATA(16, i) = Math.Round(S(i - 2).rT, 2)
                MyDATA(17, i) = " "
                MyDATA(18, i) = Math.Round(S(i - 2).Fy, 1)
            End If
        Next
        '
        '
        MyX(1) = 80
        ' Widths are 80 for Name, 60 for Section and 40 by default, with 30 for W, D, rX, rY, rT
        ' and fy and 40 for Syy and Cw. The table is 720 units wide in total.
        For i As Integer = 2 To 16
            MyX(i) = 40
        Next
        MyX(2) = 60
        MyX(3) = 30
        MyX(5) = 30
        MyX(12) = 30
        MyX(14) = 40
        MyX(15) = 30
        MyX(17) = 40
        MyX(16) = 30
        MyX(18) = 30
        '
        ' Create Font And Brush.
        hd = New Font("Times New Roman", 12, FontStyle.Underline)
        ' The title is drawn underlined at the start point, and the table begins 25 units lower.
        Mys = MyTITL
        ev.Graphics.DrawString(Mys, hd, MySB, MyHDX, MyHDY)
        MyHDY = MyHDY + 25

        Dim xa As Single = MyHDX
        Dim xb As Integer
        '
        'DRAW NAMES
        Dim X0, Y0, WID, HIG As Single
        '
        Dim dx As Integer
        'GET MID TO EACH COLUMN PROPERTY AND PRINT IT
        X0 = MyHDX
        xb = MyHDX
        ' MyX(0) = 0 lets the loop add the previous column's width before drawing. Column 1
        ' therefore starts at MyHDX, and column i starts after the widths of columns 1 to i - 1.
        MyX(0) = 0
        '
        'DRAW FROM WIDTH
        For i As Integer = 1 To 18
            '
            WID = MyX(i)
            ' Header cells are 40 tall, with the name at +10 and the unit at +25; every data cell
            ' below is 20 tall.
            HIG = 40
            '
            xb += MyX(i - 1)
            X0 = xb
            Y0 = MyHDY
            ev.Graphics.DrawRectangle(BL, X0, Y0, WID, HIG)
            'FIRST ROW IS THE SIDE UNIT NAME
            '
            'ADD NAME AND FONT
            hd = New Font("Times New Roman", 8, FontStyle.Italic)
            ' Text is centred by estimating 2.5 units per header character and 3 per data
            ' character. For "Section" in the 60-wide column, the name starts at X0 + 30 - 17.5.
            dx = X0 + WID / 2 - MyDATA(i, 0).Length * 2.5
            ev.Graphics.DrawString(MyDATA(i, 0), hd, MySB, dx, MyHDY + 10)

            hd = New Font("Times New Roman", 8, FontStyle.Regular)
            dx = X0 + WID / 2 - MyDATA(i, 1).Length * 2.5
            ev.Graphics.DrawString(MyDATA(i, 1), hd, MySB, dx, MyHDY + 25)
            '
            'NOW DO IT FOR THE REST OF THE DATA
            MyYi = Y0 + HIG
            For j As Integer = 2 To nST + 2
                ev.Graphics.DrawRectangle(BL, X0, MyYi, WID, 20)
                dx = X0 + WID / 2 - MyDATA(i, j).Length * 3
                ev.Graphics.DrawString(MyDATA(i, j), hd, MySB, dx, MyYi + 5)
                MyYi = MyYi + 20
            Next
        Next
        ' MyYi is recomputed for every column, so the returned value is the original MyHDY + 25 +
        ' 40 + 20 * (nST + 1). With three struts (nST = 2), that is the original MyHDY + 125.
        PrintStrutData = MyYi

    End Function

    'REDESIGN S AND SB (CONVERT SB VALUES TO S)
    Public Sub Pass_Strut_To_Beam(ByRef STR As Strut, ByRef SB As SteelBeam)
        ' Copies the geometry and material fields of a Strut into a SteelBeam so the beam checks
        ' and optimizers can work on it; DES and Section both take the strut's Section. Name,
        ' Rotation, IsComposite, colour, material indexes, ModelAsElastic and the fill and
        ' compactness fields are not carried over.
        SB.Section = STR.Section
        SB.DES = STR.Section
        SB.A = STR.A
        SB.bf = STR.bf
        SB.Cw = STR.Cw
        SB.D = STR.D
        SB.E = STR.E
        SB.Fy = STR.Fy
        SB.IsBeam = STR.IsBeam
        SB.IsCustom = STR.IsCustom
        SB.IsPipe = STR.IsPipe
        SB.IsFlat = STR.IsFlat
        SB.Ixx = STR.Ixx
        SB.Iyy = STR.Iyy
        SB.J = STR.J
        SB.k = STR.k
        SB.rT = STR.rT
        SB.rX = STR.rX
        SB.rY = STR.rY
        SB.Section = STR.Section
        SB.Sxx = STR.Sxx
        SB.Syy = STR.Syy
        SB.T = STR.T
        SB.tf = STR.tf
        SB.tP = STR.tP
        SB.tw = STR.tw
        SB.W = STR.W
        SB.Zxx = STR.Zxx
        SB.Zyy = STR.Zyy

    End Sub
    ''' <summary>
    ''' Copies a SteelBeam's properties back onto a Strut, leaving the strut's Name, Rotation,
    ''' MyColor, material indexes and ModelAsElastic untouched. Section is first set from DES and
    ''' then overwritten from the beam's Section, so it ends as the beam's Section. Callers that
    ''' want the optimizer's designation set Name and Section from DES afterwards, as the redesign
    ''' functions do.
    ''' </summary>
    Public Sub Pass_Beam_To_Strut(ByRef STR As SteelBeam, ByRef SB As Strut)
        SB.Section = STR.DES
        SB.A = STR.A
        SB.bf = STR.bf
        SB.Cw = STR.Cw
        SB.D = STR.D
        SB.E = STR.E
        SB.Fy = STR.Fy
        SB.IsBeam = STR.IsBeam
        SB.IsCustom = STR.IsCustom
        SB.IsPipe = STR.IsPipe
        SB.IsFlat = STR.IsFlat
        SB.Ixx = STR.Ixx
        SB.Iyy = STR.Iyy
        SB.J = STR.J
        SB.k = STR.k
        SB.rT = STR.rT
        SB.rX = STR.rX
        SB.rY = STR.rY
        SB.Section = STR.Section
        SB.Sxx = STR.Sxx
        SB.Syy = STR.Syy
        SB.T = STR.T
        SB.tf = STR.tf
        SB.tP = STR.tP
        SB.tw = STR.tw
        SB.W = STR.W
        SB.Zxx = STR.Zxx
        SB.Zyy = STR.Zyy

    End Sub

    ''' <summary>
    ''' Redesigns the strut used by support nSP and refreshes the results of every other support
    ''' sharing that strut. Supports of Type 1 or 2 whose Index equals that of nSP are collected,
    ''' and the one with the largest positive StressCheck over active stages is passed to
    ''' Redesign_StrutSupport. If a section is accepted, the others are rechecked. For unit systems
    ''' above 1, the work runs on converted copies of the support and strut arrays, which are
    ''' converted back and copied over the originals at the end.
    ''' </summary>
    Public Function Redesign_StrutSupports_OLD(ByVal nSP As Integer, ByRef MySP() As Support, ByRef MySTRS() As Strut, ByRef MyResult As String,
                                             ByRef MyC As Steel_Code, ByVal keepSameDepth As Boolean, ByVal KeepWithinLimits As Boolean,
                                             ByRef Dplus As Double, ByRef Dminus As Double, ByRef Dmin As Double, ByRef Dmax As Double,
                                             ByRef DR As Double, ByRef Tmin As Double, ByRef Tmax As Double, ByRef DT As Double, MyI As ProjectInformation, ByRef DS As DesignSection, ByRef DSindex As Integer) As Boolean
        '
        'THIS SUB DOES NOTHING IN DEEPEX, AND IT SIMPLY TRACKS THE CHANGES (OR NOT)
        '
        'INITS
        '
        Dim nST As Integer
        Dim nStagesST As Integer
        '
        '
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim x As Integer
        Dim xo As Integer
        Dim MyXo() As Integer
        Dim yo As Integer
        Dim nD As Integer = -1
        Dim nActive As Integer
        Dim MyMAX As Double = 0 ''INIT
        Dim MyD As Double
        Dim MyI1 As Integer
        Dim MyI2 As Integer

        Dim MyUSD As Boolean
        '
        Dim MyError As String
        Dim MyS1 As Boolean

        Dim MyBC As Beam_Check
        Dim MyBL As BeamLoad
        Dim MyErr As String
        Dim MyBEAM As SteelBeam

        Dim MyWld As SteelWorld
        Dim MyTitle As String
        Dim MyWorkSpace As String

        'LIMITS USED FOR THE TEMPORARY STRUTS
        Dim Dplus2, Dminus2, Dmin2, Dmax2, DR2, Tmin2, Tmax2, DT2 As Double
        ' Limits given in cm are divided by 2.54; for example, Dmax = 30 becomes about 11.81.
        If MyI.UnitSystem = 2 Then
            'CONVERT CM TO IN
            Dplus2 = Dplus / 2.54
            Dminus2 = Dminus / 2.54
            Dmin2 = Dmin / 2.54
            Dmax2 = Dmax / 2.54
            Tmin2 = Tmin / 2.54
            Tmax2 = Tmax / 2.54
            DR2 = DR / 2.54
            DT2 = DT / 2.54

        End If

        'IF NOT KEEPING SAME DEPTH, WE MUST CHECK STRUT BEAMS

        '
        '-----------------------------------------------------------------
        '2) CREATE SB (SB = SUPPORT with BEAM ELEMENT) STRUT
        '-----------------------------------------------------------------
        Dim MYI0 As Integer = MySP(nSP).Index
        ' nD ends as the number of matching supports minus one: -1 if none, 0 if only one.
        nD = -1
        For i = 0 To MySP.GetUpperBound(0)
            If MySP(i).Type = 1 Or MySP(i).Type = 2 Then
                If MySP(i).Index = MYI0 Then
                    nD = nD + 1
                    ReDim Preserve MyXo(nD)
                    MyXo(nD) = i
                End If
            End If
        Next
        '
        '
        ''POINT TO NODE WITH HIGHEST STRESS RATIO
        'USED TO SELECT PASSING RESULTS
        'ONLY FOR ONE STAGE DEEPEX ONLY!!!!
        '
        'FIND CORRESPONDING N
        For j = 0 To MySP(0).IsActive.GetUpperBound(0)
            ' Only a StressCheck above the running maximum, which starts at 0, moves MyI1, so MyI1
            ' stays 0 if no active stage has a positive ratio. Example: supports 3 and 7 share the
            ' strut with ratios 0.8 and 1.2, so MyI1 = 7 and MyI2 is the stage where 1.2 occurs.
            For i = 0 To nD
                x = MyXo(i)
                If MySP(x).IsActive(j) Then
                    Dim xmin As Double
                    xmin = MySP(x).StressCheck(j)
                    If xmin > MyMAX Then
                        MyMAX = xmin
                        MyI2 = j
                        MyI1 = x
                    End If
                End If
            Next
        Next
        '
        If MyI.UnitSystem = 1 Then
            '
            'REDESIGN STRUT
            '
            If nD = 0 Then
                ' With a single matching support, the requested support nSP itself is redesigned,
                ' whatever its ratio.
                MyS1 = Redesign_StrutSupport(MySP(nSP), MySTRS, MyResult, MyC, keepSameDepth, KeepWithinLimits, Dplus, Dminus, Dmin, Dmax, DR, Tmin, Tmax, DT, MyI.UnitSystem, DesignSections, nSP, DSindex)
            End If
            '
            'INVESTIGATE EACH UNSAFE STRUT
            '
            If nD > 0 Then
                ' With several matching supports, the most stressed one drives the redesign,
                ' because all of them share one strut section.
                MyS1 = Redesign_StrutSupport(MySP(MyI1), MySTRS, MyResult, MyC, keepSameDepth, KeepWithinLimits, Dplus, Dminus, Dmin, Dmax, DR, Tmin, Tmax, DT, MyI.UnitSystem, DesignSections, MyI1, DSindex)
                '
                'PASS ON OTHER STRUT CAPACITIES
                '
                If MyS1 Then
                    ' The other supports are rechecked stage by stage. The ultimate code is
                    ' applied first and its result stored as Pult and PultSTR. The allowable code
                    ' runs only when it differs, and Pall, PallSTR and StressCheck take the last
                    ' check's result, so with equal codes the ultimate capacity also serves as the
                    ' allowable one.
                    For j = 0 To MySP(0).IsActive.GetUpperBound(0)
                        k = j
                        For i = 0 To nD
                            x = MyXo(i)
                            If MySP(x).IsActive(k) And x <> MyI1 Then
                                Select Case MySP(x).Type
                                    Case 1
                                        MyBC.IncludeWeight = True
                                        Try
                                            Check_Steel_Strut(k, MyBC, MyBL, MySP(x), MySTRS, SteelCodes(DS.MySupportSteelCodeULT), True, True, MyErr, MyI.UnitSystem, x, MyI, False)
                                            MySP(x).ResultsExist(k) = True
                                            MySP(x).Pult(k) = MyBC.Pa
                                            MySP(x).PultSTR(k) = MyBC.Pa

                                            If DS.MySupportSteelCodeULT <> DS.MySupportSteelCodeALL Then
                                                Check_Steel_Strut(k, MyBC, MyBL, MySP(x), MySTRS, SteelCodes(DS.MySupportSteelCodeALL), True, True, MyErr, MyI.UnitSystem, x, MyI, True)
                                                MySP(x).ResultsExist(k) = True
                                            Else

                                            End If

                                            MySP(x).Pall(k) = MyBC.Pa
                                            MySP(x).PallSTR(k) = MyBC.Pa
                                            MySP(x).StressCheck(k) = Math.Round(MyBC.StressCheck, 3)
                                        Catch ex As Exception

                                        End Try
                                    Case 2
                                        'MIGHT BE DIAGONAL STRUT SUPPORT
                                        'SET PROPERTY TO INCLUDE WEIGHT FOR ULS COMBO AND MODEL UPDATE
                                        MyBC.IncludeWeight = True
                                        ' Type 2 supports pass their own Angle as AnA; Type 1
                                        ' leaves AnA at whatever MyBC already holds.
                                        MyBC.AnA = MySP(x).Angle

                                        Try
                                            Check_Steel_Strut(k, MyBC, MyBL, MySP(x), Struts, SteelCodes(DS.MySupportSteelCodeULT), True, True, MyErr, MyI.UnitSystem, x, MyI, False)
                                            MySP(x).ResultsExist(k) = True
                                            MySP(x).Pult(k) = MyBC.Pa
                                            MySP(x).PultSTR(k) = MyBC.Pa


                                            If DS.MySupportSteelCodeULT <> DS.MySupportSteelCodeALL Then
                                                Check_Steel_Strut(k, MyBC, MyBL, MySP(x), Struts, SteelCodes(DS.MySupportSteelCodeALL), True, True, MyErr, MyI.UnitSystem, x, MyI, True)
                                                MySP(x).ResultsExist(k) = True
                                            Else

                                            End If

                                            MySP(x).Pall(k) = MyBC.Pa
                                            MySP(x).PallSTR(k) = MyBC.Pa
                                            MySP(x).StressCheck(k) = Math.Round(MyBC.StressCheck, 3)
                                        Catch ex As Exception

                                        End Try
                                End Select
                            End If
                        Next
                    Next
                End If
            End If
        End If
        ' For unit systems 2 and above, MyUC converts from the current system to the first
        ' UnitConvert entry, and the redesign and checks then run with unit system 1.
        If MyI.UnitSystem >= 2 Then
            'MAKE A COPY OF MyI BUT IN KIP,IN UNITS
            'FOR STRUT DESIGN ONLY
            '
            '
            Dim MyUC As UnitConversion = DetermineUnitConvertor(UnitConvert(MyI.UnitSystem - 1), UnitConvert(0))
            Dim STRSTemp() As Strut
            Dim SPTemp() As Support
            '
            '
            Dim nSpT As Integer = MySP.GetUpperBound(0)
            Dim nSTT As Integer = MySTRS.GetUpperBound(0)
            '
            ReDim SPTemp(nSpT)
            ReDim STRSTemp(nSTT)
            Dim nAct As Integer = CInt(MySP(0).IsActive(0))
            REDIM_Support_Parameters(nAct, SPTemp)
            '
            For i = 0 To nSpT
                SPTemp(i) = MySP(i)
            Next
            For i = 0 To nSTT
                ' STRSTemp holds copies of the Strut structures, so converting them leaves MySTRS
                ' unchanged until the copy-back below.
                STRSTemp(i) = MySTRS(i)
            Next
            '
            'MODIFY UNITS
            '
            For i = 0 To nSTT
                ' Every strut and support is converted, not just the ones being redesigned,
                ' because all of them are copied back at the end.
                ModifyUnits_SteelStrut(STRSTemp(i), MyUC, False)
            Next
            For i = 0 To nSpT
                ModifyUnits_Supports(SPTemp(i), MyUC, False, DS)
            Next
            '
            '
            'CHECK STRUTS
            'GET VARIABLE DIRECTLY AS FEET TO AVOI CONVERSION ISSUES
            '
            If nD = 0 Then
                ' Same index rules as the branch above, but with the converted limits Dplus2 to
                ' DT2 and unit system 1.
                MyS1 = Redesign_StrutSupport(SPTemp(nSP), STRSTemp, MyResult, MyC, keepSameDepth, KeepWithinLimits, Dplus2, Dminus2, Dmin2, Dmax2, DR2, Tmin2, Tmax2, DT2, 1, DesignSections, nSP, DSindex)
            End If
            If nD > 0 Then
                MyS1 = Redesign_StrutSupport(SPTemp(MyI1), STRSTemp, MyResult, MyC, keepSameDepth, KeepWithinLimits, Dplus2, Dminus2, Dmin2, Dmax2, DR2, Tmin2, Tmax2, DT2, 1, DesignSections, MyI1, DSindex)
                '
                'PASS ON OTHER STRUT CAPACITIES
                '
                If MyS1 Then
                    ' Same recheck as above, run on the converted copies; here Type 1 sets AnA to
                    ' 0 explicitly.
                    For j = 0 To SPTemp(0).IsActive.GetUpperBound(0)
                        k = j
                        For i = 0 To nD
                            x = MyXo(i)
                            If SPTemp(x).IsActive(k) And x <> MyI1 Then
                                Select Case SPTemp(x).Type
                                    Case 1
                                        MyBC.IncludeWeight = True
                                        MyBC.AnA = 0
                                        Try
                                            Check_Steel_Strut(k, MyBC, MyBL, SPTemp(x), STRSTemp, SteelCodes(DS.MySupportSteelCodeULT), True, True, MyErr, 1, x, MyI, False)
                                            SPTemp(x).ResultsExist(k) = True
                                            SPTemp(x).Pult(k) = MyBC.Pa
                                            SPTemp(x).PultSTR(k) = MyBC.Pa

                                            If DS.MySupportSteelCodeULT <> DS.MySupportSteelCodeALL Then
                                                Check_Steel_Strut(k, MyBC, MyBL, SPTemp(x), STRSTemp, SteelCodes(DS.MySupportSteelCodeALL), True, True, MyErr, 1, x, MyI, True)
                                                SPTemp(x).ResultsExist(k) = True
                                            End If

                                            SPTemp(x).Pall(k) = MyBC.Pa
                                            SPTemp(x).PallSTR(k) = MyBC.Pa
                                            SPTemp(x).StressCheck(k) = Math.Round(MyBC.StressCheck, 3)
                                        Catch ex As Exception

                                        End Try
                                    Case 2
                                        'MIGHT BE DIAGONAL STRUT SUPPORT
                                        MyBC.IncludeWeight = True
                                        MyBC.AnA = SPTemp(x).Angle

                                        Try
                                            Check_Steel_Strut(k, MyBC, MyBL, SPTemp(x), MySTRS, SteelCodes(DS.MySupportSteelCodeULT), True, True, MyErr, 1, x, DS.ProjectInfo, False)
                                            SPTemp(x).ResultsExist(k) = True
                                            SPTemp(x).Pult(k) = MyBC.Pa
                                            SPTemp(x).PultSTR(k) = MyBC.Pa

                                            If DS.MySupportSteelCodeULT <> DS.MySupportSteelCodeALL Then
                                                Check_Steel_Strut(k, MyBC, MyBL, SPTemp(x), MySTRS, SteelCodes(DS.MySupportSteelCodeALL), True, True, MyErr, 1, x, DS.ProjectInfo, True)
                                                SPTemp(x).ResultsExist(k) = True
                                            End If

                                            SPTemp(x).Pall(k) = MyBC.Pa
                                            SPTemp(x).PallSTR(k) = MyBC.Pa
                                            SPTemp(x).StressCheck(k) = Math.Round(MyBC.StressCheck, 3)
                                        Catch ex As Exception

                                        End Try
                                End Select
                            End If
                        Next
                    Next
                End If

            End If
            '
            'CONVERT BACK TO FT UNITS
            '
            'CONVERT AREAS AND LENGTHS TO FEET AND BACK
            'TO KEEP DEEPEX WORKING IN KIP AND FT FOR WHEN IT IS TRUE USA UNITS
            '
            Try
                '
                nSTT = STRSTemp.GetUpperBound(0)
                nSpT = SPTemp.GetUpperBound(0)
                For i = 0 To nSTT
                    ' The back conversion passes UnitConvert(1) with True, where the forward step
                    ' passed MyUC with False.
                    ModifyUnits_SteelStrut(STRSTemp(i), UnitConvert(1), True)
                Next
                For i = 0 To nSpT
                    ModifyUnits_Supports(SPTemp(i), UnitConvert(1), True, DS)
                Next
            Catch ex As Exception
                MsgBox(ex.ToString, , "DEEP: ERROR CONVERTING UNITS TEMP STRUTS")
            End Try
            Try
                For i = 0 To nSTT
                    ' The converted copies, including any redesigned section, replace the caller's
                    ' elements one by one. A failure shows a message box and stops the copying at
                    ' that element.
                    MySTRS(i) = STRSTemp(i)
                Next
                For i = 0 To nSpT
                    MySP(i) = SPTemp(i)
                Next
            Catch ex As Exception
                MsgBox(ex.ToString, , "DEEP: ERROR PASSING PARAMETERS TO PERMANENT STRUTS")
            End Try

        End If

        Redesign_StrutSupports_OLD = MyS1

    End Function
    ''' <summary>
    ''' Redesigns one support's strut from the largest positive Fx over its active stages, then
    ''' rechecks that support at every active stage. The check uses effective length factors of 1,
    ''' Cb and Cm of 1, and Lfree for every unbraced length unless custom unbraced lengths are set.
    ''' The result is True only when an optimizer accepted a section, which is written back into
    ''' MySTRS(MyS.Index). With no declared return type, the Boolean comes back as Object.
    ''' </summary>
    Public Function Redesign_StrutSupport_OLD(ByRef MyS As Support, ByRef MySTRS() As Strut,
                                          ByRef MyResult As String, ByRef MyC As Steel_Code, ByVal keepSameDepth As Boolean,
                                          ByVal KeepWithinLimits As Boolean, ByRef Dplus As Double,
                                          ByRef Dminus As Double, ByRef Dmin As Double, ByRef Dmax As Double,
                                          ByRef DR As Double, ByRef Tmin As Double, ByRef Tmax As Double,
                                          ByRef DT As Double, ByRef MyU As Integer, ByRef DS As DesignSection, ByRef iSP As Integer)
        'THIS SUB DOES NOTHING IN DEEPEX, AND IT SIMPLY TRACKS THE CHANGES (OR NOT)
        '
        Dim i, j, x, y As Integer
        Dim MySB As Boolean = False

        Dim MyBC As Beam_Check
        Dim MyBL As BeamLoad
        Dim MyErr As String
        Dim MyBEAM As SteelBeam
        Dim MyUC As UnitConversion

        '
        'REDESIGN STRUT BEAM (SB), AND THEN PASS PROPERTY TO STRUT ELEMENT (S)
        'IF INDEX CHANGES
        '
        x = MyS.Index
        Dim MyMAX As Double = 0
        Dim MyFX As Double = 0
        ' The strut's steel material index, passed to both optimizers.
        y = MySTRS(x).SteelMatIndex
        '
        Try
            '
            j = MyS.IsActive.GetUpperBound(0)
            ' MyMAX starts at 0 and only grows, so only positive Fx counts; if every active force
            ' is zero or negative, no optimizer runs. Example: active Fx of -5, 40 and 25 give 40,
            ' which becomes P.
            For i = 0 To j
                If MyS.IsActive(i) Then MyMAX = Math.Max(MyMAX, MyS.Fx(i))
            Next

            MyBL.P = MyMAX
            MyBC.AnA = 0
            MyBC.AnB = 0
            MyBC.Cb = 1
            MyBC.CmX = 1
            MyBC.CmY = 1
            MyBC.Kx = 1
            MyBC.Ky = 1
            MyBC.Lb = MyS.Lfree
            MyBC.Lx = MyS.Lfree
            MyBC.Ly = MyS.Lfree
            MyBC.UseAngleA = True
            MyBC.AnB = MySTRS(MyS.Index).Rotation
            MyBC.IncludeWeight = True

            If MyS.UseCustomUnbraced Then

                ' With custom unbraced lengths, Rotation exactly 90 swaps the mapping to Lx = LuH
                ' and Ly = LuV, while 0 and every other angle use Lx = LuV and Ly = LuH. Lb is
                ' always the smaller of the two. Example: LuV = 10 and LuH = 6 with Rotation 90
                ' give Lx = 6, Ly = 10 and Lb = 6.
                If MySTRS(x).Rotation = 0 Then
                    MyBC.Lx = MyS.LuV
                    MyBC.Ly = MyS.LuH
                    MyBC.Lb = Math.Min(MyS.LuV, MyS.LuH)
                ElseIf MySTRS(x).Rotation = 90 Then
                    MyBC.Lx = MyS.LuH
                    MyBC.Ly = MyS.LuV
                    MyBC.Lb = Math.Min(MyS.LuV, MyS.LuH)
                Else
                    MyBC.Lx = MyS.LuV
                    MyBC.Ly = MyS.LuH
                    MyBC.Lb = Math.Min(MyS.LuV, MyS.LuH)
                End If
            End If
            '
            'PASS PROPERTIES TO CHECK IF AS BEAM
            'CREATE TEMP STEEL BEAM MEMBER FOR CHECKING CERTAIN WS STRUT SIZES
            'STRUT     |     BEAM (uses min I radius)
            'A                     A
            'D                     DES
            'Iyy                  Ixx
            'Ixx             <>    Iyy
            'J                     J
            'Cw + or -             Cw
            '
            Pass_Strut_To_Beam(MySTRS(x), MyBEAM)
            If MyU >= 2 Then MyUC = DetermineUnitConvertor(UnitConvert(MyU - 1), UnitConvert(0))
            Dim MyMAXFS As Double = 1

            'LOOK FOR STRUTS WITH REDESIGNED SECTIONS
            If MyBEAM.IsBeam And Math.Abs(MyMAX) > 0 Then
                ' The beam optimizer gets the depth limits Dplus and Dminus; the pipe optimizer
                ' below gets diameter and thickness ranges instead.
                MySB = Optimize_Steel_Beam(MyBEAM, MyBL, MyBC, MyResult, MyC, keepSameDepth, KeepWithinLimits, Dplus, Dminus, MyU, DS.ProjectInfo, DS.SizeStandard, y, False)
                If MySB Then
                    ' Name and Section are set from DES after the copy-back, replacing the Section
                    ' that Pass_Beam_To_Strut leaves.
                    Pass_Beam_To_Strut(MyBEAM, MySTRS(x))
                    MySTRS(x).Name = MyBEAM.DES
                    MySTRS(x).Section = MyBEAM.DES
                End If
            End If
            '
            '
            If MyBEAM.IsPipe And Math.Abs(MyMAX) > 0 Then
                MySB = Optimize_Steel_Pipe(MyBEAM, MyBL, MyBC, MyResult, MyC, keepSameDepth,
                                                 KeepWithinLimits, Dmax, Dmin, DR, Tmin, Tmax, DT, MyU, DS.ProjectInfo,
                                                 y)
                If MySB Then
                    Pass_Beam_To_Strut(MyBEAM, MySTRS(x))
                    MySTRS(x).Name = MyBEAM.DES
                    MySTRS(x).Section = MyBEAM.DES
                End If
                '
            End If

            ' The recheck runs whether or not a new section was accepted, so Pult, Pall and
            ' StressCheck are refreshed from the current strut either way.
            For i = 0 To j
                Try


                    If MyS.IsActive(i) Then
                        Check_Steel_Strut(i, MyBC, MyBL, MyS, MySTRS, SteelCodes(DS.MySupportSteelCodeULT), True, True, MyErr, MyU, iSP, DS.ProjectInfo, False)
                        MyS.ResultsExist(i) = True
                        MyS.Pult(i) = MyBC.Pa
                        MyS.PultSTR(i) = MyBC.Pa

                        If DS.MySupportSteelCodeULT <> DS.MySupportSteelCodeALL Then
                            Check_Steel_Strut(i, MyBC, MyBL, MyS, MySTRS, SteelCodes(DS.MySupportSteelCodeALL), True, True, MyErr, MyU, iSP, DS.ProjectInfo, True)
                            MyS.ResultsExist(i) = True
                        Else


                        End If

                        ' If the allowable code equals the ultimate one, Pall takes the ultimate
                        ' result.
                        MyS.Pall(i) = MyBC.Pa
                        MyS.PallSTR(i) = MyBC.Pa

                        MyS.StressCheck(i) = Math.Round(MyBC.StressCheck, 3)

                    End If
                Catch ex As Exception

                End Try

            Next
        Catch ex As Exception

        End Try
        Redesign_StrutSupport_OLD = MySB

    End Function

    'REDESIGN NEW METHOD WITH DESIGN SECTION
    '
    Public Function Redesign_StrutSupports(ByVal nSP As Integer, ByRef MySP() As Support, ByRef MySTRS() As Strut, ByRef MyResult As String,
                                           ByRef MyC As Steel_Code, ByVal keepSameDepth As Boolean, ByVal KeepWithinLimits As Boolean,
                                           ByRef Dplus As Double, ByRef Dminus As Double, ByRef Dmin As Double, ByRef Dmax As Double,
                                           ByRef DR As Double, ByRef Tmin As Double, ByRef Tmax As Double, ByRef DT As Double, MyI As ProjectInformation,
                                           ByRef DS() As DesignSection, ByRef DSindex As Integer) As Boolean
        '
        'SUB DOES NOTHING IN DEEPEX TO MODIFY CODES, PLASTIC DEFINITIONS, ETC. THEY ARE ALL CHECKED
        'BUT ONLY USED AS REFERENCE FOR DESIGNER TO CHANGE AND/OR APPLY.
        '
        'INITS
        '
        Dim nST As Integer
        Dim nStagesST As Integer
        '
        '
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim x As Integer
        Dim xo As Integer
        Dim MyXo() As Integer
        Dim yo As Integer
        Dim nD As Integer = -1
        Dim nActive As Integer
        Dim MyMAX As Double = 0 ''INIT
        Dim MyD As Double
        Dim MyI1 As Integer
        Dim MyI2 As Integer

        Dim MyUSD As Boolean
        '
        Dim MyError As String
        Dim MyS1 As Boolean

        Dim MyBC As Beam_Check
        Dim MyBL As BeamLoad
        Dim MyErr As String
        Dim MyBEAM As SteelBeam

        Dim MyWld As SteelWorld
        Dim MyTitle As String
        Dim MyWorkSpace As String

        'FIX
        Dim Dplus0 As Double = Dplus
        Dim Dminus0 As Double = Dminus
        Dim Dmin0 As Double = Dmin
        Dim Dmax0 As Double = Dmax
        Dim Tmin0 As Double = Tmin
        Dim Tmax0 As Double = Tmax

        Dim Tav As Double

        '
        '-----------------------------------------------------------------
        '2) CREATE SB (SB = SUPPORT with BEAM ELEMENT) STRUT
        '-----------------------------------------------------------------
        Dim MYI0 As Integer = MySP(nSP).Index
        ' Same selection and recheck flow as Redesign_StrutSupports_OLD, but only in the current
        ' unit system. Codes are read from DS(DSindex), and the whole DS array is passed on to
        ' Redesign_StrutSupport. MyXo collects each Type 1 or 2 support that shares the strut
        ' Index of support nSP.
        nD = -1
        For i = 0 To MySP.GetUpperBound(0)
            If MySP(i).Type = 1 Or MySP(i).Type = 2 Then
                If MySP(i).Index = MYI0 Then
                    nD = nD + 1
                    ReDim Preserve MyXo(nD)
                    MyXo(nD) = i
                End If
            End If
        Next
        '
        'FIND CORRESPONDING N
        For j = 0 To MySP(0).IsActive.GetUpperBound(0)
            ' MyI1 becomes the support with the highest positive StressCheck over all active
            ' stages, or 0 if there is none.
            For i = 0 To nD
                x = MyXo(i)
                If MySP(x).IsActive(j) Then
                    Dim xmin As Double
                    xmin = MySP(x).StressCheck(j)
                    If xmin > MyMAX Then
                        MyMAX = xmin
                        MyI2 = j
                        MyI1 = x
                    End If
                End If
            Next

        Next
        '
        'REDESIGN STRUT
        '
        If nD = 0 Then
            MyS1 = Redesign_StrutSupport(MySP(nSP), MySTRS, MyResult, MyC, keepSameDepth, KeepWithinLimits, Dplus, Dminus, Dmin, Dmax, DR, Tmin, Tmax, DT, MyI.UnitSystem, DS, nSP, DSindex)
        End If
        '
        'INVESTIGATE EACH UNSAFE STRUT
        '
        If nD > 0 Then
            ' The most stressed support drives the redesign, and the returned flag decides whether
            ' the other supports are rechecked.
            MyS1 = Redesign_StrutSupport(MySP(MyI1), MySTRS, MyResult, MyC, keepSameDepth, KeepWithinLimits, Dplus, Dminus, Dmin, Dmax, DR, Tmin, Tmax, DT, MyI.UnitSystem, DS, MyI1, DSindex)
            '
            'PASS ON OTHER STRUT CAPACITIES
            '
            If MyS1 Then
                For j = 0 To MySP(0).IsActive.GetUpperBound(0)
                    k = j
                    For i = 0 To nD
                        x = MyXo(i)
                        If MySP(x).IsActive(k) And x <> MyI1 Then
                            Select Case MySP(x).Type
                                Case 1
                                    MyBC.IncludeWeight = True
                                    Try
                                        ' The Type 1 and Type 2 checks differ only in AnA, which
                                        ' Type 2 sets from the support's Angle.
                                        Check_Steel_Strut(k, MyBC, MyBL, MySP(x), MySTRS, SteelCodes(DS(DSindex).MySupportSteelCodeULT), True, True, MyErr, MyI.UnitSystem, x, MyI, False)
                                        MySP(x).ResultsExist(k) = True
                                        MySP(x).Pult(k) = MyBC.Pa
                                        MySP(x).PultSTR(k) = MyBC.Pa

                                        ' The allowable check runs only when DS(DSindex) uses a
                                        ' different code; otherwise Pall repeats the ultimate
                                        ' result.
                                        If DS(DSindex).MySupportSteelCodeULT <> DS(DSindex).MySupportSteelCodeALL Then
                                            Check_Steel_Strut(k, MyBC, MyBL, MySP(x), MySTRS, SteelCodes(DS(DSindex).MySupportSteelCodeALL), True, True, MyErr, MyI.UnitSystem, x, MyI, True)
                                            MySP(x).ResultsExist(k) = True
                                        Else

                                        End If

                                        MySP(x).Pall(k) = MyBC.Pa
                                        MySP(x).PallSTR(k) = MyBC.Pa
                                        MySP(x).StressCheck(k) = Math.Round(MyBC.StressCheck, 3)
                                    Catch ex As Exception

                                    End Try
                                Case 2
                                    'MIGHT BE DIAGONAL STRUT SUPPORT
                                    'SET PROPERTY TO INCLUDE WEIGHT FOR ULS COMBO AND MODEL UPDATE
                                    MyBC.IncludeWeight = True
                                    MyBC.AnA = MySP(x).Angle

                                    Try
                                        Check_Steel_Strut(k, MyBC, MyBL, MySP(x), Struts, SteelCodes(DS(DSindex).MySupportSteelCodeULT), True, True, MyErr, MyI.UnitSystem, x, MyI, False)
                                        MySP(x).ResultsExist(k) = True
                                        MySP(x).Pult(k) = MyBC.Pa
                                        MySP(x).PultSTR(k) = MyBC.Pa


                                        If DS(DSindex).MySupportSteelCodeULT <> DS(DSindex).MySupportSteelCodeALL Then
                                            Check_Steel_Strut(k, MyBC, MyBL, MySP(x), Struts, SteelCodes(DS(DSindex).MySupportSteelCodeALL), True, True, MyErr, MyI.UnitSystem, x, MyI, True)
                                            MySP(x).ResultsExist(k) = True
                                        Else

                                        End If

                                        MySP(x).Pall(k) = MyBC.Pa
                                        MySP(x).PallSTR(k) = MyBC.Pa
                                        MySP(x).StressCheck(k) = Math.Round(MyBC.StressCheck, 3)
                                    Catch ex As Exception

                                    End Try
                            End Select
                        End If
                    Next
                Next
            End If
        End If

        Redesign_StrutSupports = MyS1

    End Function
    'REDESIGN NEW METHOD WITH DESIGN SECTION
    '
    Public Function Redesign_StrutSupport(ByRef MyS As Support, ByRef MySTRS() As Strut,
                                          ByRef MyResult As String, ByRef MyC As Steel_Code, ByVal keepSameDepth As Boolean,
                                          ByVal KeepWithinLimits As Boolean, ByRef Dplus As Double,
                                          ByRef Dminus As Double, ByRef Dmin As Double, ByRef Dmax As Double,
                                          ByRef DR As Double, ByRef Tmin As Double, ByRef Tmax As Double,
                                          ByRef DT As Double, ByRef MyU As Integer, ByRef DS() As DesignSection, ByRef iSP As Integer, ByRef DS_Index As Integer)

        'THIS SUB DOES NOTHING IN DEEPEX, AND IT SIMPLY TRACKS THE CHANGES (OR NOT)
        '
        Dim i, j, x, y, k As Integer
        ' MySB is the result. It stays False unless an optimizer accepts a section, which includes
        ' the case where no stressed occurrence is found.
        Dim MySB As Boolean = False

        Dim MyBC As Beam_Check
        Dim MyBL As BeamLoad
        Dim MyErr As String
        Dim MyBEAM As SteelBeam

        '
        'REDESIGN STRUT BEAM (SB), AND THEN PASS PROPERTY TO STRUT ELEMENT (S)
        'IF INDEX CHANGES
        '
        x = MyS.Index
        ' Across every matching support in every calculated design section, MyMAX tracks the
        ' largest positive Fx and MyMAXv the largest StressCheck.
        Dim MyMAX As Double = 0
        Dim MyMAXv As Double = 0
        '
        'TRY SEARCING DESIGN SECITONS FIRST TO FIND THE ONE WITH THE INDEX OF THE SUPPORT, AND THEN FIND THE HIGHEST STRESS RATIO
        'FOR THE DRAW PLAN/3D WIREMODEL REDESIGN
        Dim yx As Integer
        Dim ix0 As Integer
        Dim iy0 As Integer
        Dim iz0 As Integer

        ' ix0, iy0 and iz0 record the support, stage and section of the largest ratio. -1 means no
        ' governing occurrence, and they stay -1 unless some ratio exceeds 0.
        ix0 = -1
        iy0 = -1
        iz0 = -1
        y = MySTRS(x).SteelMatIndex

        'LOAD STRESS AMPLIFIER
        Dim FS_ULT As Double = 1
        Try
            '
            For i = 0 To DS.GetUpperBound(0)
                ' A support matches when both its Index and its Type equal MyS's. Stages run up to
                ' each section's own stage count, while activity is read from MyS. An error inside
                ' one section is swallowed, and the search goes on with the next section.
                If DS(i).IsCalculated Then
                    Try
                        'GET YX
                        yx = DS(i).Stages.GetUpperBound(0)
                        'LOOP THROUGH SUPPORTS
                        For k = 0 To DS(i).Supports.GetUpperBound(0)
                            'IF SUPPORT MATCHES THEN...
                            If DS(i).Supports(k).Index = MyS.Index And DS(i).Supports(k).Type = MyS.Type Then
                                'FIND HIGHEST STRESS RATIO
                                For j = 0 To yx
                                    If MyS.IsActive(j) Then
                                        'enveloper of minimum max (compression)
                                        MyMAX = Math.Max(MyMAX, DS(i).Supports(k).Fx(j))
                                        ' Example: section 0 has ratio 0.8 at stage 2 and section
                                        ' 1 has 1.1 at stage 3, so iz0 = 1, iy0 = 3, and FS_ULT
                                        ' comes from that same stage.
                                        If DS(i).Supports(k).StressCheck(j) > MyMAXv Then
                                            'FIND HIGHEST STRESS RATIO
                                            ix0 = k
                                            iz0 = i
                                            iy0 = j

                                            MyMAXv = DS(i).Supports(k).StressCheck(j)
                                            FS_ULT = DS(i).Supports(k).FS_ULT(j)
                                        End If
                                    End If
                                Next
                            End If
                        Next

                    Catch ex As Exception

                    End Try

                End If
            Next

        Catch ex As Exception

        End Try
        ' Without a governing occurrence, the function returns False and changes nothing.
        If ix0 < 0 Then Return MySB
        ' P is the axial force at the governing occurrence, not the largest force MyMAX, which
        ' only decides whether an optimizer runs.
        Try
            'SET LOADS
            MyBL.P = DS(iz0).Supports(ix0).Fx(iy0)
            'SET GEOMETRY
            MyBC.AnA = 0
            MyBC.AnB = 0
            MyBC.Cb = 1
            MyBC.CmX = 1
            MyBC.CmY = 1
            MyBC.Kx = 1
            MyBC.Ky = 1
            MyBC.Lb = MyS.Lfree
            MyBC.Lx = MyS.Lfree
            MyBC.Ly = MyS.Lfree
            MyBC.Ltotal = MyS.Lfree
            MyBC.UseAngleA = True
            MyBC.AnB = MySTRS(MyS.Index).Rotation
            MyBC.IncludeWeight = True
            '
            If MyS.UseCustomUnbraced Then

                ' Same custom unbraced mapping as before: Rotation exactly 90 swaps LuV and LuH,
                ' and Lb is always the smaller of the two.
                If MySTRS(x).Rotation = 0 Then
                    MyBC.Lx = MyS.LuV
                    MyBC.Ly = MyS.LuH
                    MyBC.Lb = Math.Min(MyS.LuV, MyS.LuH)
                ElseIf MySTRS(x).Rotation = 90 Then
                    MyBC.Lx = MyS.LuH
                    MyBC.Ly = MyS.LuV
                    MyBC.Lb = Math.Min(MyS.LuV, MyS.LuH)
                Else
                    MyBC.Lx = MyS.LuV
                    MyBC.Ly = MyS.LuH
                    MyBC.Lb = Math.Min(MyS.LuV, MyS.LuH)
                End If
            End If
            '
            'PASS PROPERTIES TO CHECK IF AS BEAM
            'CREATE TEMP STEEL BEAM MEMBER FOR CHECKING CERTAIN WS STRUT SIZES
            'STRUT     |     BEAM (uses min I radius)
            'A                     A
            'D                     DES
            'Iyy                  Ixx
            'Ixx             <>    Iyy
            'J                     J
            'Cw + or -             Cw
            '
            Pass_Strut_To_Beam(MySTRS(x), MyBEAM)

            'LOOK FOR STRUTS WITH REDESIGNED SECTIONS
            If MyBEAM.IsBeam And Math.Abs(MyMAX) > 0 Then
                If Not MyC.UsesSteelWorld Then
                    ' For beams, P is multiplied by FS_ULT on both paths, so P = 100 with FS_ULT =
                    ' 1.5 gives 150.
                    MyBL.P *= FS_ULT
                    MySB = Optimize_Steel_Beam(MyBEAM, MyBL, MyBC, MyResult, MyC, keepSameDepth, KeepWithinLimits, Dplus, Dminus, MyU, DS(DS_Index).ProjectInfo, DS(DS_Index).SizeStandard, y, False)
                    If MySB Then
                        Pass_Beam_To_Strut(MyBEAM, MySTRS(x))
                        MySTRS(x).Name = MyBEAM.DES
                        MySTRS(x).Section = MyBEAM.DES
                    End If
                Else
                    ' When the code uses SteelWorld, a new SteelWorld object optimizes instead. It
                    ' gets the title "OPT_SP" plus the strut index, the SteelWorldTempFiles
                    ' workspace, and FS_ULT as an extra argument.
                    Dim MyWld As SteelWorld = New SteelWorld
                    Dim MyTitle = "OPT_SP" & x
                    Dim MyWorkSpace = SteelWorldTempFiles
                    If WriteTemporaryFilesInMyDocuments Then MyWorkSpace = SteelWorldTempFiles
                    MyBL.P *= FS_ULT
                    MySB = MyWld.Optimize_Steel_Beam(MyBEAM, MyBL, MyBC, MyResult, MyC, keepSameDepth, KeepWithinLimits, Dplus, Dminus, MyU, DS(DS_Index).ProjectInfo, DS(DS_Index).SizeStandard, y, FS_ULT, MyWorkSpace, MyTitle)
                    If MySB Then
                        Pass_Beam_To_Strut(MyBEAM, MySTRS(x))
                        MySTRS(x).Name = MyBEAM.DES
                        MySTRS(x).Section = MyBEAM.DES
                    End If

                End If
            End If
            '
            '
            If MyBEAM.IsPipe And Math.Abs(MyMAX) > 0 Then

                ' For pipes, P is not multiplied by FS_ULT on either path; only the SteelWorld
                ' call receives FS_ULT as an argument.
                If Not MyC.UsesSteelWorld Then

                    MySB = Optimize_Steel_Pipe(MyBEAM, MyBL, MyBC, MyResult, MyC, keepSameDepth,
                                                 KeepWithinLimits, Dmax, Dmin, DR, Tmin, Tmax, DT, MyU, DS(DS_Index).ProjectInfo,
                                                 y)
                Else
                    Dim MyWld As SteelWorld = New SteelWorld
                    Dim MyTitle = "OPT_SP" & x
                    Dim MyWorkSpace = SteelWorldTempFiles
                    If WriteTemporaryFilesInMyDocuments Then MyWorkSpace = SteelWorldTempFiles
                    MySB = MyWld.Optimize_Steel_Pipe(MyBEAM, MyBL, MyBC, MyResult, MyC, keepSameDepth,
                                                 KeepWithinLimits, Dmax, Dmin, DR, Tmin, Tmax, DT, MyU, DS(DS_Index).ProjectInfo,
                                                 y, FS_ULT, MyWorkSpace, MyTitle)

                End If

                If MySB Then
                    Pass_Beam_To_Strut(MyBEAM, MySTRS(x))
                    MySTRS(x).Name = MyBEAM.DES
                    MySTRS(x).Section = MyBEAM.DES
                End If
                '
            End If

            'USED TO BE INSIDE AS ABOVE.
            'MOVED OUT HERE IN CASE NO UPGRADE IS REQUIRED FOR DEEPEX TO STILL UPGRADE ITS FACTOR OF SAFETIES AND STRESS RATIOS
            If MySB Then
                ' After a redesign, every matching support in every calculated section is
                ' rechecked at each stage active in MyS. Pult and PultSTR are stored on MyS, while
                ' Pall, PallSTR and StressCheck go to the section's own support, so each section
                ' keeps its own ratios.
                For i = 0 To DS.GetUpperBound(0)
                    yx = DS(i).Stages.GetUpperBound(0)
                    If DS(i).IsCalculated Then
                        Try
                            For k = 0 To DS(i).Supports.GetUpperBound(0)
                                If DS(i).Supports(k).Type = MyS.Type And DS(i).Supports(k).Index = MyS.Index Then
                                    For j = 0 To yx
                                        Try
                                            If MyS.IsActive(j) Then
                                                Check_Steel_Strut(j, MyBC, MyBL, DS(i).Supports(k), MySTRS, SteelCodes(DS(i).MySupportSteelCodeULT), True, True, MyErr, MyU, k, DS(i).ProjectInfo, False)
                                                MyS.ResultsExist(j) = True
                                                MyS.Pult(j) = MyBC.Pa
                                                MyS.PultSTR(j) = MyBC.Pa


                                                If DS(DS_Index).MySupportSteelCodeULT <> DS(DS_Index).MySupportSteelCodeALL Then
                                                    Check_Steel_Strut(j, MyBC, MyBL, MyS, MySTRS, SteelCodes(DS(i).MySupportSteelCodeALL), True, True, MyErr, MyU, k, DS(i).ProjectInfo, True)
                                                    MyS.ResultsExist(j) = True
                                                Else

                                                End If

                                                ' When the allowable check is skipped, Pall takes
                                                ' the ultimate check's Pa.
                                                DS(i).Supports(k).Pall(j) = MyBC.Pa
                                                DS(i).Supports(k).PallSTR(j) = MyBC.Pa

                                                DS(i).Supports(k).StressCheck(j) = Math.Round(MyBC.StressCheck, 3)

                                            End If
                                        Catch ex As Exception

                                        End Try

                                    Next
                                End If
                            Next
                        Catch ex As Exception
                        End Try
                    End If
                Next
            End If


        Catch ex As Exception

        End Try
        Redesign_StrutSupport = MySB

    End Function
    ''' <summary>
    ''' Draws one strut support in plan. When THETArad equals pi exactly, the strut is drawn here as
    ''' a horizontal band from MySP.X to MySP.X + Lfree at height Ycoord. For any other direction it
    ''' is drawn only when active, by converting it to a SteelBeam and handing its end nodes to
    ''' DrawPlan_Beam. Screen positions follow Xo + (value - Xmin) * DirX * ScaleX, and the same
    ''' form for y.
    ''' </summary>
    Public Sub DrawPlan_Strut(ByRef g As Graphics, ByRef MySP As ModMain.Support, ByRef MyStrut As Strut,
                        ByRef MyStage As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef Ycoord As Double,
                         ByRef MyG As GraphSetting, ByRef MyI As ProjectInformation, ByRef DS As DesignSection,
                         ByRef Xcoord As Double, ByRef THETArad As Double)
        'WE NEED SUPPORT COORDINATES, A AND Rotation
        '
        'GET SCALE AND OFFSET
        Dim i, j, x1, y1, x2, y2, xm2, ym2, kk As Integer
        Dim iST As Integer
        Dim MyP As Pen = New Pen(Color.DimGray)
        Dim MyP2 As Pen = New Pen(Color.DimGray)
        Dim MySX As Double = MyG.ScaleX
        Dim MySY As Double = MyG.ScaleY
        Dim DirX As Integer
        Dim DirY As Integer
        '
        Dim Ymin As Double
        Dim Xmin As Double
        Dim MyTitle As String
        Dim MyW, MyFC, Myxm, MyYm As Single
        Dim MySB As SolidBrush = New SolidBrush(Color.LightGray)
        '
        'GET OFFSET IF ANY
        'AXIS_SCALE = -1 MEANS - DIRECTION, +1 MEANS POSITIVE DIRECTION
        'AXIS_OFFSET = DISTANCE IN PIXELS OF HOW MUCH OFFSET IS FROM ORIGIN
        If MyG.ReverseX = False Then
            ' A reversed axis measures from the maximum and flips direction. Example: Xmax = 100,
            ' X = 90 and ScaleX = 5 put the point at Xo + 50.
            DirX = 1
            Xmin = MyG.Xmin
        Else
            DirX = -1
            Xmin = MyG.Xmax
        End If
        If MyG.ReverseY = False Then
            DirY = 1
            Ymin = MyG.Ymin
        Else
            DirY = -1
            Ymin = MyG.Ymax
        End If
        '
        Dim dx, dY As Double
        Dim xx, yy As Integer
        '
        Dim flatU As Double
        Dim MyPath As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath

        Dim OD As Double
        Dim ID As Double
        Dim ds1 As Double
        'CH7 - STEP 1 - ADD UNITS
        Select Case MyI.UnitSystem
            ' ds1 scales section dimensions (D, bf, tw, tf, tP) into plan length units before the
            ' pixel scale is applied. Any other unit system leaves ds1 at 0, which gives
            ' zero-height profiles.
            Case 1
                ds1 = (1 / 12)
            Case 2
                ds1 = (0.01)
        End Select

        'FIND BEAM COORDS IN DRAW PLAN
        '
        Dim MySr As SteelBeam
        Dim MyS As Double
        Dim PXY0 As NODE
        Dim PXY1 As NODE

        ' An exact equality test, so a THETArad that is only close to pi takes the DrawPlan_Beam
        ' path.
        If THETArad = Math.PI Then
            'LINE
            x1 = CInt(Xo + (MySP.X - Xmin) * DirX * MySX)
            y1 = CInt(Yo + (Ycoord - Ymin) * DirY * MySY)
            x2 = CInt(Xo + (MySP.X + MySP.Lfree - Xmin) * DirX * MySX)
            y2 = CInt(y1)
            '
            'ADD PROFILE
            If MyStrut.IsBeam Then
                ' A flat beam shows depth D with inner lines at D - 2*tf, drawn solid. Other beams
                ' show bf with lines at tw, drawn dashed, and pipes show D with lines at D - 2*tP,
                ' drawn dashed.
                If MyStrut.IsFlat Then
                    OD = MyStrut.D
                    ID = (MyStrut.D - 2 * MyStrut.tf)
                    MyP2.DashStyle = Drawing2D.DashStyle.Solid
                Else
                    OD = MyStrut.bf
                    ID = (MyStrut.tw)
                    MyP2.DashStyle = Drawing2D.DashStyle.Dash
                End If
            ElseIf MyStrut.IsPipe Then
                OD = MyStrut.D
                ID = (MyStrut.D - 2 * MyStrut.tP)
                MyP2.DashStyle = Drawing2D.DashStyle.Dash
            End If
            '
            MyP.Color = Color.DimGray
            MyP.DashStyle = Drawing2D.DashStyle.Dash


            'DRAW LINE BLUE TO SHOW ITS A SUPPORT
            '
            If MySP.IsActive(MyStage) Then
                MyP.DashStyle = Drawing2D.DashStyle.Solid
                MyP.Color = Color.Black
                MyP2.Color = Color.Black
                MySB.Color = Color.LightGray
                MyP.Width = 1

                ' Half-heights in pixels: h0 for the outer edge and hh for the inner lines.
                ' Example with unit system 1, OD = 12 and MySY = 10: h0 = 12 * (1/12) / 2 * 10 =
                ' 5, so the filled band is 10 pixels tall.
                Dim hh As Integer = CInt(ID * ds1 / 2 * MySY)
                Dim h0 As Integer = CInt(OD * ds1 / 2 * MySY)
                'RECTANGLE
                MyPath.AddLine(x1, y1 - h0, x2, y1 - h0)
                MyPath.AddLine(x2, y1 - h0, x2, y1 + h0)
                MyPath.AddLine(x2, y1 + h0, x1, y1 + h0)
                MyPath.AddLine(x1, y1 + h0, x1, y1 - h0)

                ' The band is filled before its outline is drawn, so the outline stays visible
                ' over the fill.
                g.FillPath(MySB, MyPath)
                g.DrawPath(MyP, MyPath)

                g.DrawLine(MyP2, x1, y1 - hh, x2, y2 - hh)
                g.DrawLine(MyP2, x1, y1 + hh, x2, y2 + hh)
                '

                MyP.Color = MyStrut.MyColor
            Else
                ' An inactive strut is only a centre line; a new Pen has width 1, so the width
                ' stays 1.
                MyP.Width = Math.Max(MyP.Width - 2, 1)
                g.DrawLine(MyP, x1, y1, x2, y2)
            End If

            'DRAW LINE BLUE TO SHOW ITS A SUPPORT
            '
            If MySP.IsActive(MyStage) Then
                ' A one-pixel white centre line is drawn over the active band.
                MyP.Width = 1
                MyP.Color = Color.White
                g.DrawLine(MyP, x1, y1, x2, y2)
                'IF UNBRACED LENGTH....
                'SHOW IT - PASS BRACES ACCORDING TO UNBRACED LENGTH VARIABLE IN INFO
                If MySP.UseCustomUnbraced Then

                    MyP.Color = Color.Green
                    MyP.Width = 2
                    Dim xxp As Double
                    Dim yyp As Double
                    If x2 > x1 Then
                        ' Ticks mark every LuV and circles every LuH, scaled by MySX. Drawing left
                        ' to right, both spacings are held to at least 1 length unit. Both steps are
                        ' held to at least 1 pixel, and drawing right to left they are negated so the
                        ' loops step backwards.
                        xxp = Math.Max(Math.Max(MySP.LuV, 1) * MySX, 1)
                        yyp = Math.Max(Math.Max(MySP.LuH, 1) * MySX, 1)
                    Else
                        xxp = -Math.Max(MySP.LuV * MySX, 1)
                        yyp = -Math.Max(MySP.LuH * MySX, 1)
                    End If
                    'FORCE TO WORK BY
                    'DRAW NEXT LINE
                    Dim yy0 As Integer = y1 - 6
                    Dim yy1 As Integer = y1 - 2
                    Dim yy2 As Single = y1 + 2
                    Dim yy3 As Single = y1 + 6

                    ' CInt rounds the step, so LuV = 10 with MySX = 3.2 gives a tick every 32
                    ' pixels.
                    For xx = x1 To x2 Step CInt(xxp)
                        g.DrawLine(MyP, xx, yy0, xx, yy1)
                        g.DrawLine(MyP, xx, yy2, xx, yy3)
                    Next

                    For xx = x1 To x2 Step CInt(yyp)
                        g.DrawEllipse(MyP, xx - 2, y1 - 2, 4, 4)
                    Next
                    '
                End If
            End If
            ' The prestress of this stage is divided by the spacing S and rounded to a whole
            ' number. The label is centred at about 5 pixels per character, 12 pixels above the
            ' line.
            If MySP.IsPrestressed(MyStage) Then

                Dim ft As Font = New Font("Arial", 12, FontStyle.Bold)
                Dim sa As String
                If DS.MyInfo.UnitSystem = 1 Then
                    sa = "p " & Math.Round(MySP.Prestress(MyStage) / MySP.S) & " k/ft"
                Else
                    sa = "p " & Math.Round(MySP.Prestress(MyStage) / MySP.S) & " kN/m"
                End If

                MyYm = (x1 + x2) / 2 - sa.Length * 5
                y1 = (y1 + y2) / 2 - 12
                g.DrawString(sa, ft, MySB, MyYm, y1)

            End If
            ' The pen is reset to width 2 and DimGray before leaving the horizontal branch.
            MyP.Width = 2
            MyP.Color = Color.DimGray

        Else
            'LINE
            If MySP.IsActive(MyStage) Then
                '
                'ADD COORDINATE NODES
                PXY0.X = Xcoord
                ' Only active supports are drawn on this path, starting from the node (Xcoord,
                ' Ycoord).
                PXY0.Y = Ycoord

                Dim MyAxisScale As Double
                MyAxisScale = MyG.ScaleX

                'offset is in feet
                'scale needs to be in pixels per foot
                Dim scX As Double = CDbl(MyAxisScale * ds1)
                ' scX, ScaleX times ds1, lets DrawPlan_Beam turn section dimensions into pixels,
                ' and the strut's Rotation is passed as the beam angle.
                Pass_Strut_To_Beam(MyStrut, MySr)
                MyS = MyStrut.Rotation

                'ADD END NODE FOR STRUT
                'GET NEW LOCATION, CALC NEW BEAM COORDS, AND HAND IT OVER TO GBE MEMBERS
                PXY1.X = Xcoord + MySP.Lfree * Math.Cos(THETArad) * Math.Cos((MySP.Angle * Math.PI / 180))
                ' The end node is Lfree projected by the cosine of the support Angle in degrees,
                ' then split along THETArad. Lfree = 20, Angle = 30 and THETArad = 0 place the end
                ' 17.32 to the right of Xcoord.
                PXY1.Y = Ycoord + MySP.Lfree * Math.Sin(THETArad) * Math.Cos((MySP.Angle * Math.PI / 180))
                DrawPlan_Beam(g, MySr, Xo, Yo, MyG, MyAxisScale, scX, PXY0, PXY1, MyS, 0, False, 0.0, 0.0)

            End If
        End If
        '

    End Sub
    ''' <summary>
    ''' Calls UsedStruts on each design section, and every call appends to the same Iused array.
    ''' Returns True if any section contributed. In that case duplicates are removed and every -1
    ''' entry is dropped.
    ''' </summary>
    Public Function UsedStrutsInAllDesignSections(ByRef DS() As DesignSection, ByRef Iused() As Integer) As Boolean
        'INITS
        Dim MyI As Boolean
        Dim x As Integer = DS.GetUpperBound(0)
        Dim k As Integer = DS.GetUpperBound(0)
        Dim bx As Boolean
        Dim nx As Integer
        For ic = 0 To k
            MyI = UsedStruts(DS(ic), Iused)
            If MyI Then bx = True
        Next


        If bx Then
            'REMOVE DUPLICATE (MUST BE RUN FIRST - RE-ARANGES ARRAY)
            nx = Array_removeDuplicates(Iused)
            'REMOVE ZEROS LEFT BY NULLS
            For i = Iused.GetUpperBound(0) To 0 Step -1
                ' Scanning from the top down keeps the indexes below i valid while items are
                ' removed.
                If Iused(i) = -1 Then
                    Array_RemoveItem(Iused, i)
                End If
            Next
        End If
        UsedStrutsInAllDesignSections = bx

    End Function

    ''' <summary>
    ''' Appends the Index of every Type 1 or 2 support in DS to Iused, growing the array one element
    ''' at a time and keeping duplicates. Returns True if at least one was appended, and False when
    ''' DS.Supports is Nothing or no support matches. Example: Iused = {4} and supports of Types 1,
    ''' 3 and 2 with Indexes 2, 9 and 4 give {4, 2, 4}.
    ''' </summary>
    Public Function UsedStruts(ByRef DS As DesignSection, ByRef Iused() As Integer) As Boolean
        '
        'CREATE RESULT SO WE DONT INTERFERE WITH PREXISTING DATA
        Dim MyI As Integer
        ' A Nothing array starts the count at -1, so the first index lands at position 0.
        If Iused Is Nothing Then
            MyI = -1
        Else
            MyI = Iused.GetUpperBound(0)
        End If
        Dim i As Integer
        Dim k As Integer
        If DS.Supports Is Nothing Then Exit Function

        k = DS.Supports.GetUpperBound(0)

        'LOOP THROUGH SUPPORTS
        'DETERMINA IF CABLE OR STRUT, AND ADD TO PREXISTING CHECK INDEX FOR THE SECTION
        For i = 0 To k
            If DS.Supports(i).Type = 1 Or DS.Supports(i).Type = 2 Then
                MyI += 1
                ReDim Preserve Iused(MyI)
                Iused(MyI) = DS.Supports(i).Index
                UsedStruts = True
            End If

        Next

    End Function


End Module
