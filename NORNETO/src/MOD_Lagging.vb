Module MOD_Lagging

    ' 09/2022
    ' Declare a structure for "lagging section materials"


#Region "TIMBER"

    Public TimberLaggingSections() As TimberLagging

    Public Class TimberLagging
        'Richieste Input User------------------------------------------------------
        Public Name As String
        Public Thick As Double                                      'Timber lagging Thickness (m or ft)
        'USER DATA FOR IN-SITU SPECIES
        '----------------------------------------------------------
        Public TimberMat_Index As Integer
        'COMPUTED DATA FOR IN-SITU SPECIES
        Public Mcap As Double
        Public Vcap As Double
        Public Sxx As Double

        Public Sub New(ByVal MyName As String, ByVal T As Double, ByVal MAT_Index As Integer)
            Name = MyName
            Thick = T
            TimberMat_Index = MAT_Index
            Mcap = 0 : Vcap = 0
        End Sub

        Public Function CalcSxx(ByRef MyI As MODprojectInfo.ProjectInformation) As Double
            ' Elastic section modulus of a rectangular board, b·t²/6, with b taken as MyI.ConvLD.
            ' Example: ConvLD 12 and Thick 2 give 1/6 × 12 × 4 = 8.
            Return 1 / 6 * MyI.ConvLD * Thick ^ 2
        End Function
        Public Function MomentCapacity(ByRef T As TimberLagging, ByRef Ft As Double, ByRef MyI As MODprojectInfo.ProjectInformation) As Double
            ' Reads the stored T.Sxx, so it must be current before this call.
            Return T.Sxx * Ft * MyI.ConvAE * MyI.ConvDX * MyI.ConvE
        End Function
        Public Function ShearCap(ByRef T As TimberLagging, ByRef Fv As Double, ByRef MyI As MODprojectInfo.ProjectInformation) As Double
            Return MyI.ConvLD * T.Thick * Fv * MyI.ConvAE * MyI.ConvE
        End Function


        Public Sub SetProperties(ByRef MyI As MODprojectInfo.ProjectInformation, ByRef MAT As MOD_Materials.StructuralMaterial)
            ' Sxx must be set before Mcap because MomentCapacity reads the Sxx of the section
            ' passed in.
            Sxx = CalcSxx(MyI)
            Mcap = MomentCapacity(Me, MAT.Ft(0), MyI)
            Vcap = ShearCap(Me, MAT.Fv, MyI)
        End Sub
        Public Sub ModifyUnits(ByRef U As UnitConversion, ByVal DoRound As Boolean)
            Thick *= U.Dx
            Mcap *= (U.M / U.L)
            Vcap *= (U.F / U.L)
            If DoRound Then
                Thick = Math.Round(Thick, U.rDx)
                Mcap = Math.Round(Mcap, U.rF)
                Vcap = Math.Round(Vcap, U.rF)
            End If
        End Sub
        Public Function [ToString](ByVal DIVS As String) As String
            Dim S As String
            ' Thick is written with the current culture and read back with CDbl, so a file
            ' round-trips only under the same decimal separator.
            S = Name & DIVS & Thick & DIVS & TimberMat_Index & vbCrLf
            Return S
        End Function
        ''' <summary>
        ''' Reads one record written by ToString: Name, DIVS, Thick, DIVS, index, CRLF. Advancing by
        ''' 1 after each field assumes DIVS is one character long, and a Name that contains DIVS
        ''' shifts every later field. A missing separator makes IndexOf return -1, and Substring
        ''' then throws. On return n points at the next record.
        ''' </summary>
        Public Sub FromString(ByRef n As Integer, ByRef e As String, ByVal MyVER As Double, ByVal DIVS As String)
            Dim Mypos As Integer
            Dim S As String
            Mypos = e.IndexOf(DIVS, n)
            S = e.Substring(n, Mypos - n)
            Name = S
            n = n + S.Length + 1
            Mypos = e.IndexOf(DIVS, n)
            S = e.Substring(n, Mypos - n)
            Thick = CDbl(S)
            n = n + S.Length + 1
            Mypos = e.IndexOf(vbCrLf, n)
            S = e.Substring(n, Mypos - n)
            TimberMat_Index = CInt(S)
            n = n + S.Length + 2
        End Sub
        ''' <summary>
        ''' Same parsing as above, but the fields go into T instead of this instance.
        ''' </summary>
        Public Sub FromString(ByRef n As Integer, ByRef e As String, ByVal MyVER As Double, ByVal DIVS As String, ByRef T As TimberLagging)
            Dim Mypos As Integer
            Dim S As String
            Mypos = e.IndexOf(DIVS, n)
            S = e.Substring(n, Mypos - n)
            T.Name = S
            n = n + S.Length + 1
            Mypos = e.IndexOf(DIVS, n)
            S = e.Substring(n, Mypos - n)
            T.Thick = CDbl(S)
            n = n + S.Length + 1
            Mypos = e.IndexOf(vbCrLf, n)
            S = e.Substring(n, Mypos - n)
            T.TimberMat_Index = CInt(S)
            n = n + S.Length + 2
        End Sub

    End Class

    ''' <summary>
    ''' Always yields exactly three sections, replacing whatever TL held. English units give 2, 3
    ''' and 4. Other systems start from 5, 7 and 9 and are rescaled by the ratio of the length
    ''' conversion factors. All three use material index 0.
    ''' </summary>
    Public Sub SetDefaultTimberLagging(ByRef TL() As TimberLagging, ByRef MyI As MODprojectInfo.ProjectInformation)
        '11/2022
        ReDim Preserve TL(2)
        Dim T, DT, Div As Double
        Dim i As Integer
        Dim S As String
        'settiamo gli spessori dei lagging's di default: 2 in for English units (50 mm in metric) 
        'individuando la materia prima di default: Hard Woods
        DT = 2 : Div = 1
        If MyI.UnitSystem >= 2 Then
            DT = 5 : Div = 2
            DT *= UnitConvert(1).Dx / UnitConvert(MyI.UnitSystem - 1).Dx
            Div *= UnitConvert(1).Dx / UnitConvert(MyI.UnitSystem - 1).Dx
        End If
        For i = 0 To 2
            T = DT + i * Div
            S = T & " " & MyI.UnitD & " " & "timber lagging"
            TL(i) = New TimberLagging(S, T, 0)
        Next
    End Sub

    ''' <summary>
    ''' The output starts with the upper bound, not the count: -1 when the array is Nothing, 2 for
    ''' three sections. An element that throws stops the loop, and the text built so far is
    ''' returned.
    ''' </summary>
    Public Function TimberLaggingToString(ByRef TS() As TimberLagging, ByVal DIVS As String, ByRef MyVER As Double) As String
        Dim n, i As Integer
        Dim S, temp_string As String
        Try : n = TS.GetUpperBound(0) : Catch ex As Exception : n = -1 : End Try
        S = ""
        S = S & n & vbCrLf
        Try
            If n >= 0 Then
                For i = 0 To n
                    temp_string = TS(i).ToString(DIVS)
                    S = S & temp_string
                Next
            End If
        Catch ex As Exception

        End Try
        Return S
    End Function

    Public Sub TimberLaggings_FromString(ByRef e As String, ByRef n As Integer, ByRef TS() As TimberLagging, ByRef DIVS As String, ByRef MyVER As Double)
        Dim Mypos, i As Integer
        Dim NC As Integer
        Dim S As String
        ' The first line is the upper bound written by TimberLaggingToString. A non-numeric line
        ' throws to the caller because CInt is outside the Try.
        Mypos = e.IndexOf(vbCrLf, n)
        S = e.Substring(n, Mypos - n)
        NC = CInt(S)
        n = n + S.Length + 2
        Try
            If NC < 0 Then
                ' A header of -1 means an empty list, which is stored as Nothing.
                TS = Nothing
            Else
                ' Every slot gets a placeholder named after its index before parsing. A record
                ' that fails to parse leaves that slot and the later ones as placeholders, with n
                ' at the failed record.
                ReDim Preserve TS(NC)
                'added 28/03/13
                For i = 0 To NC
                    TS(i) = New TimberLagging(i, i + 2, 0)
                Next
            End If
        Catch ex As Exception
            NC = -1
        End Try
        If NC < 0 Then Exit Sub
        Try
            For i = 0 To NC
                TS(i).FromString(n, e, MyVER, DIVS)
            Next
        Catch ex As Exception
            Mypos = Mypos
        End Try
    End Sub
#End Region
#Region "CONCRETE"

    Public ConcreteLaggingSections() As ConcreteLagging

    Public Class ConcreteLagging
        'Richieste Input User------------------------------------------------------
        Public MySlab As Slab
        Public ArchAngle As Double ' (rad)
        '-------------------------------------------------------------
        'Needed to have same data types
        Public Sub New(ByVal MyName As String)
            MySlab.Name = MyName
            SlabResetReinforcementLayers(MySlab, 0, 0)
            MySlab.UseMultipleLayers = False : MySlab.nLbot = 0 : MySlab.nLtop = 0
        End Sub

        ''' <summary>
        ''' Copies C1 into C2 and leaves this instance untouched.
        ''' </summary>
        Public Sub Copy(ByRef C1 As ConcreteLagging, ByRef C2 As ConcreteLagging)
            ' 11/2022
            MOD_Slabs.CopySlab(C1.MySlab, C2.MySlab)
            C2.ArchAngle = C1.ArchAngle
        End Sub
        Public Sub ModifyUnits(ByRef U As UnitConversion, ByVal DoRound As Boolean)
            ModifyUnits_Slab(MySlab, U, DoRound)
        End Sub
        Public Function [ToString](ByVal DIVS As String) As String
            Dim S As String
            SlabToString(S, MySlab, DIVS)
            ' The arch angle follows the slab text on its own CRLF-ended line.
            S = S & ArchAngle & vbCrLf
            Return S
        End Function
        Public Sub FromString(ByRef n As Integer, ByRef e As String, ByVal MyVER As Double, ByVal DIVS As String)
            Dim Mypos As Integer
            Dim S As String
            ' n moves to the position StringToSlab returns before the arch angle line is read.
            n = StringToSlab(e, n, MySlab, DIVS, MyVER)
            Mypos = e.IndexOf(vbCrLf, n)
            S = e.Substring(n, Mypos - n)
            ArchAngle = CDbl(S)
            n = n + S.Length + 2
        End Sub
        Public Sub FromString(ByRef n As Integer, ByRef e As String, ByVal MyVER As Double, ByVal DIVS As String, ByRef C As ConcreteLagging)
            Dim Mypos As Integer
            Dim S As String
            StringToSlab(e, n, C.MySlab, DIVS, MyVER)
            Mypos = e.IndexOf(vbCrLf, n)
            S = e.Substring(n, Mypos - n)
            C.ArchAngle = CDbl(S)
            n = n + S.Length + 2
        End Sub
    End Class
    ''' <summary>
    ''' Three concrete sections replace whatever CL held: 6, 9 and 12 in English units, or 10, 15
    ''' and 20 rescaled in other systems. Concrete(0), RebarSteel(0), Codes(0) and a "#4" entry in
    ''' Rebars must be loaded first.
    ''' </summary>
    Public Sub SetDefaultConcreteLagging(ByRef CL() As ConcreteLagging, ByRef MyI As MODprojectInfo.ProjectInformation)
        ReDim Preserve CL(2)
        Dim i As Integer
        Dim DT, Div As Double
        'Imposto dimensioni medie di un slab da costruzione
        'individuando la materia prima di default
        DT = 6 : Div = 3
        If MyI.UnitSystem >= 2 Then
            DT = 10 : Div = 5
            DT *= UnitConvert(1).Dx / UnitConvert(MyI.UnitSystem - 1).Dx
            Div *= UnitConvert(1).Dx / UnitConvert(MyI.UnitSystem - 1).Dx
        End If
        For i = 0 To 2
            CL(i) = New ConcreteLagging("Conc. Lagging")
            CL(i).MySlab.D = DT + i * Div
            ' The name is built from the rounded thickness, the unit label and the constructor
            ' name, with no space before that name.
            CL(i).MySlab.Name = Math.Round(CL(i).MySlab.D, 1) & " " & MyI.UnitD & CL(i).MySlab.Name
            ' The section code and Tf follow 6, 9 and 12 in every unit system, while D follows the
            ' converted thickness.
            CL(i).MySlab.Section = "RE12X" & CStr(6 + i * 3)
            CL(i).MySlab.IsRect = True
            CL(i).MySlab.IsTbeam = False
            CL(i).MySlab.IsCustom = False
            CL(i).MySlab.MyColor = Color.LightGray
            'attributi sezione colonna
            CL(i).MySlab.Fc = Concrete(0).Fc
            CL(i).MySlab.Fy = RebarSteel(0).Ft(0)
            CL(i).MySlab.E = Concrete(0).E
            ' The width is MyI.ConvLD, the same unit strip used for the timber Sxx.
            CL(i).MySlab.Bf = MyI.ConvLD
            CL(i).MySlab.A = CL(i).MySlab.Bf * CL(i).MySlab.D
            CL(i).MySlab.Tf = 6 + i * 3
            CL(i).MySlab.Tw = MyI.ConvLD
            CL(i).MySlab.Bw = MyI.ConvLD
            ' Rectangular inertia bh³/12 about the strong axis. Example: Bw 12 and D 6 give 12 ×
            ' 216 / 12 = 216.
            CL(i).MySlab.Ixx = CL(i).MySlab.Bw * CL(i).MySlab.D ^ 3 / 12
            CL(i).MySlab.Iyy = CL(i).MySlab.Bw ^ 3 * CL(i).MySlab.D / 12
            CL(i).MySlab.Ctop(0) = 2 : CL(i).MySlab.Cbot(0) = 2
            CL(i).MySlab.NRtop(0) = 2 : CL(i).MySlab.NRbot(0) = 2
            CL(i).MySlab.RTop(0) = RebarFrom(Rebars, "#4")
            CL(i).MySlab.RBot(0) = RebarFrom(Rebars, "#4")
            ' Self-weight from the area and the unit weight, so A must be set above.
            CL(i).MySlab.W = CL(i).MySlab.A * Concrete(0).g * MyI.ConvDX ^ 2
            CL(i).MySlab.AsTop(0) = CL(i).MySlab.NRtop(0) * CL(i).MySlab.RTop(0).Ast
            CL(i).MySlab.AsBot(0) = CL(i).MySlab.NRbot(0) * CL(i).MySlab.RBot(0).Ast
            ' The capacities receive the slab as filled in above, so these lines must stay after
            ' the geometry and reinforcement assignments.
            CL(i).MySlab.Fmax = Math.Round(Pu_RectSlab(CL(i).MySlab, 0, 0, 0, MyI.UnitSystem), 1)
            ' The allowable load is the ultimate load divided by 1.7. Example: Fmax 340 gives Fall
            ' 200.
            CL(i).MySlab.Fall = Math.Round(CL(i).MySlab.Fmax / 1.7, 1)
            CL(i).MySlab.Mmax = Math.Round(Mn_Conc_Rect(0, CL(i).MySlab, False, Codes(0), MyI.UnitSystem), 1)
            CL(i).MySlab.ConcMatIndex = 0
            CL(i).MySlab.RebarMatIndex = 0
        Next
    End Sub

    Public Function ConcreteLaggingsToString(ByRef CS() As ConcreteLagging, ByVal DIVS As String, ByRef MyVER As Double) As String
        Dim n, i As Integer
        Dim S, temp_string As String
        Try : n = CS.GetUpperBound(0) : Catch ex As Exception : n = -1 : End Try
        S = ""
        S = S & n & vbCrLf
        Try
            If n >= 0 Then
                For i = 0 To n
                    temp_string = CS(i).ToString(DIVS)
                    S = S & temp_string
                Next
            End If
        Catch ex As Exception

        End Try
        Return S
    End Function
    Public Sub ConcreteLaggings_FromString(ByRef e As String, ByRef n As Integer, ByRef TS() As ConcreteLagging, ByRef DIVS As String, ByRef MyVER As Double)
        Dim Mypos, i As Integer
        Dim NC As Integer
        Dim S As String
        Mypos = e.IndexOf(vbCrLf, n)
        S = e.Substring(n, Mypos - n)
        NC = CInt(S)
        n = n + S.Length + 2
        Try
            If NC < 0 Then
                TS = Nothing
            Else
                ReDim TS(NC) 'added 28/03/13
                For i = 0 To NC
                    ' Placeholders are named by index and overwritten by FromString below. Any
                    ' slot left after a parse failure keeps its placeholder name.
                    TS(i) = New ConcreteLagging(i)
                Next
            End If
        Catch ex As Exception
            NC = -1
        End Try
        If NC < 0 Then Exit Sub
        Try
            For i = 0 To NC
                TS(i).FromString(n, e, MyVER, DIVS)
            Next
        Catch ex As Exception
            Mypos = Mypos
        End Try
    End Sub

#End Region
#Region "PARATIE"
    Public Sub Lagging_Design(ByRef MyW As Wall, ByRef MyN As Integer, ByRef ST As Stage, ByRef TS() As TimberLagging, ByRef CS() As ConcreteLagging, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef UseFSlagB As Boolean, ByRef FSlagUser As Double)
        '07/2022
        Dim DR_Side As Integer
        Dim UseReturnedValueB As Boolean
        Dim my_fc_red_factor, my_Vn_factor, Vn_beam As Double
        Dim FS As Double = 1.0
        ' Any exception ends the design for this stage without notice, and values already written
        ' by the earlier steps stay in place.
        Try
            ' Pressures must come first because they set LagPressure and DR_Side, which the moment
            ' and shear step reads.
            Lagging_FindMaxPressures(MyW, MyN, ST, DR_Side, MyI)
            Lagging_FindDesignMomentShear(MyW, MyN, TS, CS, MyI, DR_Side)

            'modifichiamo i valori su lagging pressure, M e V se richiesto
            If FSlagUser <> 1 And UseFSlagB Then
                FS = FSlagUser
                MyW.LagPressure(MyN) *= FS
                MyW.LagM(MyN) *= FS
                MyW.LagV(MyN) *= FS
                MyW.LagP(MyN) *= FS
            End If

            'proseguiamo al calcolo delle capacità strutturali dei differenti laggings
            Dim Ft, Mcap, Vcap, Sxx As Double
            ' A LagType other than 0 or 1 leaves Mcap and Vcap at 0, so both ratios become 0.
            Select Case MyW.LagType
                Case 0      'Timber lagging
                    Ft = Timber(TimberLaggingSections(MyW.LagIndex_Timber).TimberMat_Index).Ft(0)
                    Sxx = TimberLaggingSections(MyW.LagIndex_Timber).CalcSxx(MyI)
                    ' Sxx is stored back on the shared section before MomentCapacity, which reads
                    ' T.Sxx. The summary table also shows this stored value.
                    TimberLaggingSections(MyW.LagIndex_Timber).Sxx = Sxx
                    Mcap = TimberLaggingSections(MyW.LagIndex_Timber).MomentCapacity(TimberLaggingSections(MyW.LagIndex_Timber), Ft, MyI)
                    ' Timber moment and shear capacities are both reduced to 85 percent.
                    Mcap = 0.85 * Mcap '85% load factor
                    Vcap = TimberLaggingSections(MyW.LagIndex_Timber).ShearCap(TimberLaggingSections(MyW.LagIndex_Timber), Timber(TimberLaggingSections(MyW.LagIndex_Timber).TimberMat_Index).Fv, MyI)
                    Vcap = 0.85 * Vcap '85% load factor
                Case 1      'ConcreteLagging
                    'Vcap only for arch section
                    '17/10/2023
                    If DR_Side <= 0 Then UseReturnedValueB = True Else UseReturnedValueB = False
                    my_fc_red_factor = 0.85
                    my_Vn_factor = VFrFvc_ACI318(0, ConcreteLaggingSections(MyW.LagIndex_Conc).MySlab.Fc, my_fc_red_factor, MyI.UnitSystem, MyI)
                    Mcap = Mu_RectConc(ConcreteLaggingSections(MyW.LagIndex_Conc).MySlab, Vn_beam, UseReturnedValueB, MyI.UnitSystem) 'consider 0.85 factor for fc
                    Vcap = Vconc_Cap_Slab(ConcreteLaggingSections(MyW.LagIndex_Conc).MySlab, 0, 2, 0, MyI) 'if we do not consider shear reinf for near surface
            End Select

            Try
                MyW.LagMcap(MyN) = Mcap
                MyW.LagVcap(MyN) = Vcap
                ' The ratio is demand over capacity, rounded to 3 places. M 2.4 with Mcap 3.0
                ' gives 0.8, and a ratio above 1 means the demand exceeds the capacity. A capacity
                ' of zero or less stores 0, which marks a missing capacity rather than a pass.
                If Mcap > 0 Then
                    MyW.LagFSm(MyN) = Math.Round(MyW.LagM(MyN) / Mcap, 3)
                Else
                    MyW.LagFSm(MyN) = 0
                End If
                If Vcap > 0 Then
                    MyW.LagFSv(MyN) = Math.Round(MyW.LagV(MyN) / Vcap, 3)
                Else
                    MyW.LagFSv(MyN) = 0
                End If

            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
    End Sub
    Public Sub Lagging_FindMaxPressures(ByRef MyW As Wall, ByRef MyN As Integer, ByRef ST As Stage, ByRef DR_Side As Integer, ByRef MyI As MODprojectInfo.ProjectInformation)
        'aggiorniamo i valori delle pressioni di progetto sulla paratia
        'determiniamo il valore massimo per IL SINGOLO STAGE in esame
        '04/08/09
        'U.S. units (lbs/ft)
        Dim PMAX, temp_value, YL, Qlimit, Ytop As Double
        Dim j As Integer
        ' Limit of 0.4 ksf on the soil term. For UnitSystem above 1 it is rescaled by the ratio of
        ' the stress conversion factors.
        Qlimit = 400 / 1000 'in KSF
        ' Ytop holds Top minus L, and the scan ends once a node drops below it.
        Ytop = MyW.Top - MyW.L
        If MyI.UnitSystem > 1 Then Qlimit *= UnitConvert(0).S / UnitConvert(MyI.UnitSystem - 1).S
        'cerchiamo il valore massimo della pressione esercitata contro la paratia
        'LAGGINGS
        'USER SELECTED FORCE FIELD: Y usefull from -Infinity to +Infinity (nd-1) and (nd-1)-1
        'H usefull from (nd-1)-1 and (nd-1)
        'in ogni lagging possiamo selezionare un campo per le forze orizzontali
        'PRESSIONI ORIZZONTALI AGENTI CONTRO LA PARATIA AD OGNI MODULO RIMASTO  LIBERO MAGGIORE DI 6"
        MyW.LagPressure(MyN) = 0
        'DIREZIONE CRITICA
        PMAX = 0
        ' The retained side is the one whose ground is higher where the two surfaces meet the
        ' wall, comparing the last point of the left surface with the first point of the right
        ' one. YL is the lower of the two, and the scan stops at the first node below it.
        If ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y > ST.SurfaceR(0).Y Then
            DR_Side = -1
            YL = ST.SurfaceR(0).Y
        ElseIf ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y < ST.SurfaceR(0).Y Then
            DR_Side = 1
            YL = ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y
        Else
            DR_Side = 0
            ' With equal ground on both sides there is no differential pressure, so the stage
            ' keeps a zero design pressure and DR_Side 0.
            GoTo GoForwardLaggingPressures
        End If
        'determino la variazione l'heigt criticale agente sul muro e il max delta on of the pressure

        If DR_Side = -1 Then

            ' The Exit For tests assume EL runs from the top of the wall downwards. Nodes above
            ' Top are skipped, and the scan ends at the first node below YL or below Ytop.
            For j = 0 To MyW.Nd
                If MyW.EL(j) < YL Then Exit For
                If MyW.EL(j) > MyW.Top Then Continue For
                'salto intervalli del muro non attivi contro terrapieno
                If MyW.EL(j) < Ytop Then Exit For
                ' Net board pressure when soil is retained on the left: 0.6 of the soil pressure
                ' capped at Qlimit, plus 0.6 of the seismic term, plus the surcharge, plus left
                ' water minus right water. Example: 0.6 × 0.9 = 0.54 ksf is capped to 0.4 ksf
                ' before the other terms are added.
                temp_value = Math.Min(0.6 * MyW.SpLI(j).R(MyN), Qlimit) + 0.6 * MyW.EQI(j, MyN) + MyW.QpresI(j, MyN) + MyW.WpresL(j, MyN) - MyW.WpresR(j, MyN)
                PMAX = Math.Max(temp_value, PMAX)
            Next
        End If
        If DR_Side = 1 Then
            For j = 0 To MyW.Nd
                If MyW.EL(j) < YL Then Exit For
                If MyW.EL(j) > MyW.Top Then Continue For
                'salto intervalli del muro non attivi contro terrapieno
                If MyW.EL(j) < Ytop Then Exit For
                ' Mirror of the left-side sum for soil retained on the right. The seismic and
                ' surcharge terms enter with the opposite sign, and the water difference is right
                ' minus left.
                temp_value = Math.Min(0.6 * MyW.SpRI(j).R(MyN), Qlimit) - 0.6 * MyW.EQI(j, MyN) - MyW.QpresI(j, MyN) + MyW.WpresR(j, MyN) - MyW.WpresL(j, MyN)
                PMAX = Math.Max(temp_value, PMAX)
            Next
        End If
GoForwardLaggingPressures:        'hereby we already have the Pmax
        ' PMAX starts at 0 and only grows, so a net pressure that is negative at every node gives
        ' 0, never a reversed load.
        PMAX = Math.Abs(PMAX)
        MyW.LagPressure(MyN) = PMAX

    End Sub

    Public Sub Lagging_FindDesignMomentShear(ByRef MyW As Wall, ByRef MyN As Integer, ByRef TS() As TimberLagging, ByRef CS() As ConcreteLagging, ByRef MyI As MODprojectInfo.ProjectInformation, ByVal DR_Side As Integer)
        '07/2022
        Dim L, Mss, Vss, sinus_pressureAngle, Pss As Double
        ' Both TS(LagIndex_Timber) and CS(LagIndex_Conc) are indexed whatever LagType is, so both
        ' indices must be valid for their arrays.
        L = Lagging_FindClearSpan(MyW, TS(MyW.LagIndex_Timber), CS(MyW.LagIndex_Conc), MyI)
        ' LagSpan is one value per wall, so each stage overwrites it and the table shows the span
        ' of the last stage designed.
        MyW.LagSpan = L
        If MyW.LagType = 1 Then
            ' ArchAngle is used here as degrees and turned into radians. Its sine splits the end
            ' reaction into a thrust Pss and its cosine leaves the shear Vss. Timber uses angle 0,
            ' so V is the full wL/2 and P stays 0.
            sinus_pressureAngle = CS(MyW.LagIndex_Conc).ArchAngle * Math.PI / 180
        Else
            sinus_pressureAngle = 0
        End If
        ' Simply supported board under a uniform pressure w over the clear span L, so M = wL²/8
        ' and the end shear is wL/2. Example: w 0.4 and L 5 give M 1.25 and V 1.0 before any arch
        ' split.
        Mss = MyW.LagPressure(MyN) * L ^ 2 / 8
        If Not sinus_pressureAngle = 0 Then
            Pss = MyW.LagPressure(MyN) * L / 2 * Math.Sin(sinus_pressureAngle)
            ' The thrust sign follows the retained side and is negative when soil is on the right.
            If DR_Side = 1 Then Pss = -Pss
        End If
        Vss = MyW.LagPressure(MyN) * L / 2 * Math.Cos(sinus_pressureAngle)
        ' salviamo i valori solo se sono nulli come potrebbe succedere eseguendo un recall
        MyW.LagP(MyN) = Pss
        MyW.LagM(MyN) = Mss
        MyW.LagV(MyN) = Vss
    End Sub

    ''' <summary>
    ''' Clear span between pile faces. Without reinforcement the flange width is taken off the
    ''' spacing. With it, LagPosition -1 or 1 takes off one board thickness, 0 takes off W, and -2
    ''' or 2 leave the spacing as it is. The result is clamped at 0, and a LagType other than 0 or 1
    ''' returns 0.
    ''' </summary>
    Public Function Lagging_FindClearSpan(ByRef MyW As Wall, ByRef TS As TimberLagging, ByRef CS As ConcreteLagging, ByRef MyI As MODprojectInfo.ProjectInformation)
        '07/2022
        Dim L As Double
        Select Case MyW.LagType
            Case 0
                If MyW.UseReinforcement = False Then
                    'clear span between face circular piles
                    ' piles circolar with rectangular set wall profile
                    L = MyW.S - MyW.Beam.bf * MyI.ConvDX
                Else
                    'clear span between face walls
                    ' soldier pile rectangular set wall profile
                    L = MyW.S
                    Select Case MyW.LagPosition
                        Case -2
                            ' no modifies on clear span
                        Case -1
                            ' clear span reduce only in first intestacion
                            L -= TS.Thick * MyI.ConvDX
                        Case 0
                            ' clear span reduce in two intestation
                            L -= MyW.W
                        Case 1
                            ' clear span reduce in only second intestacion
                            L -= TS.Thick * MyI.ConvDX
                        Case 2
                            'no modifies on clear span
                    End Select
                End If
            Case 1
                If MyW.UseReinforcement = False Then
                    'clear span between face circular piles
                    ' piles circolar with rectangular set wall profile
                    L = MyW.S - MyW.Beam.bf * MyI.ConvDX
                Else
                    'clear span between face walls
                    ' soldier pile rectangular set wall profile
                    L = MyW.S
                    Select Case MyW.LagPosition
                        Case -2
                            ' no modifies on clear span
                        Case -1
                            ' clear span reduce only in first intestacion
                            L -= CS.MySlab.D * MyI.ConvDX
                        Case 0
                            ' clear span reduce in two intestation
                            L -= MyW.W
                        Case 1
                            ' clear span reduce in only second intestacion
                            ' Arch slope not considerated because the all in the reinf offset is vertical
                            L -= CS.MySlab.D * MyI.ConvDX
                        Case 2
                            'no modifies on clear span
                    End Select
                End If
        End Select
        L = Math.Max(L, 0) 'can't be negative
        Return L
    End Function

    ''' <summary>
    ''' Builds a 17-row table with one column per stage. Rows: 0 stage, 1 name, 2 thickness, 3 Sxx,
    ''' 4 arch angle, 5 material, 6 span, 7 pressure, 8 thrust, 9 moment, 10 shear, 11-12
    ''' capacities, 13-14 demand/capacity ratios, 15-16 secant stresses.
    ''' </summary>
    Public Sub Lagging_GenerateSummaryTable(ByRef MyW As Wall, ByRef S(,) As String)
        '07/2022
        'compact function for single wall table summary
        Dim nr, n, i As Integer
        nr = 16
        'Se il muto è di tipo Soldier=1 (w=0), Secant=2 (w=0), Sheet Pile=3 (w=0)
        'e non viene utilizzata alcuna trave tipo W, H o Concrete C.I.P come pali secondari
        If MyW.WallType = 2 And MyW.UseReinforcement = False Then
            ' This sizing is replaced by the ReDim below.
            ReDim S(nr, 0)
            If LangNumber = 1 Then S(0, 0) = "Tipo di panelli" Else S(0, 0) = "Lagging Type"
            'Se i panelli sono attivi nella paratia e le pressioni sono non negativ sopra il piano di scavo
            'e sotto in fase deallestimento  (stage>0)
        Else
            ' Any other non-zero wall type gets a single "no lagging" column and returns. WallType
            ' 0 falls through to the per-stage table.
            If MyW.WallType > 0 Then
                ReDim S(nr, 0)
                If LangNumber = 1 Then S(0, 0) = "Tipo di panelli" Else S(0, 0) = "Lagging Type"
                If LangNumber = 1 Then S(1, 0) = "Paratia non ha panelli" Else S(1, 0) = "Wall does not use lagging"
                For i = 2 To nr
                    S(i, 0) = "N/A"
                Next
                Exit Sub
            End If
        End If

        ReDim S(nr, MyW.LagM.GetUpperBound(0))

        ' Inactive stages keep only their label in row 0, and their other rows stay Nothing.
        For n = 0 To MyW.LagM.GetUpperBound(0)

            'stage
            S(0, n) = "Stage " & n
            'se il lagging N in S non è attivo saltiamolo perchè nulli
            If Not MyW.IsActive(n) Then Continue For
            'Se il muto è di tipo Soldier=1 (w=0), Secant=2 (w=0), Sheet Pile=3 (w=0)
            'e non viene utilizzata alcuna trave tipo W, H o Concrete C.I.P come pali secondari
            'la dimensione dei panelli è associata a dimensioni di sezione concreta impostata come default in DEEP
            If MyW.WallType = 2 And MyW.UseReinforcement = False Then
                S(1, n) = "secondary pile"
                S(2, n) = "N/A"
                S(3, n) = "N/A"
                S(4, n) = "N/A"
                S(5, n) = "Conc: " & Concrete(ConcreteLaggingSections(MyW.LagIndex_Conc).MySlab.ConcMatIndex).Name
                S(15, n) = CStr(MyW.Secant_StressRi(n))
                S(16, n) = CStr(MyW.Secant_StressRo(n))
            Else
                'Leggiamo i dati relativi al singolo lagging del wall
                Select Case MyW.LagType
                    'lagging type 0
                    Case 0
                        S(1, n) = TimberLaggingSections(MyW.LagIndex_Timber).Name
                        S(2, n) = Math.Round(TimberLaggingSections(MyW.LagIndex_Timber).Thick, 5)
                        S(3, n) = Math.Round(TimberLaggingSections(MyW.LagIndex_Timber).Sxx, 5)
                        S(4, n) = "N/A"
                        S(5, n) = "Timber: " & Timber(TimberLaggingSections(MyW.LagIndex_Timber).TimberMat_Index).Name
                        S(15, n) = "N/A"
                        S(16, n) = "N/A"
                    Case 1
                        S(1, n) = ConcreteLaggingSections(MyW.LagIndex_Conc).MySlab.Name
                        S(2, n) = Math.Round(ConcreteLaggingSections(MyW.LagIndex_Conc).MySlab.D, 5)
                        S(3, n) = "N/A"
                        S(4, n) = CStr(ConcreteLaggingSections(MyW.LagIndex_Conc).ArchAngle)
                        S(5, n) = "Conc: " & Concrete(ConcreteLaggingSections(MyW.LagIndex_Conc).MySlab.ConcMatIndex).Name
                        S(15, n) = "N/A"
                        S(16, n) = "N/A"
                End Select
            End If

            'punto si scrive sulla workstation, virgola su excel
            'nel modulo tabella di S si usa S() As String
            'tale stringa viene poi divisa a seconda dell' unita' di misura
            'quindi viene generato il file di testo da inviare a excel
            'punto si scrive sulla workstation, virgola su excel
            S(6, n) = Math.Round(MyW.LagSpan, 4)
            S(7, n) = Math.Round(MyW.LagPressure(n), 4)
            S(8, n) = Math.Round(MyW.LagP(n), 4)
            S(9, n) = Math.Round(MyW.LagM(n), 4)
            S(10, n) = Math.Round(MyW.LagV(n), 4)
            S(11, n) = Math.Round(MyW.LagMcap(n), 4)
            S(12, n) = Math.Round(MyW.LagVcap(n), 4)
            S(13, n) = Math.Round(MyW.LagFSm(n), 3)
            S(14, n) = Math.Round(MyW.LagFSv(n), 3)

        Next
    End Sub
    ''' <summary>
    ''' Same table, but a wall that is not type 0 still gets one when a wall element on Windex is
    ''' active in some stage with a type-0 section. In each stage, an element with a higher ratio
    ''' than the wall replaces the column.
    ''' </summary>
    Public Sub Lagging_GenerateSummaryTable(ByRef MyW As Wall, ByRef S(,) As String, ByRef WEL() As NORNETO.WallElement, ByRef Windex As Integer, ByRef OptionIncludeWallElementsB As Boolean, ByRef WSEC() As Wall)
        '07/2022
        'compact function for single wall table summary
        Dim nr, nWE, n, i, windex_result As Integer
        Dim cumulative_span, pressure, P, M, V, Mc, Vc, FSm, FSv As Double
        ' With no elements nWE is -1, so the element loops do not run.
        If WEL Is Nothing Then nWE = -1 Else nWE = WEL.GetUpperBound(0)

        nr = 16
        'Se il muto è di tipo Soldier=1 (w=0), Secant=2 (w=0), Sheet Pile=3 (w=0)
        'e non viene utilizzata alcuna trave tipo W, H o Concrete C.I.P come pali secondari
        If MyW.WallType = 2 And MyW.UseReinforcement = False Then
            'Se i panelli sono attivi nella paratia e le pressioni sono non negativ sopra il piano di scavo
            'e sotto in fase deallestimento  (stage>0)
            'non scriviamo nulla
        Else
            If MyW.WallType > 0 Then
                'if wall element check  if any use rectangular shape
                If nWE >= 0 Then
                    For i = 0 To nWE
                        If WEL(i).WallIndex = Windex Then
                            For n = 0 To WEL(i).IsActive.GetUpperBound(0)
                                If WEL(i).IsActive(n) Then
                                    If WSEC(WEL(i).WallProperty(n)).WallType = 0 Then
                                        GoTo GoForward2
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
                ReDim S(nr, 0)
                S(0, 0) = "Lagging Type"
                S(1, 0) = "Wall does not use lagging"
                For n = 2 To nr
                    S(n, 0) = "N/A"
                Next
                'non ci sono beams da controllare per elem wall rect
                Exit Sub
                'continue with lagging checks for each element of wall element
            End If
        End If
GoForward2:
        ReDim S(nr, MyW.LagM.GetUpperBound(0))

        For n = 0 To MyW.LagM.GetUpperBound(0)

            'stage
            S(0, n) = "Stage " & n
            ' All rows start as "N/A" and the ratios at 0. An inactive stage therefore shows
            ' "N/A", and any element with a positive ratio takes the column.
            cumulative_span = 0 : pressure = 0 : P = 0 : M = 0 : V = 0 : Mc = 0 : Vc = 0 : FSm = 0 : FSv = 0
            'se il lagging N in S non è attivo saltiamolo perchè nulli
            S(1, n) = "Not used"
            S(2, n) = "N/A"
            S(3, n) = "N/A"
            S(4, n) = "N/A"
            S(5, n) = "N/A"
            S(6, n) = "N/A"
            S(7, n) = "N/A"
            S(8, n) = "N/A"
            S(9, n) = "N/A"
            S(10, n) = "N/A"
            S(11, n) = "N/A"
            S(12, n) = "N/A"
            S(13, n) = "N/A"
            S(14, n) = "N/A"
            S(15, n) = "N/A"
            S(16, n) = "N/A"
            If Not MyW.IsActive(n) Then
                'se wall type >1 (pali secantes)
                'e non viene utilizzata alcuna trave tipo W, H o Concrete C.I.P come pali secondari
                'la dimensione dei panelli è associata a dimensioni di sezione concreta impostata come default in DEEP
            ElseIf MyW.WallType <> 0 Then
                ' A wall that is not type 0 has no lagging of its own, so only wall elements can
                ' fill the column.
                GoTo GoForward3
            ElseIf MyW.WallType = 2 Then
                S(1, n) = "secondary pile"
                S(2, n) = "N/A"
                S(3, n) = "N/A"
                S(4, n) = "N/A"
                S(5, n) = "Conc: " & Concrete(ConcreteLaggingSections(MyW.LagIndex_Conc).MySlab.ConcMatIndex).Name
                S(15, n) = CStr(MyW.Secant_StressRi(n))
                S(16, n) = CStr(MyW.Secant_StressRo(n))
            Else
                'Leggiamo i dati relativi al singolo lagging del wall
                Select Case MyW.LagType
                    'lagging type 0
                    Case 0
                        S(1, n) = TimberLaggingSections(MyW.LagIndex_Timber).Name
                        S(2, n) = Math.Round(TimberLaggingSections(MyW.LagIndex_Timber).Thick, 5)
                        S(3, n) = Math.Round(TimberLaggingSections(MyW.LagIndex_Timber).Sxx, 5)
                        S(4, n) = "N/A"
                        S(5, n) = "Timber: " & Timber(TimberLaggingSections(MyW.LagIndex_Timber).TimberMat_Index).Name
                    Case 1
                        S(1, n) = ConcreteLaggingSections(MyW.LagIndex_Conc).MySlab.Name
                        S(2, n) = Math.Round(ConcreteLaggingSections(MyW.LagIndex_Conc).MySlab.D, 5)
                        S(3, n) = "N/A"
                        S(4, n) = CStr(ConcreteLaggingSections(MyW.LagIndex_Conc).ArchAngle)
                        S(5, n) = "Conc: " & Concrete(ConcreteLaggingSections(MyW.LagIndex_Conc).MySlab.ConcMatIndex).Name
                End Select
                cumulative_span = MyW.LagSpan
                pressure = MyW.LagPressure(n)
                P = MyW.LagP(n)
                M = MyW.LagM(n)
                V = MyW.LagV(n)
                Mc = MyW.LagMcap(n)
                Vc = MyW.LagVcap(n)
                FSm = MyW.LagFSm(n)
                FSv = MyW.LagFSv(n)

                'punto si scrive sulla workstation, virgola su excel
                'nel modulo tabella di S si usa S() As String
                'tale stringa viene poi divisa a seconda dell' unita' di misura
                'quindi viene generato il file di testo da inviare a excel
                'punto si scrive sulla workstation, virgola su excel
                S(6, n) = Math.Round(MyW.LagSpan, 4)
                S(7, n) = Math.Round(MyW.LagPressure(n), 4)
                S(8, n) = Math.Round(MyW.LagP(n), 4)
                S(9, n) = Math.Round(MyW.LagM(n), 4)
                S(10, n) = Math.Round(MyW.LagV(n), 4)
                S(11, n) = Math.Round(MyW.LagMcap(n), 4)
                S(12, n) = Math.Round(MyW.LagVcap(n), 4)
                S(13, n) = Math.Round(MyW.LagFSm(n), 3)
                S(14, n) = Math.Round(MyW.LagFSv(n), 3)
            End If
            '01/07/17
            'added wall element check
GoForward3:
            For i = 0 To nWE
                If WEL(i).WallIndex = Windex And WEL(i).IsActive(n) Then
                    windex_result = WEL(i).WallProperty(n)
                    If WSEC(windex_result).WallType = 0 Then
                        ' An element replaces the column when either of its ratios exceeds the one
                        ' shown. Later elements are compared against the last one chosen, so the
                        ' column ends with the governing element. Rows 15 and 16 keep their
                        ' earlier values.
                        If WEL(i).LagFSm(n) > FSm Or WEL(i).LagFSv(n) > FSv Then
                            S(0, n) = "Stage " & n & " element " & i & " " & WEL(i).Name
                            Select Case WSEC(windex_result).LagType
                                'lagging type 0
                                Case 0
                                    S(1, n) = TimberLaggingSections(WSEC(windex_result).LagIndex_Timber).Name
                                    S(2, n) = Math.Round(TimberLaggingSections(WSEC(windex_result).LagIndex_Timber).Thick, 5)
                                    S(3, n) = Math.Round(TimberLaggingSections(WSEC(windex_result).LagIndex_Timber).Sxx, 5)
                                    S(4, n) = "N/A"
                                    S(5, n) = "Timber: " & Timber(TimberLaggingSections(WSEC(windex_result).LagIndex_Timber).TimberMat_Index).Name
                                Case 1
                                    S(1, n) = ConcreteLaggingSections(WSEC(windex_result).LagIndex_Conc).MySlab.Name
                                    S(2, n) = Math.Round(ConcreteLaggingSections(WSEC(windex_result).LagIndex_Conc).MySlab.D, 5)
                                    S(3, n) = "N/A"
                                    S(4, n) = CStr(ConcreteLaggingSections(WSEC(windex_result).LagIndex_Conc).ArchAngle)
                                    S(5, n) = "Conc: " & Concrete(ConcreteLaggingSections(WSEC(windex_result).LagIndex_Conc).MySlab.ConcMatIndex).Name
                            End Select
                            cumulative_span = WEL(i).LagSpan(n)
                            pressure = WEL(i).LagPressure(n)
                            P = WEL(i).LagP(n)
                            M = WEL(i).LagM(n)
                            V = WEL(i).LagV(n)
                            Mc = WEL(i).LagMcap(n)
                            Vc = WEL(i).LagVcap(n)
                            FSm = WEL(i).LagFSm(n)
                            FSv = WEL(i).LagFSv(n)
                            'punto si scrive sulla workstation, virgola su excel
                            'nel modulo tabella di S si usa S() As String
                            'tale stringa viene poi divisa a seconda dell' unita' di misura
                            'quindi viene generato il file di testo da inviare a excel
                            'punto si scrive sulla workstation, virgola su excel
                            S(6, n) = Math.Round(cumulative_span, 4)
                            S(7, n) = Math.Round(pressure, 4)
                            S(8, n) = Math.Round(P, 4)
                            S(9, n) = Math.Round(M, 4)
                            S(10, n) = Math.Round(V, 4)
                            S(11, n) = Math.Round(Mc, 4)
                            S(12, n) = Math.Round(Vc, 4)
                            S(13, n) = Math.Round(FSm, 3)
                            S(14, n) = Math.Round(FSv, 3)
                        End If
                    End If
                End If
            Next
        Next
    End Sub

    Public Sub Lagging_DesignWallElement(ByRef MyW As NORNETO.WallElement, ByRef WSEC() As Wall, ByRef MyWbase As Wall, ByRef MyN As Integer, ByRef ST As Stage, ByRef TS() As TimberLagging, ByRef CS() As ConcreteLagging, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef UseFSlagB As Boolean, ByRef FSlagUser As Double)
        '07/2022
        Dim DR_Side, windex_result As Integer
        Dim UseReturnedValueB As Boolean
        Dim my_fc_red_factor, my_Vn_factor, Vn_beam As Double
        Dim FS As Double = 1.0

        Try
            ' Only active elements whose section in this stage is a type-0 wall are designed.
            ' Otherwise the stage keeps its earlier values.
            windex_result = MyW.WallProperty(MyN)
            If WSEC(windex_result).WallType <> 0 Then Return
            If Not MyW.IsActive(MyN) Then Return
            ' Pressures come from the base wall's nodes, limited to this element's Top and Bottom.
            ' The span, type and section come from the element's section wall.
            Lagging_FindMaxPressuresWallElement(MyW, MyWbase, MyN, ST, DR_Side, MyI)
            Lagging_FindDesignMomentShearWallElement(MyW, WSEC(windex_result), MyN, TS, CS, MyI, DR_Side)

            'modifichiamo i valori su lagging pressure, M e V se richiesto
            If FSlagUser <> 1 And UseFSlagB Then
                FS = FSlagUser
                MyW.LagPressure(MyN) *= FS
                MyW.LagM(MyN) *= FS
                MyW.LagV(MyN) *= FS
                MyW.LagP(MyN) *= FS
            End If

            'proseguiamo al calcolo delle capacità strutturali dei differenti laggings
            Dim Ft, Mcap, Vcap, Sxx As Double
            Select Case WSEC(windex_result).LagType
                Case 0      'Timber lagging
                    Ft = Timber(TimberLaggingSections(WSEC(windex_result).LagIndex_Timber).TimberMat_Index).Ft(0)
                    Sxx = TimberLaggingSections(WSEC(windex_result).LagIndex_Timber).CalcSxx(MyI)
                    TimberLaggingSections(WSEC(windex_result).LagIndex_Timber).Sxx = Sxx
                    Mcap = TimberLaggingSections(WSEC(windex_result).LagIndex_Timber).MomentCapacity(TimberLaggingSections(WSEC(windex_result).LagIndex_Timber), Ft, MyI)
                    Mcap = 0.85 * Mcap '85% load factor
                    Vcap = TimberLaggingSections(WSEC(windex_result).LagIndex_Timber).ShearCap(TimberLaggingSections(WSEC(windex_result).LagIndex_Timber), Timber(TimberLaggingSections(WSEC(windex_result).LagIndex_Timber).TimberMat_Index).Fv, MyI)
                    Vcap = 0.85 * Vcap '85% load factor
                Case 1      'ConcreteLagging
                    'Vcap only for arch section
                    '17/10/2023
                    If DR_Side <= 0 Then UseReturnedValueB = True Else UseReturnedValueB = False
                    my_fc_red_factor = 0.85
                    my_Vn_factor = VFrFvc_ACI318(0, ConcreteLaggingSections(WSEC(windex_result).LagIndex_Conc).MySlab.Fc, my_fc_red_factor, MyI.UnitSystem, MyI)
                    Mcap = Mu_RectConc(ConcreteLaggingSections(WSEC(windex_result).LagIndex_Conc).MySlab, Vn_beam, UseReturnedValueB, MyI.UnitSystem) 'consider 0.85 factor for fc
                    Vcap = Vconc_Cap_Slab(ConcreteLaggingSections(WSEC(windex_result).LagIndex_Conc).MySlab, 0, 2, 0, MyI) 'if we do not consider shear reinf for near surface
            End Select

            Try
                MyW.LagMcap(MyN) = Mcap
                MyW.LagVcap(MyN) = Vcap
                If Mcap > 0 Then
                    MyW.LagFSm(MyN) = Math.Round(MyW.LagM(MyN) / Mcap, 3)
                Else
                    MyW.LagFSm(MyN) = 0
                End If
                If Vcap > 0 Then
                    MyW.LagFSv(MyN) = Math.Round(MyW.LagV(MyN) / Vcap, 3)
                Else
                    MyW.LagFSv(MyN) = 0
                End If

            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try
    End Sub

    Public Sub Lagging_FindMaxPressuresWallElement(ByRef MyW As NORNETO.WallElement, ByRef MyWL As Wall, ByRef MyN As Integer, ByRef ST As Stage, ByRef DR_Side As Integer, ByRef MyI As MODprojectInfo.ProjectInformation)
        'aggiorniamo i valori delle pressioni di progetto sulla paratia
        'determiniamo il valore massimo per IL SINGOLO STAGE in esame
        '04/08/09
        'U.S. units (lbs/ft)
        Dim PMAX, temp_value, YL, Qlimit As Double
        Dim j As Integer
        Qlimit = 400 / 1000 'in KSF
        If MyI.UnitSystem > 1 Then Qlimit *= UnitConvert(0).S / UnitConvert(MyI.UnitSystem - 1).S
        'cerchiamo il valore massimo della pressione esercitata contro la paratia
        'LAGGINGS
        'USER SELECTED FORCE FIELD: Y usefull from -Infinity to +Infinity (nd-1) and (nd-1)-1
        'H usefull from (nd-1)-1 and (nd-1)
        'in ogni lagging possiamo selezionare un campo per le forze orizzontali
        'PRESSIONI ORIZZONTALI AGENTI CONTRO LA PARATIA AD OGNI MODULO RIMASTO  LIBERO MAGGIORE DI 6"
        MyW.LagPressure(MyN) = 0
        'DIREZIONE CRITICA
        PMAX = 0
        If ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y > ST.SurfaceR(0).Y Then
            DR_Side = -1
            YL = ST.SurfaceR(0).Y
        ElseIf ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y < ST.SurfaceR(0).Y Then
            DR_Side = 1
            YL = ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y
        Else
            DR_Side = 0
            GoTo GoForwardLaggingPressures
        End If
        'determino la variazione l'heigt criticale agente sul muro e il max delta on of the pressure

        If DR_Side = -1 Then

            For j = 0 To MyWL.Nd
                If MyWL.EL(j) < YL Then Exit For
                ' Nodes below the element's Bottom end the scan and nodes above its Top are
                ' skipped, so only the element's own height counts.
                If MyWL.EL(j) < MyW.Bottom Then Exit For
                If MyWL.EL(j) > MyW.Top Then Continue For
                temp_value = Math.Min(0.6 * MyWL.SpLI(j).R(MyN), Qlimit) + 0.6 * MyWL.EQI(j, MyN) + MyWL.QpresI(j, MyN) + MyWL.WpresL(j, MyN) - MyWL.WpresR(j, MyN)
                PMAX = Math.Max(temp_value, PMAX)
            Next
        End If
        If DR_Side = 1 Then
            For j = 0 To MyWL.Nd
                If MyWL.EL(j) < YL Then Exit For
                If MyWL.EL(j) < MyW.Bottom Then Exit For
                If MyWL.EL(j) > MyW.Top Then Continue For
                temp_value = Math.Min(0.6 * MyWL.SpRI(j).R(MyN), Qlimit) - 0.6 * MyWL.EQI(j, MyN) - MyWL.QpresI(j, MyN) + MyWL.WpresR(j, MyN) - MyWL.WpresL(j, MyN)
                PMAX = Math.Max(temp_value, PMAX)
            Next
        End If
GoForwardLaggingPressures:        'hereby we already have the Pmax
        PMAX = Math.Abs(PMAX)
        MyW.LagPressure(MyN) = PMAX

    End Sub


    Public Sub Lagging_FindDesignMomentShearWallElement(ByRef MyWE As NORNETO.WallElement, ByRef MyW As Wall, ByRef MyN As Integer, ByRef TS() As TimberLagging, ByRef CS() As ConcreteLagging, ByRef MyI As MODprojectInfo.ProjectInformation, ByVal DR_Side As Integer)
        Dim L, Mss, Vss, sinus_pressureAngle, Pss As Double
        L = Lagging_FindClearSpan(MyW, TS(MyW.LagIndex_Timber), CS(MyW.LagIndex_Conc), MyI)
        ' Unlike the wall, the element stores its span per stage.
        MyWE.LagSpan(MyN) = L
        If MyW.LagType = 1 Then
            sinus_pressureAngle = CS(MyW.LagIndex_Conc).ArchAngle * Math.PI / 180
        Else
            sinus_pressureAngle = 0
        End If
        Mss = MyWE.LagPressure(MyN) * L ^ 2 / 8
        If Not sinus_pressureAngle = 0 Then
            Pss = MyWE.LagPressure(MyN) * L / 2 * Math.Sin(sinus_pressureAngle)
            If DR_Side = 1 Then Pss = -Pss
        End If
        Vss = MyWE.LagPressure(MyN) * L / 2 * Math.Cos(sinus_pressureAngle)
        ' salviamo i valori solo se sono nulli come potrebbe succedere eseguendo un recall
        MyWE.LagP(MyN) = Pss
        MyWE.LagM(MyN) = Mss
        MyWE.LagV(MyN) = Vss
    End Sub

#End Region
End Module
