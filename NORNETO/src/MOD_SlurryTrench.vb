''' <summary>
''' Runs the slurry trench panel stability analysis. Each SlurryCombination holds the inputs for one
''' trench panel, splits the trench depth into equal elevation steps, and for every step searches
''' wedge angles for the lowest factor of safety. AnalyzeTrenchStabilityT drives a batch in a fixed
''' order: it sets depth and step count from the design section's first wall, calls
''' SetTrenchElevations to size every per-step array, then runs either the closed-form wedge
''' (PanelStability) or the slice-based variant (PanelStabilitySlopeSolution). Results stay in the
''' per-step arrays and in text rows that the table, print and draw routines read later.
''' Combinations round-trip as delimited text through ToString/FromString, which must keep identical
''' field order, and the module-level SLcomb array is the shared store the analysis writes into.
''' </summary>
Module MOD_SlurryTrench
    Public EnableTrench As Boolean = False
    Public EnableOnlyTrench As Boolean = True
    ''' <summary>
    ''' Sets every stage of the section to the conventional non-spring model with at-rest pressure
    ''' as the only resisting option, and turns off structural design, so the section is run for the
    ''' trench alone. If the section has no stages the loop body never runs and
    ''' DoNotPerformStructuralDesign is left as it was.
    ''' </summary>
    Public Sub SetAnalysisSettingsForTrenchOnly(ByRef DS As MOD_DesignSections.DesignSection)
        For ib = 0 To DS.Stages.GetUpperBound(0)
            DS.Stages(ib).UseConventional = True
            DS.Stages(ib).UseSprings = False
            DS.Stages(ib).Resist_Ko = True
            DS.Stages(ib).Resist_Kp = False
            DS.Stages(ib).Resist_KpMult = False
            DS.DoNotPerformStructuralDesign = True
        Next
    End Sub
    ''' <summary>
    ''' One trench panel case: geometry, slurry and parameter-variation inputs, plus per-division
    ''' result arrays filled by the stability routines. Several members read the instance's own
    ''' fields (DSindex, X, Top, EL, Ls, q, Windex), while others take the combination as an
    ''' argument; the shown callers pass the instance itself, so both views refer to the same
    ''' object.
    ''' </summary>
    Public Class SlurryCombination
        Public name As String 'Name of the combination
        ''' <summary>
        ''' Count of equal depth steps between the ground surface and the trench bottom.
        ''' SetTrenchElevations sizes every per-division array to nD + 1 entries, and
        ''' AnalyzeTrenchStabilityT recomputes it as Dtrench / MyMesh before each run.
        ''' </summary>
        Public nD As Integer = 25 'Number of panels
        Public IsActive As Boolean
        ''' <summary>
        ''' Design section index; AnalyzeTrenchStabilityT uses it to choose the section whose first
        ''' wall fixes the trench depth and whose boring supplies the soil layers, and
        ''' BelongsToDSandStage compares it with MyStage to decide whether to draw.
        ''' </summary>
        Public DSindex As Integer
        Public MyStage As Integer
        ''' <summary>
        ''' Wall index inside the section; SetTrenchElevations copies that wall's X and Y into the
        ''' centerline, and the slice builders receive it as well.
        ''' </summary>
        Public Windex As Integer
        ''' <summary>
        ''' Thickness of one depth step. A value of 0 is replaced by 1 before analysis; for example
        ''' Dtrench 15 with MyMesh 0.25 gives nD = 60.
        ''' </summary>
        Public MyMesh As Double
        Public MyColor As Color

        ''' <summary>
        ''' Elevation used by the slice-based solution as the search centre height and as the level
        ''' from which the slurry depth is subtracted to locate the slurry surface.
        ''' </summary>
        Public Top As Double
        Public SlurryEL As Double 'Elevation of the top of the slurry column
        Public WaterEL As Double 'Elevation of the water table
        ''' <summary>
        ''' Horizontal position copied from the selected wall; wedge widths are measured from here
        ''' toward decreasing X when the surcharge model is used.
        ''' </summary>
        Public X As Double 'Centerline location
        ''' <summary>
        ''' Station along the trench; slice surcharge is integrated over Y − Ls/2 to Y + Ls/2.
        ''' </summary>
        Public Y As Double 'Centerline station

        ''' <summary>
        ''' Set True after an analysis pass finishes and False when it throws, so readers of the
        ''' result arrays can tell whether they are current.
        ''' </summary>
        Public SLcombIsCalculated As Boolean = False
        ''' <summary>
        ''' Only read when UseVerticalSlices is on; then each slice adds a slurry-minus-water term
        ''' to the base friction.
        ''' </summary>
        Public IncludeFluidFriction As Boolean = False
        ''' <summary>
        ''' Printed and serialized only; the stability routines take the boring from the design
        ''' section's BoringIndex instead.
        ''' </summary>
        Public BoringN As Integer 'boring number used to simulate this combination
        ''' <summary>
        ''' The sv fields shift the inputs for sensitivity runs: svf (degrees) and svc add to
        ''' friction angle and cohesion, svG to soil unit weight, svW is subtracted from the water
        ''' elevation, svGSL adds to slurry unit weight and svDslurry to slurry depth. In the wedge
        ''' sums svf, svc and svG apply only to soils whose UseInVariation flag is set.
        ''' </summary>
        Public svf As Double 'variation on phi
        Public svc As Double 'variation on c
        Public svW As Double 'variation on water table depth
        Public svG As Double 'variation on soil gSoil
        Public svGSL As Double 'variation on gSL
        Public svDslurry As Double 'variation on slurryDEPTH
        ''' <summary>
        ''' Overwritten from the wall length at the start of every analysis run, so a value typed
        ''' here only matters until the next run.
        ''' </summary>
        Public Dtrench As Double 'trench depth
        ''' <summary>
        ''' Depth of the slurry surface below the ground surface. The slurry force is zero for bases
        ''' at or above it, and a negative value, meaning slurry above the surface, switches to a
        ''' separate force expression.
        ''' </summary>
        Public Dslurry As Double
        ''' <summary>
        ''' Slurry unit weight before conversion; the analysis multiplies (Gsl + svGSL) by the
        ''' project's ConvG.
        ''' </summary>
        Public Gsl As Double
        Public SideCRed As Double 'reduction on Cside
        Public q As Double 'surcharge value
        Public Qindex As Integer 'number used for patterns if any
        Public UseCustomQ As Boolean
        ''' <summary>
        ''' Panel length. Every force is multiplied by it, and it also sets the depth band used for
        ''' the stress cap and for the side surcharge terms.
        ''' </summary>
        Public Ls As Double 'Length of the panels
        Public W As Double
        Public ApplyCreductionToBase As Boolean
        Public GelStrength As Double
        Public UseIncreaseInC_Gel As Boolean
        ''' <summary>
        ''' When set, every base after the second starts its angle search in a window around the
        ''' critical angles of the previous base instead of the full range.
        ''' </summary>
        Public IntelligentSearch As Boolean

        ''' <summary>
        ''' Degrees subtracted from and added to the previous critical angles to form that window.
        ''' </summary>
        Public StartAminus As Double
        Public StartAplus As Double
        ''' <summary>
        ''' Switches the 2D factor of safety from the base-only wedge value to slurry force divided
        ''' by the Rankine active force plus water and surcharge.
        ''' </summary>
        Public UseActive2D As Boolean
        ''' <summary>
        ''' With UseActive2D, removes the water force from the denominator and subtracts it from the
        ''' slurry force in the numerator.
        ''' </summary>
        Public UseFSNoWater As Boolean = False
        ''' <summary>
        ''' Replaces the base friction term with a sum over slices of friction on each slice's base.
        ''' </summary>
        Public UseVerticalSlices As Boolean = False
        ''' <summary>
        ''' Percentage reduction of side cohesion: the factor is 1 − Cred/100, so 33.3 gives 0.667.
        ''' ApplyCreductionToBase applies the same factor to base cohesion.
        ''' </summary>
        Public Cred As Double
        Public Print2D_Detailed As Boolean = True
        Public Print3D_Detailed As Boolean = True
        Public PrintFS_Enlarged As Boolean = True
        Public PrintTH_Enlarged As Boolean = True

        ''' <summary>
        ''' Elevations of the division boundaries: EL(0) is the ground surface at X and EL(nD) the
        ''' trench bottom, equally spaced between them.
        ''' </summary>
        Public EL() As Double
        Public cCalc() As Double
        Public dPerm() As Double
        ''' <summary>
        ''' Lowest 3D factor of safety over the searched angles for the wedge whose base lies at
        ''' EL(i). Entries start at 1000, so an untouched entry reads as 1000.
        ''' </summary>
        Public FSpanel() As Double
        ''' <summary>
        ''' 2D counterpart of FSpanel: base resistance only, or the Ka-based ratio when UseActive2D
        ''' is set.
        ''' </summary>
        Public FSsimpleWedge() As Double
        ''' <summary>
        ''' Critical wedge angle in degrees from vertical, so the wedge's top width equals depth ×
        ''' tan(angle). ThetaPanel2 holds the angle that gave the lowest 2D value.
        ''' </summary>
        Public ThetaPanel() As Double
        Public ThetaPanel2() As Double '(for the 2D solution using Ka)

        ''' <summary>
        ''' Text blocks with one comma-separated row per division, separated by CRLF and preceded by
        ''' a blank line.
        ''' </summary>
        Public Results2D As String
        Public Results3D As String

        'these are for the current displayed trench combination
        Public MyTc() As Double
        ''' <summary>
        ''' Force components of the critical 3D wedge, stored whenever a lower FS is found. In
        ''' PanelStability MyCf is base cohesion, MyFXreq the base shear required for balance, MyPf
        ''' the slurry force, MyPub the water force on the base, MyQn the base normal force, MyTres
        ''' the total resistance and MyTw the base friction. The slice solution fills the same slots
        ''' with its own integrals.
        ''' </summary>
        Public MyCf() As Double
        Public MyTq() As Double
        Public MyTw() As Double
        Public MyQn() As Double
        Public MyPf() As Double
        Public MyPub() As Double
        Public MyTres() As Double
        Public MyFXreq() As Double

        ''' <summary>
        ''' 2D forces per unit panel length: cumulative Rankine active force, wall surcharge, water,
        ''' and the resisting slurry force.
        ''' </summary>
        Public MyFactive2D() As Double
        Public MyFsurcharge2D() As Double
        Public MyFres2D() As Double
        Public MyFwater2D() As Double

        ''' <summary>
        ''' Gives a fresh instance one-unit width, 5-unit panel length, a 0.25 mesh and black
        ''' drawing colour before reset or loading overrides them.
        ''' </summary>
        Sub New()
            Me.W = 1
            Me.Top = 0
            Me.Ls = 5
            Me.MyMesh = 0.25
            Me.MyColor = Color.Black
        End Sub
        ''' <summary>
        ''' Restores unit-system defaults (system 1 gets one set, 2 and above another; any other
        ''' value keeps depth, slurry and size as they were), resets the module count nSlurryCombs
        ''' to 0, and rebuilds elevations. It uses this instance's nD, so SL.Windex must index an
        ''' existing wall in DS.
        ''' </summary>
        Public Sub ResetSlurryCombination(ByRef SL As SlurryCombination, ByRef DS As MOD_DesignSections.DesignSection, ByRef MyStage As Integer)
            Dim i As Integer
            nSlurryCombs = 0
            Select Case MODprojectInfo.GeneralInfo.UnitSystem
                Case 1
                    SL.Dtrench = 50
                    SL.Dslurry = 2
                    SL.Gsl = 70
                    SL.Ls = 18
                    SL.W = 3
                Case Is >= 2
                    SL.Dtrench = 15
                    SL.Dslurry = 0.6
                    SL.Gsl = 11.2
                    SL.Ls = 5
                    SL.W = 1
            End Select
            SL.IsActive = True
            SL.BoringN = 1
            SL.svc = 0
            SL.SideCRed = 33.3
            SL.svf = 0
            SL.svG = 0
            SL.svGSL = 0
            SL.svW = 0
            SL.q = 0
            SL.Cred = 33.3
            SL.Qindex = 0
            SL.UseCustomQ = False
            SL.UseActive2D = False
            SL.IntelligentSearch = True
            SL.StartAminus = 8
            SL.StartAplus = 10
            SL.ApplyCreductionToBase = False
            ' Passes 0 for MyN and this instance's nD (25 unless changed) as the step count.
            Call SetTrenchElevations(SL, 0, nD, DS, MyStage)
        End Sub
        ''' <summary>
        ''' Re-dimensions every per-division array to nDIV + 1 zeroed entries, which discards
        ''' earlier results, takes the centerline from the chosen wall, then spaces elevations
        ''' evenly. Example: surface 100, Dtrench 15, nDIV 60 gives a 0.25 step, so EL(1) = 99.75
        ''' and EL(60) = 85.
        ''' </summary>
        Public Sub SetTrenchElevations(ByRef MyComb As SlurryCombination, ByVal MyN As Integer, ByVal nDIV As Integer, ByRef DS As MOD_DesignSections.DesignSection, ByRef MyStage As Integer)
            Dim i As Integer
            Dim deltaDEPTH As Double
            MyComb.X = DS.MyWall(MyComb.Windex).X
            MyComb.Y = DS.MyWall(MyComb.Windex).Y
            ReDim MyComb.EL(nDIV)
            ReDim MyComb.FSpanel(nDIV)
            ReDim MyComb.FSsimpleWedge(nDIV)
            ReDim MyComb.ThetaPanel(nDIV)
            ReDim MyComb.ThetaPanel2(nDIV)

            ReDim MyComb.MyTc(nDIV)
            ReDim MyComb.MyCf(nDIV)
            ReDim MyComb.MyTq(nDIV)
            ReDim MyComb.MyTw(nDIV)
            ReDim MyComb.MyQn(nDIV)
            ReDim MyComb.MyPf(nDIV)
            ReDim MyComb.MyPub(nDIV)
            ReDim MyComb.MyFXreq(nDIV)
            ReDim MyComb.MyTres(nDIV)

            ReDim MyComb.MyFactive2D(nDIV)
            ReDim MyComb.MyFsurcharge2D(nDIV)
            ReDim MyComb.MyFres2D(nDIV)
            ReDim MyComb.MyFwater2D(nDIV)
            ' Ground surface at the centerline for the given stage becomes the top of the trench.
            MyComb.EL(0) = Y_SurfaceGeneral(MyStage, MyComb.X, DS)
            MyComb.EL(nDIV) = MyComb.EL(0) - MyComb.Dtrench
            deltaDEPTH = (MyComb.EL(0) - MyComb.EL(nDIV)) / nDIV
            ' Only interior points are filled here because both ends were set directly above.
            For i = 1 To nDIV - 1
                MyComb.EL(i) = MyComb.EL(0) - deltaDEPTH * i
            Next
        End Sub
        ''' <summary>
        ''' Copies the input settings and calculated flag field by field. Name, the four print
        ''' flags, the per-division arrays and the result strings are not copied, so a fresh target
        ''' has no elevation or result arrays until SetTrenchElevations runs.
        ''' </summary>
        Public Sub Copy(ByRef S1 As SlurryCombination, ByRef S2 As SlurryCombination)
            S2.nD = S1.nD
            S2.IsActive = S1.IsActive
            S2.DSindex = S1.DSindex
            S2.MyStage = S1.MyStage
            S2.Windex = S1.Windex
            S2.MyMesh = S1.MyMesh
            S2.Top = S1.Top
            S2.SlurryEL = S1.SlurryEL
            S2.WaterEL = S1.WaterEL
            S2.X = S1.X
            S2.Y = S1.Y
            S2.SLcombIsCalculated = S1.SLcombIsCalculated
            S2.IncludeFluidFriction = S1.IncludeFluidFriction
            S2.BoringN = S1.BoringN
            S2.svf = S1.svf
            S2.svc = S1.svc
            S2.svW = S1.svW
            S2.svG = S1.svG
            S2.svGSL = S1.svGSL
            S2.svDslurry = S1.svDslurry
            S2.Dtrench = S1.Dtrench
            S2.Dslurry = S1.Dslurry
            S2.Gsl = S1.Gsl
            S2.SideCRed = S1.SideCRed
            S2.q = S1.q
            S2.Qindex = S1.Qindex
            S2.UseCustomQ = S1.UseCustomQ
            S2.Ls = S1.Ls
            S2.W = S1.W
            S2.GelStrength = S1.GelStrength
            S2.UseIncreaseInC_Gel = S1.UseIncreaseInC_Gel
            S2.Cred = S1.Cred
            S2.IntelligentSearch = S1.IntelligentSearch
            S2.StartAminus = S1.StartAminus
            S2.StartAplus = S1.StartAplus
            S2.UseActive2D = S1.UseActive2D
            S2.UseFSNoWater = S1.UseFSNoWater
            S2.UseVerticalSlices = S1.UseVerticalSlices
            S2.MyColor = S1.MyColor
            S2.ApplyCreductionToBase = S1.ApplyCreductionToBase

        End Sub
        ''' <summary>
        ''' Array copy: Nothing gives Nothing; otherwise each entry is a new instance filled by the
        ''' scalar Copy, so later edits to S2 entries do not touch S1's scalar fields.
        ''' </summary>
        Public Sub Copy(ByVal S1() As SlurryCombination, ByRef S2() As SlurryCombination)
            Dim i As Integer
            If S1 Is Nothing Then
                S2 = Nothing
            Else
                ReDim S2(S1.GetUpperBound(0))
                For i = 0 To S1.GetUpperBound(0)
                    S2(i) = New SlurryCombination
                    S1(i).Copy(S1(i), S2(i))
                Next
            End If

        End Sub
        ''' <summary>
        ''' Writes one record with fields joined by DIVS and ended by vbNewLine. FromString reads
        ''' fields by position, so any change to order or count here must be mirrored there.
        ''' ApplyCreductionToBase is written only when MyVER ≥ 9.058, so older-version records have
        ''' one field fewer.
        ''' </summary>
        Public Overloads Function ToString(ByRef DIVS As String, ByRef MyVER As Double) As String
            Dim nc As String
            ' An empty name becomes a single space, which also changes the stored name, so the
            ' first field is never empty.
            If Me.name = "" Then Me.name = " "
            nc = nc & name & DIVS
            nc = nc & nD & DIVS
            nc = nc & Me.IsActive & DIVS
            nc = nc & Me.DSindex & DIVS
            nc = nc & Me.MyStage & DIVS
            nc = nc & Me.Windex & DIVS
            nc = nc & Me.MyMesh & DIVS
            nc = nc & Me.Top & DIVS
            nc = nc & Me.SlurryEL & DIVS
            nc = nc & Me.WaterEL & DIVS
            nc = nc & Me.X & DIVS
            nc = nc & Me.Y & DIVS
            nc = nc & Me.SLcombIsCalculated & DIVS
            nc = nc & Me.IncludeFluidFriction & DIVS
            nc = nc & Me.BoringN & DIVS
            nc = nc & Me.svf & DIVS
            nc = nc & Me.svc & DIVS
            nc = nc & Me.svW & DIVS
            nc = nc & Me.svG & DIVS
            nc = nc & Me.svGSL & DIVS
            nc = nc & Me.svDslurry & DIVS
            nc = nc & Me.Dtrench & DIVS
            nc = nc & Me.Dslurry & DIVS
            nc = nc & Me.Gsl & DIVS
            nc = nc & Me.SideCRed & DIVS
            nc = nc & Me.q & DIVS
            nc = nc & Me.Qindex & DIVS
            nc = nc & Me.UseCustomQ & DIVS
            nc = nc & Me.Ls & DIVS
            nc = nc & Me.W & DIVS
            nc = nc & Me.GelStrength & DIVS
            nc = nc & Me.UseIncreaseInC_Gel & DIVS
            nc = nc & Me.IntelligentSearch & DIVS
            nc = nc & Me.StartAminus & DIVS
            nc = nc & Me.StartAplus & DIVS
            nc = nc & Me.UseActive2D & DIVS
            nc = nc & Me.UseFSNoWater & DIVS
            nc = nc & Me.UseVerticalSlices & DIVS
            nc = nc & Me.Cred & DIVS
            ' The colour is stored as its ARGB integer and rebuilt with Color.FromArgb on load.
            nc = nc & Me.MyColor.ToArgb & DIVS
            If MyVER >= 9.058 Then nc = nc & Me.ApplyCreductionToBase & DIVS
            nc = nc & Me.Print2D_Detailed & DIVS
            nc = nc & Me.Print3D_Detailed & DIVS
            nc = nc & Me.PrintFS_Enlarged & DIVS
            ' The last field ends with the line break instead of DIVS, which FromString expects
            ' when it reads PrintTH_Enlarged.
            nc = nc & Me.PrintTH_Enlarged & vbNewLine

            Return nc
        End Function
        ''' <summary>
        ''' Reads a record in exactly the order ToString writes it. Each text value is converted
        ''' implicitly to the field's type, and the last field is read up to vbNewLine rather than
        ''' D. Passing a MyVER on the other side of 9.058 from the one used when writing shifts
        ''' every later field by one.
        ''' </summary>
        Public Overloads Function FromString(ByRef nC As String, ByRef nF As Integer, ByRef D As String, ByRef MyVER As Double) As String
            Dim i, m As Integer
            Dim msg As String
            Me.name = GetTextToCharNew(nC, nF, D)
            Me.nD = GetTextToCharNew(nC, nF, D)
            Me.IsActive = GetTextToCharNew(nC, nF, D)
            Me.DSindex = GetTextToCharNew(nC, nF, D)
            Me.MyStage = GetTextToCharNew(nC, nF, D)
            Me.Windex = GetTextToCharNew(nC, nF, D)
            Me.MyMesh = GetTextToCharNew(nC, nF, D)
            Me.Top = GetTextToCharNew(nC, nF, D)
            Me.SlurryEL = GetTextToCharNew(nC, nF, D)
            Me.WaterEL = GetTextToCharNew(nC, nF, D)
            Me.X = GetTextToCharNew(nC, nF, D)
            Me.Y = GetTextToCharNew(nC, nF, D)
            Me.SLcombIsCalculated = GetTextToCharNew(nC, nF, D)
            Me.IncludeFluidFriction = GetTextToCharNew(nC, nF, D)
            Me.BoringN = GetTextToCharNew(nC, nF, D)
            Me.svf = GetTextToCharNew(nC, nF, D)
            Me.svc = GetTextToCharNew(nC, nF, D)
            Me.svW = GetTextToCharNew(nC, nF, D)
            Me.svG = GetTextToCharNew(nC, nF, D)
            Me.svGSL = GetTextToCharNew(nC, nF, D)
            Me.svDslurry = GetTextToCharNew(nC, nF, D)
            Me.Dtrench = GetTextToCharNew(nC, nF, D)
            Me.Dslurry = GetTextToCharNew(nC, nF, D)
            Me.Gsl = GetTextToCharNew(nC, nF, D)
            Me.SideCRed = GetTextToCharNew(nC, nF, D)
            Me.q = GetTextToCharNew(nC, nF, D)
            Me.Qindex = GetTextToCharNew(nC, nF, D)
            Me.UseCustomQ = GetTextToCharNew(nC, nF, D)
            Me.Ls = GetTextToCharNew(nC, nF, D)
            Me.W = GetTextToCharNew(nC, nF, D)
            Me.GelStrength = GetTextToCharNew(nC, nF, D)
            Me.UseIncreaseInC_Gel = GetTextToCharNew(nC, nF, D)
            Me.IntelligentSearch = GetTextToCharNew(nC, nF, D)
            Me.StartAminus = GetTextToCharNew(nC, nF, D)
            Me.StartAplus = GetTextToCharNew(nC, nF, D)
            Me.UseActive2D = GetTextToCharNew(nC, nF, D)
            Me.UseFSNoWater = GetTextToCharNew(nC, nF, D)
            Me.UseVerticalSlices = GetTextToCharNew(nC, nF, D)
            Me.Cred = GetTextToCharNew(nC, nF, D)
            Me.MyColor = Color.Black
            ' The colour arrives as an integer and goes through Color.FromArgb, overriding the
            ' black default set just above.
            i = GetTextToCharNew(nC, nF, D)
            Me.MyColor = Color.FromArgb(i)
            ' Records older than 9.058 carry no base-reduction field, so the flag defaults to
            ' False.
            If MyVER >= 9.058 Then
                Me.ApplyCreductionToBase = GetTextToCharNew(nC, nF, D)
            Else
                Me.ApplyCreductionToBase = False
            End If
            Me.Print2D_Detailed = GetTextToCharNew(nC, nF, D)
            Me.Print3D_Detailed = GetTextToCharNew(nC, nF, D)
            Me.PrintFS_Enlarged = GetTextToCharNew(nC, nF, D)
            Me.PrintTH_Enlarged = GetTextToCharNew(nC, nF, vbNewLine)
            Return msg
        End Function
        ''' <summary>
        ''' Layout: a start marker line, a line with the upper bound (−1 for Nothing; three
        ''' combinations write 2), then for each combination a "* Trench combination i" label line
        ''' followed by its record, and finally an end marker. OpenCombsFromString consumes exactly
        ''' this sequence.
        ''' </summary>
        Public Function SaveCombsToString(ByRef S() As SlurryCombination, ByRef MyVER As Double, ByRef DIVS As String) As String
            Dim i, n As Integer
            Dim nc As String
            nc = nc & "* START SLURRY TRENCH STABILITY ANALYSIS FS" & vbCrLf

            ' A Nothing array is written as −1 so the reader can restore Nothing.
            If S Is Nothing Then
                n = -1
                nc = nc & n & vbCrLf

            Else
                n = S.GetUpperBound(0)
                nc = nc & n & vbCrLf
                For i = 0 To S.GetUpperBound(0)
                    nc = nc & "* Trench combination " & i & vbCrLf
                    nc = nc & S(i).ToString(DIVS, MyVER)
                Next
            End If
            nc = nc & "* END START SLURRY TRENCH STABILITY ANALYSIS FS" & vbCrLf
            Return nc
        End Function
        ''' <summary>
        ''' Mirror of SaveCombsToString. It discards the start marker, reads the upper bound, reads
        ''' each label line and then the record, and finally consumes the end marker so the read
        ''' position is left after the section.
        ''' </summary>
        Public Sub OpenCombsFromString(ByRef nC As String, ByRef nF As String, ByRef S() As SlurryCombination, ByRef MyVER As Double, ByRef DIVS As String)
            Dim a As String
            Dim i, n As Integer
            ' The first read drops the start marker; the second returns the upper-bound line.
            a = GetTextToCharNew(nC, nF, vbCrLf)
            a = GetTextToCharNew(nC, nF, vbCrLf)
            ' Text to Integer conversion; −1 (no combinations) takes the Else branch and clears S.
            n = a
            If n >= 0 Then
                ReDim S(n)
                For i = 0 To n
                    ' Skips the "* Trench combination i" label before the record itself.
                    a = GetTextToCharNew(nC, nF, vbCrLf)
                    S(i) = New SlurryCombination
                    S(i).FromString(nC, nF, DIVS, MyVER)
                Next
            Else

                S = Nothing
            End If
            ' Consumes the end marker line.
            a = GetTextToCharNew(nC, nF, vbCrLf)
        End Sub
        ''' <summary>
        ''' Analyses each combination in turn. Inputs come from SL(i), but results are written into
        ''' the module-level SLcomb(i), so SL must be SLcomb or aligned with it index by index. A
        ''' failure in one combination is reported and the loop continues with the next.
        ''' </summary>
        Public Sub AnalyzeTrenchStabilityT(ByRef SL() As SlurryCombination, ByRef DS() As MOD_DesignSections.DesignSection)
            Dim i As Integer
            Dim MyB As Boring
            Dim tempUserCode As MOD_SoilCodes.General_SoilCode
            MOD_SoilCodes.Reset_SoilCode(tempUserCode)
            For i = 0 To SL.GetUpperBound(0)
                ' PanelStability appends rows to these strings, so they are reset first to hold
                ' only this run's output.
                SLcomb(i).Results2D = " "
                SLcomb(i).Results3D = " "
                Try
                    ' Avoids dividing by zero in the step count below.
                    If SL(i).MyMesh = 0 Then SL(i).MyMesh = 1
                    ' Trench depth always follows the length of the section's first wall.
                    SL(i).Dtrench = DS(SL(i).DSindex).MyWall(0).L
                    ' Assigning to an Integer rounds: 15 / 0.25 = 60, and 10 / 0.3 = 33.33 becomes
                    ' 33.
                    SL(i).nD = (SL(i).Dtrench / SL(i).MyMesh)
                    SL(i).SetTrenchElevations(SL(i), i, SL(i).nD, DS(SL(i).DSindex), SL(i).MyStage)
                    ' Sections without custom line mode use the closed-form wedge; the others use
                    ' the slice-based solution, which also needs the soil list and a user code.
                    If DS(SL(i).DSindex).UseCustomLineMode = False Then
                        Call PanelStability(SLcomb(i), SLcomb(i).Results2D, SLcomb(i).Results3D, SL(i).MyStage, DS(SL(i).DSindex), Borings(DS(SL(i).DSindex).BoringIndex))
                    Else
                        Call PanelStabilitySlopeSolution(SLcomb(i), SLcomb(i).Results2D, SLcomb(i).Results3D, SL(i).MyStage, DS(SL(i).DSindex), Borings(DS(SL(i).DSindex).BoringIndex), Soils, tempUserCode)
                    End If
                    SLcomb(i).SLcombIsCalculated = True
                Catch ex As Exception
                    SLcomb(i).SLcombIsCalculated = False
                    MsgBox(ex.ToString)
                End Try
            Next
        End Sub
        ''' <summary>
        ''' For each division boundary taken as the base of a triangular soil wedge behind the
        ''' trench face, searches integer angles from vertical for the minimum factor of safety.
        ''' Each angle balances wedge weight, surcharge and water uplift against the slurry force,
        ''' solves for base normal and shear, and divides resistance by required shear. The 3D value
        ''' adds cohesion, friction and surcharge on both end faces; the 2D value keeps base terms
        ''' only. Arrays must already be sized for nD, and RS2D/RS3D are appended to.
        ''' </summary>
        Public Sub PanelStability(ByRef MySLcomb As SlurryCombination, ByRef RS2D As String, ByRef RS3D As String, ByRef MyStage1 As Integer, ByRef DS As MOD_DesignSections.DesignSection, ByRef MyB As Boring)
            Dim SC As Boolean = True
            Dim tempUserCode As New MOD_SoilCodes.General_SoilCode
            ReDim tempUserCode.S(0)
            MOD_SoilCodes.Reset_SoilCode(tempUserCode)
            Dim cP, dF As Double
            Dim i, ubottomTab, NsubSection, uwlef, ThetaA As Integer
            Dim UsedLayer As Integer
            Dim Ztopvarwater, deltaFr, gAct As Double
            Dim PFk, Ubase, Pwh, Uact As Double
            Dim DeltaY1, DELTAy As Double
            Dim Wyup, wYinf, CohLower, FricLower, Active2dINDV As Double
            Dim F As Long
            Dim TresSum, Eipunto1, WsideMax, BoringstockL As Double
            Dim Active2d, Qwall, DENswNONE, FSdenNONE, Pw, gP As Double
            Dim Qsurf, Numerador, Denominador, Usottobottom, Rinf, FscombSL, CurrentFnone, SFsurcombSL, Mycurrent, FWinf, DeltaQ1, Mysign As Double
            Dim CredFactor As Double
            Dim deltaT As Double
            Dim PFsurf, PFinf, PKsurf, PKinf As Double
            Call ModMain.Return_TempUserCode(MyStage, DS, 0, tempUserCode)
            ' Slurry unit weight includes its variation before conversion, so svGSL is in input
            ' units.
            Dim Gslurry As Double = (MySLcomb.Gsl + MySLcomb.svGSL) * DS.ProjectInfo.ConvG
            Dim Lpanel As Double = MySLcomb.Ls
            Dim MyBoringN As Integer = MySLcomb.BoringN
            ' A positive svW lowers the water table by that amount.
            Dim Uwater As Double = MODwater.Water_EL(MyStage1, MySLcomb.X, DS, 0)
            Uwater = Uwater - MySLcomb.svW
            Dim nDiv As Integer = MySLcomb.nD
            Dim MyUsedLayer As Integer = 0
            Dim gWater As Double = DS.Water(0).g * DS.ProjectInfo.ConvG
            Dim qStart As Double = MySLcomb.q
            Dim Qbuffer As Double = 0
            Dim Q2 As Double = 0
            Dim SelectCustomQ As Boolean = MySLcomb.UseCustomQ
            Dim AvoidQuickSandInX As Boolean = True
            Dim WsideSLURRY(nDiv) As Double
            Dim WsideTOTAL(nDiv) As Double
            Dim Wbase(nDiv) As Double
            Dim RT(nDiv) As Double
            Dim Qact(nDiv) As Double
            Dim Ycut(MyB.Nlayers) As Double
            Dim Uc(MyB.Nlayers) As Double
            Active2d = 0
            Dim PFwater(nDiv) As Double
            Dim DslurryTrue As Double = MySLcomb.Dslurry + MySLcomb.svDslurry
            Dim UseVslices As Boolean = MySLcomb.UseVerticalSlices
            Dim IncludeShear As Boolean = MySLcomb.IncludeFluidFriction
            Dim FreeWater As Double = 0
            Dim JumpAct(nDiv) As Double
            Dim cPerm(nDiv) As Double
            Dim GraphP As New Font("Times New Roman", 8)
            Dim Brush1 As New SolidBrush(Color.Black)
            Dim RES2D As String = ""
            Dim VarLayer As Integer = 0
            ' Reported forces are divided by 1000 except in unit system 2, where they are reported
            ' as computed.
            Dim PressureDivider As Double = 1000.0#
            If MODprojectInfo.GeneralInfo.UnitSystem = 2 Then PressureDivider = 1
            Dim AngleMin As Double = 1
            Dim Anglemax As Double = 55
            Dim Amminus As Double = MySLcomb.StartAminus
            Dim Amplus As Double = MySLcomb.StartAplus
            ' For example Cred 33.3 gives 0.667 of the cohesion on the end faces.
            CredFactor = 1.0# - MySLcomb.Cred / 100
            Mysign = 1

            ' Sentinel values so divisions that receive no result still read as very stable, at 45
            ' degrees.
            For i = 0 To nDiv
                MySLcomb.FSsimpleWedge(i) = 1000.0#
                MySLcomb.FSpanel(i) = 1000.0#
                MySLcomb.ThetaPanel(i) = 45
                MySLcomb.ThetaPanel2(i) = 45
            Next
            ' Depth of the water table below the boring's top elevation, negative when water
            ' stands above it. Later compared with DeltaY1 to decide whether a wedge base is
            ' submerged.
            DELTAy = MyB.EL(1) - Uwater
            'CUT elevations
            ubottomTab = MyB.Nlayers
            ' Precomputes per layer Ycut = 1 − sinφ and the Rankine coefficient Uc = (1 − sinφ)/(1
            ' + sinφ). For φ = 30 these are 0.5 and 0.333. Undrained clays use φ = 0, which gives
            ' 1 for both.
            For i = 1 To MyB.Nlayers
                'NOTE: NO variation of phi water layers
                Mysign = 1
                MyUsedLayer = 0
                If Soils(MyB.Layers(i)).UseInVariation = True Then MyUsedLayer = 1
                deltaFr = Soils(MyB.Layers(i)).FR
                If Soils(MyB.Layers(i)).IsClay = True Then
                    Select Case DS.Stages(MyStage1).UndrainedAnalysis
                        Case 0
                        Case 1
                            deltaFr = 0
                        Case 2
                            If Soils(MyB.Layers(i)).IsDrained = False Then deltaFr = 0
                    End Select
                End If
                ' If adding svf (for a layer in variation) would make the angle negative, the
                ' variation is dropped: φ 30 with svf −35 stays at 30.
                If deltaFr + MyUsedLayer * MySLcomb.svf < 0 Then Mysign = 0
                Ycut(i) = 1.0# - System.Math.Sin((deltaFr + Mysign * MySLcomb.svf) * Math.PI / 180.0#)
                Uc(i) = (1.0# - System.Math.Sin((deltaFr + Mysign * MySLcomb.svf) * Math.PI / 180.0#)) / (1.0# + System.Math.Sin((deltaFr + Mysign * MySLcomb.svf) * Math.PI / 180.0#))
            Next
            ubottomTab = 1
            WsideMax = 0
            WsideSLURRY(0) = 0
            Wbase(0) = 0
            WsideSLURRY(1) = 0
            JumpAct(0) = Soils(MyB.Layers(0)).FR * Math.PI / 180
            ' Water standing above the boring top adds its weight as a starting vertical stress; 1
            ' unit of water with unit weight 9.81 starts the sum at 9.81.
            If DELTAy < 0 Then WsideSLURRY(0) = System.Math.Abs(gWater * DELTAy)

            ' Builds cumulative vertical stress down the trench, the effective stress (total minus
            ' pore pressure), and the Rankine active pressure RT at each division boundary.
            For i = 1 To nDiv
                ' The layer is read before the index may advance, so each step uses the layer in
                ' effect at its start.
                UsedLayer = MyB.Layers(ubottomTab)
                Try
                    ' The catch absorbs the index error when ubottomTab + 1 runs past the boring's
                    ' last elevation, and the next line clamps the index.
                    If MySLcomb.EL(i) < MyB.EL(ubottomTab + 1) Then ubottomTab = ubottomTab + 1
                Catch ex As Exception
                End Try
                If ubottomTab > MyB.Nlayers Then ubottomTab = MyB.Nlayers
                If Soils(UsedLayer).UseInVariation = True Then VarLayer = 1 Else VarLayer = 0
                JumpAct(i) = Soils(UsedLayer).FR * Math.PI / 180
                cPerm(i) = Soils(UsedLayer).c
                'Include undrained strenght if clay
                If Soils(UsedLayer).IsClay = True Then
                    Select Case DS.Stages(MyStage1).UndrainedAnalysis
                        Case 0
                        Case 1
                            JumpAct(i) = 0
                            cPerm(i) = Soils(UsedLayer).Su
                        Case 2
                            If Soils(UsedLayer).IsDrained = False Then
                                JumpAct(i) = 0
                                cPerm(i) = Soils(UsedLayer).Su
                            End If
                    End Select
                End If
                ' Total unit weight below the water table and dry unit weight above, plus svG for
                ' layers in variation.
                If MySLcomb.EL(i) <= Uwater Then gAct = Soils(UsedLayer).gt + MySLcomb.svG * VarLayer Else gAct = Soils(UsedLayer).gd + MySLcomb.svG * VarLayer
                ' Negative unit weights are clipped to zero before conversion.
                gAct = Math.Max(gAct, 0) * DS.ProjectInfo.ConvG
                'Area per layer
                WsideSLURRY(i) = WsideSLURRY(i - 1) + gAct * (MySLcomb.EL(i - 1) - MySLcomb.EL(i))
                Pw = 0
                ' Hydrostatic pore pressure below the water table, removed from the total stress
                ' to give effective stress.
                If MySLcomb.EL(i) <= Uwater Then Pw = DS.Water(0).g * (Uwater - MySLcomb.EL(i)) * DS.ProjectInfo.ConvG
                WsideTOTAL(i) = WsideSLURRY(i) - Pw
                Wbase(i) = WsideSLURRY(i) - Pw
                If Soils(UsedLayer).UseInVariation = True Then MyUsedLayer = 1 Else MyUsedLayer = 0
                cP = Soils(UsedLayer).c
                If Soils(UsedLayer).IsClay = True Then
                    Select Case DS.Stages(MyStage1).UndrainedAnalysis
                        Case 0
                        Case 1
                            JumpAct(i) = 0
                            cPerm(i) = Soils(UsedLayer).Su
                            cP = Soils(UsedLayer).Su
                        Case 2
                            If Soils(UsedLayer).IsDrained = False Then
                                JumpAct(i) = 0
                                cPerm(i) = Soils(UsedLayer).Su
                                cP = Soils(UsedLayer).Su
                            End If
                    End Select
                End If
                ' Rankine active pressure σ'v·Ka − 2c√Ka. Example: σ'v 100, Ka 0.333, c 10 gives
                ' 33.3 − 11.5 = 21.8; with c 30 the result is negative and is clipped to zero two
                ' lines below.
                RT(i) = WsideTOTAL(i) * Uc(ubottomTab) - 2 * (cP + MyUsedLayer * MySLcomb.svc) * DS.ProjectInfo.ConvC * (Uc(ubottomTab)) ^ 0.5
                ' With UseActive2D and uniform surcharge, q·Ka is added. With custom surcharge
                ' Qact(i) is still zero here, so RT is unchanged.
                If MySLcomb.UseActive2D = True Then
                    Select Case MySLcomb.UseCustomQ
                        Case False
                            RT(i) = RT(i) + MySLcomb.q * Uc(ubottomTab)
                            Qact(i) = 0
                        Case SC
                            RT(i) = RT(i) + Qact(i)
                            Qact(i) = 0
                    End Select
                End If
                ' No tension: negative active pressure counts as zero.
                RT(i) = Math.Max(RT(i), 0)
                ' The condition holds while the depth below EL(0) is less than Ls, so WsideMax
                ' ends as the effective stress at the deepest such division. With Dtrench 15, Ls 5
                ' and a 0.25 step that is the division at depth 4.75. If no division qualifies,
                ' WsideMax stays 0.
                If MySLcomb.EL(i) - MySLcomb.EL(nDiv) > MySLcomb.Dtrench - Lpanel Then WsideMax = WsideTOTAL(i)
            Next
            Mysign = 1
            ' Caps effective stress at WsideMax so the end-face friction below depth Ls does not
            ' keep growing.
            For i = 0 To nDiv
                If WsideTOTAL(i) > WsideMax Then WsideTOTAL(i) = WsideMax
            Next
            Active2d = 0
            ' Each pass treats EL(NsubSection) as the wedge base, working downward, so
            ' depth-dependent values only grow from one pass to the next.
            For NsubSection = 1 To nDiv
                If NsubSection = nDiv Then
                    NsubSection = NsubSection
                End If
                ' Depth of the current base below the ground surface.
                DeltaY1 = MySLcomb.EL(0) - MySLcomb.EL(NsubSection)
                ' Slurry force on the panel face from a triangular pressure starting at the slurry
                ' surface. Example: unit weight 11.2, Dslurry 0.6, depth 5, Ls 5 gives 11.2 × 4.4²
                ' / 2 × 5 = 542.1.
                If DslurryTrue >= 0.0# Then
                    PFk = Gslurry * (DeltaY1 - DslurryTrue) ^ 2.0# / 2.0# * Lpanel
                ElseIf DslurryTrue < 0.0# Then
                    PFk = Gslurry * (DeltaY1 - DslurryTrue) * (2 * MySLcomb.EL(0) - 2 * DslurryTrue + DeltaY1) / 2.0# * Lpanel
                End If
                ' A base at or above the slurry surface gets no slurry support.
                If DeltaY1 <= DslurryTrue Then PFk = 0

                'Determine Uact
                ubottomTab = 1
                uwlef = 1
                DeltaQ1 = 0
                ' DeltaQ1 sums step thickness × tanφ over layers with positive friction above the
                ' base; divided later by DeltaY1 it gives a depth-weighted mean tanφ. Five units
                ' of φ 30 give 2.887.
                For uwlef = 1 To NsubSection
                    Try
                        If MySLcomb.EL(uwlef) < MyB.EL(ubottomTab + 1) Then ubottomTab = ubottomTab + 1
                    Catch ex As Exception
                    End Try
                    If ubottomTab > MyB.Nlayers Then ubottomTab = MyB.Nlayers
                    If Soils(MyB.Layers(ubottomTab)).UseInVariation = True Then VarLayer = 1 Else VarLayer = 0

                    deltaFr = Soils(MyB.Layers(ubottomTab)).FR + VarLayer * MySLcomb.svf
                    If Soils(MyB.Layers(ubottomTab)).IsClay = True Then
                        Select Case DS.Stages(MyStage1).UndrainedAnalysis
                            Case 0
                            Case 1
                                deltaFr = 0
                            Case 2
                                If Soils(MyB.Layers(ubottomTab)).IsDrained = False Then deltaFr = 0
                        End Select
                    End If
                    If deltaFr > 0 Then DeltaQ1 = DeltaQ1 + (MySLcomb.EL(uwlef - 1) - MySLcomb.EL(uwlef)) * Math.Tan(deltaFr * Math.PI / 180.0#)
                Next
                'Determine Pact combination
                CurrentFnone = 1001.0#
                Mycurrent = 1001.0#
                ' Not reset between bases, so Active2d is the cumulative trapezoid integral of RT
                ' from the top to the current base, times Ls. RT 10 and 14 over a 0.25 step with
                ' Ls 5 adds 15.
                Active2d = Active2d + (RT(NsubSection) + RT(NsubSection - 1)) * (MySLcomb.EL(NsubSection - 1) - MySLcomb.EL(NsubSection)) * MySLcomb.Ls / 2.0#
                Qwall = 0
                ' The range starts at 1 to 55 degrees; these clamps also bound the windows set by
                ' the intelligent search, keeping the start at or below 45 and the end at or below
                ' 65.
                AngleMin = Math.Min(AngleMin, 45)
                Anglemax = Math.Min(Anglemax, 65)
                ' ThetaA is an Integer, so angles step by whole degrees between the clamped
                ' bounds.
                For ThetaA = AngleMin To Anglemax 'The interval of angles is based on the value of Kx/Kactive, accordoing to figures 1 and 2 in EM 1110-2-2504
                    FricLower = 0
                    CohLower = 0
                    Active2dINDV = 0
                    BoringstockL = 0
                    ' Water terms are computed only for a submerged base. Since bases are visited
                    ' top down, they stay zero until the first submerged base and are recomputed
                    ' from then on.
                    If DeltaY1 > DELTAy Then
                        ' Water force on the inclined base: h²·γw/(2cosθ)·Ls. With h 3, γw 9.81, θ
                        ' 45 and Ls 5 this gives 312.2.
                        If DELTAy >= 0.0# Then Ubase = (DeltaY1 - DELTAy) ^ 2.0# * gWater / (2 * Math.Cos(ThetaA * Math.PI / 180.0#)) * Lpanel
                        If DELTAy < 0.0# Then Ubase = (2 * DeltaY1 - 2 * DELTAy + DeltaY1) * (DeltaY1 - DELTAy) * gWater / (2 * Math.Cos(ThetaA * Math.PI / 180.0#)) * Lpanel
                        ' Vertical (Uact) and horizontal (Pwh) parts of the base water force. Pwh
                        ' = h²·γw/2·Ls because the cosines cancel, so it does not depend on the
                        ' angle.
                        Uact = Ubase * Math.Sin(ThetaA * Math.PI / 180.0#)
                        Pwh = Ubase * Math.Cos(ThetaA * Math.PI / 180.0#)
                    End If
                    ' Uniform surcharge over the wedge's top strip: depth 5, θ 30 gives a width of
                    ' 2.887, so with Ls 5 and q 10 the result is 144.3.
                    If SelectCustomQ = False Then Qsurf = DeltaY1 * Math.Tan(ThetaA * Math.PI / 180.0#) * Lpanel * qStart
                    ' Custom surcharge integrates modelled loads plus the uniform q over the strip
                    ' from X to X − depth·tanθ.
                    If SelectCustomQ = True Then Qsurf = MySLcomb.VerticalSurcharge(MySLcomb.X, MySLcomb.X - DeltaY1 * Math.Tan(ThetaA * Math.PI / 180.0#), MySLcomb.EL(NsubSection), MyB, Soils, MySLcomb.MyStage, DS, tempUserCode)
                    ubottomTab = 1
                    gP = 0
                    CohLower = 0
                    FricLower = 0
                    Active2dINDV = 0
                    BoringstockL = 0
                    FreeWater = 0
                    For uwlef = 1 To NsubSection
                        ' Widths of the triangular end face at the top and bottom of this step;
                        ' (Wyup + wYinf)/2 × thickness is the face area the side terms use.
                        Wyup = (MySLcomb.EL(uwlef - 1) - MySLcomb.EL(NsubSection)) * Math.Tan(ThetaA * Math.PI / 180.0#)
                        wYinf = (MySLcomb.EL(uwlef) - MySLcomb.EL(NsubSection)) * Math.Tan(ThetaA * Math.PI / 180.0#)
                        Try
                            If MySLcomb.EL(uwlef) < MyB.EL(ubottomTab + 1) Then ubottomTab = ubottomTab + 1
                        Catch ex As Exception
                        End Try
                        If ubottomTab > MyB.Nlayers Then ubottomTab = MyB.Nlayers
                        If Soils(MyB.Layers(ubottomTab)).UseInVariation = True Then VarLayer = 1 Else VarLayer = 0
                        Ztopvarwater = MySLcomb.EL(uwlef - 1) - MySLcomb.EL(uwlef)
                        cP = Soils(MyB.Layers(ubottomTab)).c
                        dF = Soils(MyB.Layers(ubottomTab)).FR
                        If Soils(MyB.Layers(ubottomTab)).IsClay = True Then
                            Select Case DS.Stages(MyStage1).UndrainedAnalysis
                                Case 0
                                Case 1
                                    dF = 0
                                    cP = Soils(MyB.Layers(ubottomTab)).Su
                                Case 2
                                    If Soils(MyB.Layers(ubottomTab)).IsDrained = False Then
                                        dF = 0
                                        cP = Soils(MyB.Layers(ubottomTab)).Su
                                    End If
                            End Select
                        End If

                        ' Cohesion on one end face, reduced by CredFactor. Negative c + svc counts
                        ' as zero. For c 10, factor 0.667, widths 1.0 and 1.25 and a 0.25 step the
                        ' term is 1.88.
                        CohLower = CohLower + CredFactor * Math.Max(0, cP + VarLayer * MySLcomb.svc) * DS.ProjectInfo.ConvC * (wYinf + Wyup) * Ztopvarwater / 2.0#
                        deltaFr = Math.Max(0, dF + VarLayer * MySLcomb.svf)
                        ' End-face friction: capped effective stress × (1 − sinφ) × tanφ over the
                        ' face area, with negative φ + svf clipped to zero.
                        FricLower = FricLower + WsideTOTAL(uwlef) * (wYinf + Wyup) * Ztopvarwater / 2.0# * Math.Tan(deltaFr * Math.PI / 180.0#) * (1.0# - Math.Sin(deltaFr * Math.PI / 180.0#))
                        ' Side surcharge counts only for steps whose bottom lies within Ls of the
                        ' top, weighted by (Ls − depth)/Ls; at depth 1 with Ls 5 the weight is
                        ' 0.8.
                        If MySLcomb.EL(uwlef) >= MySLcomb.EL(0) - Lpanel Then
                            If SelectCustomQ = False Then Active2dINDV = Active2dINDV + qStart * Ycut(ubottomTab) * (wYinf + Wyup) * Ztopvarwater * (Lpanel - (MySLcomb.EL(0) - MySLcomb.EL(uwlef))) / Lpanel / 2
                            If SelectCustomQ = True Then
                                ' Turns the modelled surcharge into an average pressure over the
                                ' strip area Ls × depth × tanθ; 144.3 over 5 × 2.887 gives 10.
                                Qbuffer = Qsurf / (Lpanel * DeltaY1 * Math.Tan(ThetaA * Math.PI / 180.0#))
                                Active2dINDV = Active2dINDV + Qbuffer * Ycut(0) * (wYinf + Wyup) * (Lpanel - (MySLcomb.EL(0) - MySLcomb.EL(uwlef))) / Lpanel / 2
                                ' With custom surcharge the side surcharge term is always set back
                                ' to zero.
                                If AvoidQuickSandInX = True Then Active2dINDV = 0
                            End If
                        End If
                        ' Base cohesion: c × Ls × base length of the step (thickness / cosθ). The
                        ' Cred reduction applies only when ApplyCreductionToBase is set.
                        BoringstockL = BoringstockL + Math.Max(cP + VarLayer * MySLcomb.svc, 0) * DS.ProjectInfo.ConvC * Lpanel * Ztopvarwater / Math.Cos(ThetaA * Math.PI / 180)
                        Mysign = 1
                        ' One unit weight is chosen for all steps of the wedge: saturated once the
                        ' base depth reaches DELTAy, dry otherwise.
                        If DeltaY1 >= DELTAy Then
                            gAct = Soils(MyB.Layers(ubottomTab)).gt
                        Else
                            gAct = Soils(MyB.Layers(ubottomTab)).gd
                        End If
                        ' Wedge weight per step; a unit weight below 0.1 is raised to 0.1 before
                        ' conversion.
                        gP = gP + Lpanel * Math.Max(0.1, gAct + VarLayer * MySLcomb.svG) * DS.ProjectInfo.ConvG * (wYinf + Wyup) * Ztopvarwater / 2.0#
                        If UseVslices = True Then
                            ' Base length of this step's segment of the inclined plane.
                            deltaT = (MySLcomb.EL(uwlef - 1) - MySLcomb.EL(uwlef)) / Math.Cos(ThetaA * Math.PI / 180)
                            ' Friction on the step's base from the average effective stress of its
                            ' two boundaries, times sinθ and Ls, summed over steps.
                            FreeWater = FreeWater + deltaT * Math.Tan(JumpAct(uwlef)) * (Wbase(uwlef - 1) + Wbase(uwlef)) / 2 * Math.Sin(ThetaA * Math.PI / 180) * Lpanel
                            ' Adds friction from the net slurry force on this step minus the water
                            ' term, counted only when positive.
                            If IncludeShear = True Then
                                'Add resistance due to Slurry
                                PFsurf = PFslurry(Gslurry, MySLcomb.EL(0) - MySLcomb.EL(uwlef - 1), DslurryTrue, MySLcomb.EL(0), Lpanel)
                                PFinf = PFslurry(Gslurry, MySLcomb.EL(0) - MySLcomb.EL(uwlef), DslurryTrue, MySLcomb.EL(0), Lpanel)
                                PKsurf = 0.5 * (Math.Max(Uwater - MySLcomb.EL(uwlef - 1), 0)) ^ 2 * gWater
                                PKinf = 0.5 * (Math.Max(Uwater - MySLcomb.EL(uwlef), 0)) ^ 2 * gWater
                                FreeWater = FreeWater + Math.Max(PFinf - PFsurf - (Pwh - PKsurf) * Lpanel, 0) * Math.Cos(ThetaA * Math.PI / 180) * Math.Tan(JumpAct(uwlef))
                            End If
                        End If
                    Next
                    'Now that we know the boringstock, we can apply the c reduction
                    If MySLcomb.ApplyCreductionToBase = True Then BoringstockL = BoringstockL * CredFactor
                    ' The two lines below solve vertical balance W + Q − Uv = N·sinθ + R·cosθ and
                    ' horizontal balance R·sinθ − N·cosθ = Pwh − PFk for the base normal N
                    ' (Usottobottom) and the base shear R (Rinf) needed for equilibrium.
                    Numerador = gP + Qsurf - Uact
                    Denominador = Pwh - PFk
                    Usottobottom = (Numerador - Denominador / Math.Tan(ThetaA * Math.PI / 180)) / (Math.Sin(ThetaA * Math.PI / 180) + Math.Cos(ThetaA * Math.PI / 180) / Math.Tan(ThetaA * Math.PI / 180))
                    Rinf = (Denominador + Usottobottom * Math.Cos(ThetaA * Math.PI / 180)) / Math.Sin(ThetaA * Math.PI / 180)
                    FWinf = DeltaQ1 / Math.Cos(ThetaA * Math.PI / 180)
                    ' Base friction = N × DeltaQ1 / DeltaY1, the normal force times the mean tanφ;
                    ' the cosines cancel. N 1000 with a mean tanφ of 0.577 gives 577. CLng rounds
                    ' to a whole number.
                    F = CLng(Usottobottom * FWinf / (DeltaY1 / Math.Cos(ThetaA * Math.PI / 180)))
                    ' Vertical slices replace the normal-force friction with the slice sum, also
                    ' rounded to a whole number.
                    If UseVslices = True Then F = CLng(FreeWater)
                    ' End-face terms count twice because the panel has two ends; base friction and
                    ' base cohesion count once.
                    TresSum = 2.0# * CohLower + 2.0# * Active2dINDV + 2.0# * FricLower + F + BoringstockL
                    Eipunto1 = F + BoringstockL
                    ' 3D factor = total resistance / required shear; 2D factor = base terms only.
                    ' With 1200 and 600 against 800 these are 1.5 and 0.75.
                    FscombSL = TresSum / Rinf
                    SFsurcombSL = Eipunto1 / Rinf
                    ' CurrentFnone restarts at 1001 for each base, so the first angle below that
                    ' is stored and each lower one replaces it, together with its force
                    ' components.
                    If FscombSL < CurrentFnone Then
                        MySLcomb.MyCf(NsubSection) = BoringstockL
                        MySLcomb.MyFXreq(NsubSection) = Rinf
                        MySLcomb.MyPf(NsubSection) = PFk
                        MySLcomb.MyPub(NsubSection) = Ubase
                        MySLcomb.MyQn(NsubSection) = Usottobottom
                        MySLcomb.MyTc(NsubSection) = CohLower
                        MySLcomb.MyTq(NsubSection) = Active2dINDV
                        MySLcomb.MyTres(NsubSection) = TresSum
                        MySLcomb.MyTw(NsubSection) = F
                        MySLcomb.FSpanel(NsubSection) = FscombSL
                        MySLcomb.ThetaPanel(NsubSection) = ThetaA
                        CurrentFnone = FscombSL
                        ' Result row: elevation, FS, angle, slurry force, resistance, normal
                        ' force, surcharge, base water force, with forces divided by
                        ' PressureDivider.
                        RES2D = Math.Round(MySLcomb.EL(NsubSection), 2) & "," & Math.Round(FscombSL, 3) & "," & Math.Round(ThetaA, 1) & "," & Math.Round(PFk / PressureDivider, 1)
                        RES2D = RES2D & "," & Math.Round(TresSum / PressureDivider, 1) & "," & Math.Round(Usottobottom / PressureDivider, 1) & "," & Math.Round(Qsurf / PressureDivider, 1) & "," & Math.Round(Ubase / PressureDivider, 1)
                    End If
                    ' The 2D minimum is tracked separately, but its FS is stored only when the
                    ' Ka-based 2D method is off.
                    If SFsurcombSL < Mycurrent Then
                        If MySLcomb.UseActive2D = False Then MySLcomb.FSsimpleWedge(NsubSection) = SFsurcombSL
                        Mycurrent = SFsurcombSL
                        MySLcomb.ThetaPanel2(NsubSection) = ThetaA
                    End If
                    ' Because Pwh, PFk and Active2d do not change with the angle, this ratio comes
                    ' out the same for every angle of the base.
                    If MySLcomb.UseActive2D = True Then
                        ' Wall node nearest the base elevation (at least 0), used to read the
                        ' modelled wall surcharge.
                        Dim RR As Integer = Math.Max(Find_iAtEL(DS.MyWall(0), MySLcomb.EL(NsubSection)), 0)
                        If MySLcomb.UseCustomQ = True Then
                            Qwall = MOD_PARATIE.SurchargeForceOnWallSide(DS.MyWall(0), MyStage1, 0, RR, False, 0, False, 0) * MySLcomb.Ls
                        End If
                        If MySLcomb.UseFSNoWater = False Then
                            Try
                                DENswNONE = Qwall + Active2d + Pwh
                                ' The denominator floor of 0.1 prevents division by zero and the
                                ' result is capped at 10. PFk 542 over 0 + 300 + 100 gives 1.355.
                                DENswNONE = Math.Max(DENswNONE, 0.1)
                                FSdenNONE = PFk / DENswNONE
                                FSdenNONE = Math.Min(FSdenNONE, 10)
                                MySLcomb.FSsimpleWedge(NsubSection) = FSdenNONE
                            Catch ex As Exception
                                MySLcomb.FSsimpleWedge(NsubSection) = 10
                            End Try
                            MySLcomb.MyFres2D(NsubSection) = PFk
                        Else
                            Try
                                DENswNONE = Qwall + Active2d
                                ' This branch uses a floor of 1 and subtracts the water force from
                                ' the slurry force.
                                DENswNONE = Math.Max(DENswNONE, 1)
                                FSdenNONE = (PFk - Pwh) / DENswNONE
                                FSdenNONE = Math.Min(FSdenNONE, 10)
                                MySLcomb.FSsimpleWedge(NsubSection) = FSdenNONE
                            Catch ex As Exception
                                MySLcomb.FSsimpleWedge(NsubSection) = 10
                            End Try
                            MySLcomb.MyFres2D(NsubSection) = PFk - Pwh
                        End If
                    End If
                    ' Stored per unit panel length for the detailed 2D table.
                    MySLcomb.MyFactive2D(NsubSection) = Active2d / MySLcomb.Ls
                    MySLcomb.MyFsurcharge2D(NsubSection) = Qwall / MySLcomb.Ls
                    MySLcomb.MyFwater2D(NsubSection) = Pwh / MySLcomb.Ls
                    MySLcomb.MyFres2D(NsubSection) = MySLcomb.MyFres2D(NsubSection) / MySLcomb.Ls
                Next
                ' One row per base, taken from the lowest-FS angle; the 2D rows below are written
                ' only when the Ka-based method is on.
                RS3D = RS3D & RES2D & vbCrLf
                If MySLcomb.UseActive2D = True Then
                    RS2D = RS2D & Math.Round(MySLcomb.EL(NsubSection), 2) & "," & Math.Round(MySLcomb.FSsimpleWedge(NsubSection), 3) & "," & Math.Round(PFk / (PressureDivider * MySLcomb.Ls), 1) & "," & Math.Round(Active2d / (PressureDivider * MySLcomb.Ls), 1)
                    RS2D = RS2D & "," & Math.Round(Pwh / (PressureDivider * MySLcomb.Ls), 1) & "," & Math.Round(Qact(NsubSection) / PressureDivider, 3) & vbCrLf
                End If
                ' From the second base on, the next base searches from the smaller critical angle
                ' − StartAminus (at least 1) to the larger + StartAplus (at least 30). Critical
                ' angles 40 and 44 with margins 8 and 10 give 32 to 54.
                If MySLcomb.IntelligentSearch = True And NsubSection > 1 Then
                    AngleMin = Math.Min(MySLcomb.ThetaPanel(NsubSection), MySLcomb.ThetaPanel2(NsubSection)) - Amminus
                    AngleMin = Math.Max(1, AngleMin)
                    Anglemax = Math.Max(MySLcomb.ThetaPanel(NsubSection), MySLcomb.ThetaPanel2(NsubSection)) + Amplus
                    Anglemax = Math.Max(30, Anglemax)
                End If
                PFsurf = PFk
                PKsurf = Pwh
            Next
            ' A blank first line precedes the rows.
            RS3D = " " & vbCrLf & RS3D
            RS2D = " " & vbCrLf & RS2D
            ' Row 0 is the ground surface, which has no wedge, so it repeats row 1 for tables and
            ' plots.
            MySLcomb.FSsimpleWedge(0) = MySLcomb.FSsimpleWedge(1)
            MySLcomb.FSpanel(0) = MySLcomb.FSpanel(1)
            MySLcomb.ThetaPanel(0) = MySLcomb.ThetaPanel(1)
            MySLcomb.ThetaPanel2(0) = MySLcomb.ThetaPanel2(1)
        End Sub

        ''' <summary>
        ''' Slurry force on the face above depth d0, using the same expression as PFk. Dslurry 0.6,
        ''' d0 5, unit weight 11.2 and length 5 give 542.1; it is zero when d0 is at or above the
        ''' slurry surface.
        ''' </summary>
        Public Function PFslurry(ByRef gSlurry As Double, ByRef d0 As Double, ByRef Dslurry As Double, ByRef EL0 As Double, ByRef MyLS As Double) As Double
            Dim MyP As Double
            If Dslurry >= 0.0# Then
                MyP = gSlurry * (d0 - Dslurry) ^ 2.0# / 2.0# * MyLS
            ElseIf Dslurry < 0.0# Then
                MyP = gSlurry * (d0 - Dslurry) * (2 * EL0 - 2 * Dslurry + d0) / 2.0# * MyLS
            End If
            If d0 <= Dslurry Then MyP = 0.0#
            PFslurry = MyP
        End Function

        ''' <summary>
        ''' Variant used for sections in custom-line mode. Stresses, Rankine pressures and the
        ''' stress cap are built as in PanelStability. Then, for each base and angle, a planar
        ''' surface is drawn from the base point at X to the ground, sliced with SlidingSurface, and
        ''' side resistance, base cohesion, base friction and driving force are integrated to form
        ''' the factors of safety.
        ''' </summary>
        Public Sub PanelStabilitySlopeSolution(ByRef MySLcomb As SlurryCombination, ByRef RS2D As String, ByRef RS3D As String, ByRef MyStage As Integer, ByRef DS As MOD_DesignSections.DesignSection, ByRef MyB As Boring, ByRef MySoils() As Soil, ByRef tempUserCode As MOD_SoilCodes.General_SoilCode)
            Dim SC As Boolean = True
            Dim cP As Double
            Dim Gslurry As Double = (MySLcomb.Gsl + MySLcomb.svGSL) * DS.ProjectInfo.ConvG
            Dim Lpanel As Double = MySLcomb.Ls
            Dim MyBoringN As Integer = MySLcomb.BoringN
            Dim Uwater As Double = MODwater.Water_EL(MyStage, MySLcomb.X, DS, 0)
            Uwater = Uwater - MySLcomb.svW
            Dim nDiv As Integer = MySLcomb.nD
            Dim Ms As Double
            Dim StageN As Integer = MySLcomb.MyStage
            Dim MyUsedLayer As Integer = 0
            Dim deltaFr As Double
            Dim gWater As Double = DS.Water(0).g * DS.ProjectInfo.ConvG
            Dim gAct As Double
            Dim UsedLayer As Integer
            Dim qStart As Double = MySLcomb.q
            Dim Q1 As Double = 0
            Dim Q2 As Double = 0
            Dim SelectCustomQ As Boolean = MySLcomb.UseCustomQ
            Dim ThetaA, iii, uwlef, i, NsubSection, ubottomTab As Integer
            Dim PFk, Ubase, Pwh, Uact, DeltaY1, DELTAy As Double
            Dim gRESIST_slurry, BoringstockL, Tsurch As Double
            Dim AvoidQuickSandInX As Boolean = True
            Dim TnomaVA, Pwbot, PsurY1, WsideMax, TnomaV As Double
            Dim WsideSLURRY(nDiv) As Double
            Dim WsideTOTAL(nDiv) As Double
            Dim Wbase(nDiv) As Double
            Dim RT(nDiv) As Double
            Dim Qact(nDiv) As Double
            Dim Ycut(MyB.Nlayers) As Double
            Dim Uc(MyB.Nlayers) As Double
            Dim Active2d As Double = 0
            Dim Qwall, DENswNONE, FSdenNONE, Pw, ActLinear As Double
            Dim PFwater(nDiv) As Double
            Dim Qvert, gP, Qsurf, FsL, CurrentFnone, FsL2, Mycurrent, DeltaQ1, Mysign As Double
            Dim DslurryTrue As Double = MySLcomb.Dslurry + MySLcomb.svDslurry
            ' Uses this instance's Top, not MySLcomb's, minus the slurry depth; the result is
            ' passed to each slice's slurry force.
            Dim SlurryTop As Double = Top - DslurryTrue
            Dim CredFactor As Double
            Dim UseVslices As Boolean = MySLcomb.UseVerticalSlices
            Dim IncludeShear As Boolean = MySLcomb.IncludeFluidFriction
            Dim FreeWater As Double = 0
            Dim JumpAct(nDiv) As Double
            Dim cPerm(nDiv) As Double
            Dim GraphP As New Font("Times New Roman", 8)
            Dim Brush1 As New SolidBrush(Color.Black)
            Dim RES2D As String = ""
            Dim VarLayer As Integer = 0
            Dim PressureDivider As Double = 1000.0#
            If MODprojectInfo.GeneralInfo.UnitSystem = 2 Then PressureDivider = 1
            Dim AngleMin As Double = 1
            Dim Anglemax As Double = 55
            Dim Amminus As Double = MySLcomb.StartAminus
            Dim Amplus As Double = MySLcomb.StartAplus
            CredFactor = 1.0# - MySLcomb.Cred / 100
            Mysign = 1

            'NEW ANALYSIS for slope stability-----------------------------------------------------------------
            Dim SC1 As New SlidingSurface
            Dim SL1 As New ModBorings.SurfaceLine
            ReDim SL1.PT(1)
            Dim CurrentSlope As MOD_SlopeStabl.SlopePoint
            ' The slope search record is configured for a user-defined planar surface with no
            ' tension crack, centred at X and Top, with 0.5 slice spacing and at least 3 slices.
            Dim SearchD As MOD_SlopeStabl.SlopeSearch = DS.SlopeSR(0)
            SearchD.UseUserSurface = True
            SearchD.UseTensionCrack = False
            SearchD.Xc = MySLcomb.X
            SearchD.Yc = MySLcomb.Top
            SearchD.UseTensionCrack = False
            SearchD.DX = CDbl(0.5)
            SearchD.nMIN = CDbl(3)
            Dim MyXini As Double
            Dim Gr1 As Double
            Dim MypointS As ModMain.Dpoint
            Dim MypointE As ModMain.Dpoint
            Dim XwaveA, XwaveB As Double
            Dim PointZZ() As Double
            Dim PointZZ2() As Double
            ' Builds the ground surface arrays for the stage once; every angle then reuses them.
            SC1.SetGroundSurfaceArray(StageN, DS, PointZZ, PointZZ2, True)
            ' Initial slice width is the depth step, but no more than 0.5: a step of 0.25 stays
            ' 0.25, a step of 1 becomes 0.5.
            MyXini = MySLcomb.Dtrench / nDiv
            MyXini = Math.Min(MyXini, SearchD.DX)
            'End slope----------------------------------------------------------------------------------------

            For i = 0 To nDiv
                MySLcomb.FSsimpleWedge(i) = 1000.0#
                MySLcomb.FSpanel(i) = 1000.0#
                MySLcomb.ThetaPanel(i) = 45
                MySLcomb.ThetaPanel2(i) = 45
            Next

            DELTAy = MyB.EL(1) - Uwater
            'CUT elevations
            ubottomTab = MyB.Nlayers
            For i = 1 To MyB.Nlayers
                'NOTE: NO variation of phi water layers
                Mysign = 1
                MyUsedLayer = 0
                If Soils(MyB.Layers(i)).UseInVariation = True Then MyUsedLayer = 1
                deltaFr = Soils(MyB.Layers(i)).FR
                If Soils(MyB.Layers(i)).IsClay = True Then
                    Select Case DS.Stages(MySLcomb.MyStage).UndrainedAnalysis
                        Case 0
                        Case 1
                            deltaFr = 0
                        Case 2
                            If Soils(MyB.Layers(i)).IsDrained = False Then deltaFr = 0
                    End Select
                End If
                If deltaFr + MyUsedLayer * MySLcomb.svf < 0 Then Mysign = 0
                Ycut(i) = 1.0# - System.Math.Sin((deltaFr + Mysign * MySLcomb.svf) * Math.PI / 180.0#)
                Uc(i) = (1.0# - System.Math.Sin((deltaFr + Mysign * MySLcomb.svf) * Math.PI / 180.0#)) / (1.0# + System.Math.Sin((deltaFr + Mysign * MySLcomb.svf) * Math.PI / 180.0#))
            Next

            ubottomTab = 1
            WsideMax = 0
            WsideSLURRY(0) = 0
            Wbase(0) = 0
            WsideSLURRY(1) = 0
            JumpAct(0) = Soils(MyB.Layers(0)).FR * Math.PI / 180
            If DELTAy < 0 Then WsideSLURRY(0) = System.Math.Abs(gWater * DELTAy)

            For i = 1 To nDiv
                UsedLayer = MyB.Layers(ubottomTab)
                Try
                    If MySLcomb.EL(i) < MyB.EL(ubottomTab + 1) Then ubottomTab = ubottomTab + 1
                Catch ex As Exception
                End Try
                If ubottomTab > MyB.Nlayers Then ubottomTab = MyB.Nlayers
                If Soils(UsedLayer).UseInVariation = True Then VarLayer = 1 Else VarLayer = 0
                JumpAct(i) = Soils(UsedLayer).FR * Math.PI / 180
                cPerm(i) = Soils(UsedLayer).c * DS.ProjectInfo.ConvC
                'Include undrained strenght if clay
                If Soils(UsedLayer).IsClay = True Then
                    Select Case DS.Stages(MySLcomb.MyStage).UndrainedAnalysis
                        Case 0
                        Case 1
                            JumpAct(i) = 0
                            cPerm(i) = Soils(UsedLayer).Su * DS.ProjectInfo.ConvC
                        Case 2
                            If Soils(UsedLayer).IsDrained = False Then
                                JumpAct(i) = 0
                                cPerm(i) = Soils(UsedLayer).Su * DS.ProjectInfo.ConvC
                            End If
                    End Select
                End If
                If MySLcomb.EL(i) <= Uwater Then gAct = Soils(UsedLayer).gt + MySLcomb.svG * VarLayer Else gAct = Soils(UsedLayer).gd + MySLcomb.svG * VarLayer
                gAct = Math.Max(gAct, 0) * DS.ProjectInfo.ConvG
                'Area per layer
                WsideSLURRY(i) = WsideSLURRY(i - 1) + gAct * (MySLcomb.EL(i - 1) - MySLcomb.EL(i))
                Pw = 0
                If MySLcomb.EL(i) <= Uwater Then Pw = DS.Water(0).g * (Uwater - MySLcomb.EL(i)) * DS.ProjectInfo.ConvG
                WsideTOTAL(i) = WsideSLURRY(i) - Pw
                Wbase(i) = WsideSLURRY(i) - Pw
                If Soils(UsedLayer).UseInVariation = True Then MyUsedLayer = 1 Else MyUsedLayer = 0
                cP = Soils(UsedLayer).c
                If Soils(UsedLayer).IsClay = True Then
                    Select Case DS.Stages(MySLcomb.MyStage).UndrainedAnalysis
                        Case 0
                        Case 1
                            JumpAct(i) = 0
                            cPerm(i) = Soils(UsedLayer).Su
                            cP = cPerm(i)
                        Case 2
                            If Soils(UsedLayer).IsDrained = False Then
                                JumpAct(i) = 0
                                cPerm(i) = Soils(UsedLayer).Su
                                cP = cPerm(i)
                            End If
                    End Select
                End If
                RT(i) = WsideTOTAL(i) * Uc(ubottomTab) - 2 * (cP + MyUsedLayer * MySLcomb.svc) * DS.ProjectInfo.ConvC * (Uc(ubottomTab)) ^ 0.5
                If MySLcomb.UseActive2D = True Then
                    Select Case MySLcomb.UseCustomQ
                        Case False
                            RT(i) = RT(i) + MySLcomb.q * Uc(ubottomTab)
                            Qact(i) = 0
                        Case SC
                            Qact(i) = 0
                            RT(i) = RT(i) + Qact(i)
                    End Select
                End If
                RT(i) = Math.Max(RT(i), 0)
                If MySLcomb.EL(i) - MySLcomb.EL(nDiv) > MySLcomb.Dtrench - Lpanel Then WsideMax = WsideTOTAL(i)
            Next
            Mysign = 1
            For i = 0 To nDiv
                If WsideTOTAL(i) > WsideMax Then WsideTOTAL(i) = WsideMax
            Next
            Active2d = 0
            For NsubSection = 1 To nDiv
                ' The surface's lower end is the base point on the centerline.
                SL1.PT(1).Y = MySLcomb.EL(NsubSection)
                SL1.PT(1).X = MySLcomb.X
                DeltaY1 = MySLcomb.EL(0) - MySLcomb.EL(NsubSection)
                If DslurryTrue >= 0.0# Then
                    PFk = Gslurry * (DeltaY1 - DslurryTrue) ^ 2.0# / 2.0# * Lpanel
                ElseIf DslurryTrue < 0.0# Then
                    PFk = Gslurry * (DeltaY1 - DslurryTrue) * (2 * MySLcomb.EL(0) - 2 * DslurryTrue + DeltaY1) / 2.0# * Lpanel
                End If
                If DeltaY1 <= DslurryTrue Then PFk = 0

                'Determine Uact
                ubottomTab = 1
                uwlef = 1
                DeltaQ1 = 0
                For uwlef = 1 To NsubSection
                    Try
                        If MySLcomb.EL(uwlef) < MyB.EL(ubottomTab + 1) Then ubottomTab = ubottomTab + 1
                    Catch ex As Exception
                    End Try
                    If ubottomTab > MyB.Nlayers Then ubottomTab = MyB.Nlayers
                    If Soils(MyB.Layers(ubottomTab)).UseInVariation = True Then VarLayer = 1 Else VarLayer = 0
                    deltaFr = Soils(MyB.Layers(ubottomTab)).FR + VarLayer * MySLcomb.svf
                    If deltaFr > 0 Then DeltaQ1 = DeltaQ1 + (MySLcomb.EL(uwlef - 1) - MySLcomb.EL(uwlef)) * Math.Tan(deltaFr * Math.PI / 180.0#)
                Next
                'Determine Pact combination
                CurrentFnone = 1001.0#
                Mycurrent = 1001.0#
                Active2d = Active2d + (RT(NsubSection) + RT(NsubSection - 1)) * (MySLcomb.EL(NsubSection - 1) - MySLcomb.EL(NsubSection)) * MySLcomb.Ls / 2.0#
                Qwall = 0
                AngleMin = Math.Min(AngleMin, 45)
                Anglemax = Math.Min(Anglemax, 65)
                ' This solution never searches below 10 degrees, even when the intelligent search
                ' window starts lower.
                AngleMin = Math.Max(AngleMin, 10)
                For ThetaA = AngleMin To Anglemax 'The interval of angles is based on the value of Kx/Kactive, accordoing to figures 1 and 2 in EM 1110-2-2504
                    BoringstockL = 0
                    gRESIST_slurry = 0
                    Tsurch = 0
                    TnomaV = 0
                    If DeltaY1 > DELTAy Then
                        If DELTAy >= 0.0# Then Ubase = (DeltaY1 - DELTAy) ^ 2.0# * gWater / (2 * Math.Cos(ThetaA * Math.PI / 180.0#)) * Lpanel
                        If DELTAy < 0.0# Then Ubase = (2 * DeltaY1 - 2 * DELTAy + DeltaY1) * (DeltaY1 - DELTAy) * gWater / (2 * Math.Cos(ThetaA * Math.PI / 180.0#)) * Lpanel
                        Uact = Ubase * Math.Sin(ThetaA * Math.PI / 180.0#)
                        Pwh = Ubase * Math.Cos(ThetaA * Math.PI / 180.0#)
                    End If
                    ' Slope of the wedge plane; it rises toward decreasing X, steeply for small
                    ' angles.
                    Ms = -1 / Math.Tan(ThetaA * Math.PI / 180.0#)
                    ' Finds where the plane meets the stage ground line and stores that point as
                    ' the surface's upper end.
                    Find_Line_StageIntersection(True, SL1.PT(1).X, SL1.PT(1).Y, Ms, DS.Stages(StageN), SL1.PT(0).X, SL1.PT(0).Y)
                    SC1.SetSlices(StageN, -1, DS, MyB, MySoils, SearchD, CurrentSlope, 5, MySLcomb.Windex, tempUserCode, True, PointZZ, PointZZ2, DS.UseCustomLineMode, MypointS, MypointE, XwaveA, XwaveB, SL1, False, True, MyXini, False)
                    ' Loads vertical surcharge on each slice over the panel length, centred at Y.
                    SC1.Qy_Slice(StageN, MySLcomb.Y - MySLcomb.Ls / 2, MySLcomb.Y + MySLcomb.Ls / 2, SC1, SearchD, DS, tempUserCode, -1, 0, False, 1, False, CurrentSlope)
                    For iii = 0 To SC1.Slices.GetUpperBound(0)
                        ' Adds uniform q × slice width to each slice, then clears and recomputes
                        ' the slice's vertical force sum so that it includes this load.
                        SC1.Slices(iii).QsurY = SC1.Slices(iii).QsurY + SC1.Slices(iii).DX * qStart
                        SC1.Slices(iii).SUM_FY = 0
                        SC1.Slices(iii).SetSumFy()
                    Next
                    ubottomTab = 1
                    ActLinear = 0
                    gRESIST_slurry = 0
                    BoringstockL = 0
                    Tsurch = 0
                    TnomaV = 0
                    FreeWater = 0
                    'We want to override the side resistance function and provide the cut specified
                    Gr1 = SC1.IntegrateSideResistance(True, WsideMax, CredFactor, False, gRESIST_slurry, BoringstockL)
                    ' Base cohesion over the panel length, reduced by CredFactor only when
                    ' ApplyCreductionToBase is set.
                    TnomaV = SC1.IntegrateBaseCohesion(Lpanel)
                    If MySLcomb.ApplyCreductionToBase = True Then TnomaV = TnomaV * CredFactor
                    For iii = 0 To SC1.Slices.GetUpperBound(0)
                        SC1.Slices(iii).EiL = 0
                        ' Each slice's right-side force is the slurry force at its base and its
                        ' left-side force is zero, before the normal reactions are solved.
                        SC1.Slices(iii).EiR = SC1.Slices(iii).FluidForceAtBase(SlurryTop, Gslurry, Lpanel)
                    Next
                    Gr1 = SC1.IntergrateAndCalculateNormalReactions(Lpanel)
                    TnomaVA = SC1.IntegrateBaseFrictionalResistance(Lpanel)
                    Qsurf = SC1.IntegrateDrivingForcesInSliceDirection(Lpanel)
                    ' The net water-minus-slurry force is added along the direction of the first
                    ' slice's base.
                    Qsurf = Qsurf + (Pwh - PFk) * Math.Cos(SC1.Slices(0).an)
                    ' End-face terms count twice and base terms once, as in the closed-form wedge.
                    Pwbot = 2.0# * gRESIST_slurry + 2.0# * Tsurch + 2.0# * BoringstockL + TnomaVA + TnomaV
                    PsurY1 = TnomaVA + TnomaV
                    ' 3D factor over all resistance; the 2D factor uses the base terms only.
                    FsL = Pwbot / Qsurf
                    FsL2 = PsurY1 / Qsurf
                    If FsL < CurrentFnone Then
                        MySLcomb.MyCf(NsubSection) = TnomaV
                        MySLcomb.MyFXreq(NsubSection) = Qsurf
                        MySLcomb.MyPf(NsubSection) = PFk
                        MySLcomb.MyPub(NsubSection) = Ubase
                        MySLcomb.MyQn(NsubSection) = Gr1
                        MySLcomb.MyTc(NsubSection) = gRESIST_slurry
                        MySLcomb.MyTq(NsubSection) = Tsurch
                        MySLcomb.MyTres(NsubSection) = Pwbot
                        MySLcomb.MyTw(NsubSection) = TnomaVA
                        MySLcomb.FSpanel(NsubSection) = FsL
                        MySLcomb.ThetaPanel(NsubSection) = ThetaA
                        CurrentFnone = FsL
                        RES2D = Math.Round(MySLcomb.EL(NsubSection), 2) & "," & Math.Round(FsL, 3) & "," & Math.Round(ThetaA, 1) & "," & Math.Round(PFk / PressureDivider, 1)
                        RES2D = RES2D & "," & Math.Round(Pwbot / PressureDivider, 1) & "," & Math.Round(gP / PressureDivider, 1) & "," & Math.Round(Qvert / PressureDivider, 1) & "," & Math.Round(Ubase / PressureDivider, 1)
                    End If
                    If FsL2 < Mycurrent Then
                        If MySLcomb.UseActive2D = False Then MySLcomb.FSsimpleWedge(NsubSection) = FsL2
                        Mycurrent = FsL2
                        MySLcomb.ThetaPanel2(NsubSection) = ThetaA
                    End If
                    If MySLcomb.UseActive2D = True Then
                        Dim RR As Integer = Math.Max(Find_iAtEL(DS.MyWall(0), MySLcomb.EL(NsubSection)), 0)
                        If MySLcomb.UseCustomQ = True Then
                            Qwall = MOD_PARATIE.SurchargeForceOnWallSide(DS.MyWall(0), MyStage, 0, RR, False, 0, False, 0) * MySLcomb.Ls
                        End If
                        If MySLcomb.UseFSNoWater = False Then
                            Try
                                DENswNONE = Qwall + Active2d + Pwh
                                DENswNONE = Math.Max(DENswNONE, 1)
                                FSdenNONE = PFk / DENswNONE
                                FSdenNONE = Math.Min(FSdenNONE, 10)
                                MySLcomb.FSsimpleWedge(NsubSection) = FSdenNONE
                            Catch ex As Exception
                                MySLcomb.FSsimpleWedge(NsubSection) = 10
                            End Try
                            MySLcomb.MyFres2D(NsubSection) = PFk
                        Else
                            Try
                                DENswNONE = Qwall + Active2d
                                DENswNONE = Math.Max(DENswNONE, 1)
                                FSdenNONE = (PFk - Pwh) / DENswNONE
                                FSdenNONE = Math.Min(FSdenNONE, 10)
                                MySLcomb.FSsimpleWedge(NsubSection) = FSdenNONE
                            Catch ex As Exception
                                MySLcomb.FSsimpleWedge(NsubSection) = 10
                            End Try
                            MySLcomb.MyFres2D(NsubSection) = PFk - Pwh
                        End If
                        MySLcomb.MyFactive2D(NsubSection) = Active2d / MySLcomb.Ls
                        MySLcomb.MyFsurcharge2D(NsubSection) = Qwall / MySLcomb.Ls
                        MySLcomb.MyFwater2D(NsubSection) = Pwh / MySLcomb.Ls
                        MySLcomb.MyFres2D(NsubSection) = MySLcomb.MyFres2D(NsubSection) / MySLcomb.Ls
                    End If
                Next
                RS3D = RS3D & RES2D & vbCrLf
                If MySLcomb.UseActive2D = True Then
                    RS2D = RS2D & Math.Round(MySLcomb.EL(NsubSection), 2) & "," & Math.Round(MySLcomb.FSsimpleWedge(NsubSection), 3) & "," & Math.Round(PFk / (PressureDivider * MySLcomb.Ls), 1) & "," & Math.Round(Active2d / (PressureDivider * MySLcomb.Ls), 1)
                    RS2D = RS2D & "," & Math.Round(Pwh / (PressureDivider * MySLcomb.Ls), 1) & "," & Math.Round(Qact(NsubSection) / PressureDivider, 3) & vbCrLf
                End If
                If MySLcomb.IntelligentSearch = True And NsubSection > 1 Then
                    AngleMin = Math.Min(MySLcomb.ThetaPanel(NsubSection), MySLcomb.ThetaPanel2(NsubSection)) - Amminus
                    AngleMin = Math.Max(1, AngleMin)
                    Anglemax = Math.Max(MySLcomb.ThetaPanel(NsubSection), MySLcomb.ThetaPanel2(NsubSection)) + Amplus
                    Anglemax = Math.Max(30, Anglemax)
                End If
            Next
            RS3D = " " & vbCrLf & RS3D
            RS2D = " " & vbCrLf & RS2D
            ' Here row 0 is set to zero instead of repeating row 1.
            MySLcomb.FSsimpleWedge(0) = 0.0#
            MySLcomb.FSpanel(0) = 0.0#
            MySLcomb.ThetaPanel(0) = 0.0#
            MySLcomb.ThetaPanel2(0) = 0.0#

        End Sub
        ''' <summary>
        ''' Total vertical surcharge on the strip from MyXo to MyXf at panel length Ls. It builds a
        ''' planar surface from (MyXo, Ybase) to the ground at EL(0), slices it, adds the uniform q
        ''' to each slice's modelled load and sums them. It reads this instance's DSindex, X, Top,
        ''' EL, Windex, Y, Ls and q.
        ''' </summary>
        Public Function VerticalSurcharge(ByVal MyXo As Double, ByVal MyXf As Double, ByRef Ybase As Double, ByRef MyB As Boring, ByRef MySoils() As Soil, ByRef MyN As Integer, ByRef DS As MOD_DesignSections.DesignSection, ByRef tempUserCode As MOD_SoilCodes.General_SoilCode) As Double
            Dim Qx As Double
            Dim CurrentSlope As MOD_SlopeStabl.SlopePoint
            Dim MyXini As Double
            Dim MypointS As ModMain.Dpoint
            Dim MypointE As ModMain.Dpoint
            Dim XwaveA, XwaveB As Double
            Dim PointZZ() As Double
            Dim PointZZ2() As Double
            Dim Ms As Double
            Dim iii As Integer
            ' Any failure jumps to the return and yields the sum reached so far, 0 if no slice was
            ' added.
            On Error GoTo L1
            Dim SC1 As New SlidingSurface
            Dim SL1 As New ModBorings.SurfaceLine
            ReDim SL1.PT(1)
            Dim SearchD As MOD_SlopeStabl.SlopeSearch = ModMain.DesignSections(DSindex).SlopeSR(0)
            SearchD.UseUserSurface = True
            SearchD.UseTensionCrack = False
            SearchD.Xc = X
            SearchD.Yc = Top
            SearchD.UseTensionCrack = False
            ' Aims at about three slices across the strip: a 3-unit strip gives a spacing of 1.
            SearchD.DX = CDbl(System.Math.Abs(MyXf - MyXo) / 3)
            SearchD.nMIN = CDbl(2)
            SC1.SetGroundSurfaceArray(MyN, DS, PointZZ, PointZZ2, True)
            ' A zero-width strip carries no load, and returning early avoids a zero slope
            ' denominator.
            If MyXo - MyXf = 0 Then
                Return Qx
            Else
                ' Slope from the base point to the ground at EL(0). For the call in PanelStability
                ' this is −1/tanθ, the same plane the slice solution uses.
                Ms = (Ybase - EL(0)) / (MyXo - MyXf)
            End If

            SL1.PT(1).X = MyXo
            SL1.PT(1).Y = Ybase
            Find_Line_StageIntersection(True, SL1.PT(1).X, SL1.PT(1).Y, Ms, DS.Stages(MyN), SL1.PT(0).X, SL1.PT(0).Y)
            SC1.SetSlices(MyN, -1, DS, MyB, MySoils, SearchD, CurrentSlope, 5, Windex, tempUserCode, True, PointZZ, PointZZ2, DS.UseCustomLineMode, MypointS, MypointE, XwaveA, XwaveB, SL1, False, False, MyXini, True)
            SC1.Qy_Slice(MyN, Y - Ls / 2, Y + Ls / 2, SC1, SearchD, DS, tempUserCode, -1, 0, False, 1, False, CurrentSlope)
            For iii = 0 To SC1.Slices.GetUpperBound(0)
                ' Slice load plus q × width, times panel length; q 10 on a 0.5 slice adds 5 before
                ' the Ls factor.
                SC1.Slices(iii).QsurY = SC1.Slices(iii).QsurY + SC1.Slices(iii).DX * q
                Qx = Qx + SC1.Slices(iii).QsurY * Ls
            Next
L1:
            Return Qx
        End Function
        ''' <summary>
        ''' Two lists are equal when their serialized text matches at version 9.058 with comma
        ''' delimiters. Nothing and a list compare by their upper-bound line, and an empty name
        ''' matches a single space because ToString stores one.
        ''' </summary>
        Public Function CompareSlurryCombs(ByVal MyComb1() As SlurryCombination, ByVal MyComb2() As SlurryCombination) As Boolean
            Dim MyVER As Double = 9.058
            Dim DIVS As String = ","
            Return SaveCombsToString(MyComb1, MyVER, DIVS) = SaveCombsToString(MyComb2, MyVER, DIVS)
        End Function
        ''' <summary>
        ''' Draws a table with one column per parameter and one 20-pixel row per combination under a
        ''' 40-pixel header, then optional notes based on the first combination's flags. Returns the
        ''' height used. MySL must hold at least one entry.
        ''' </summary>
        Public Function PrintSlurryCombinations(ByVal MySL() As SlurryCombination, ByVal MyXo As Integer, ByVal MyYo As Integer, ByRef ev As System.Drawing.Printing.PrintPageEventArgs) As Integer
            Dim MaxCol As Integer
            Dim i, j As Integer
            ' Columns 0 and 1 of Sstring hold labels and units, so combination k goes in column k
            ' + 2; three combinations give MaxCol 4.
            MaxCol = MySL.GetUpperBound(0) + 2
            Dim startpnt As PointF
            Dim endpnt As PointF
            Dim TitleSize As Integer = 14
            Dim GraphH As Double = MyYo
            Dim GraphX As Double = MyXo
            Dim GraphP As New Font("Times New Roman", TitleSize, FontStyle.Bold)
            Dim Pen As New Pen(Color.Black)
            Dim Brush1 As New SolidBrush(Color.Black)
            Dim Brush2 As New SolidBrush(Color.Black)

            Dim Sstring(14, MaxCol) As String
            Dim XmatrixWidth(14) As Integer
            Dim DeltaPane As Rectangle
            Dim PaneRight As Double
            Dim PaneLeft As Single
            Dim PaneUP As Single
            Dim PaneW As Single
            Dim PaneH As Single
            Dim PaneDown As Single
            Dim Ystring As String
            Dim Xs As Integer
            Dim iCount As Integer

            Sstring(1, 0) = "No"
            Sstring(2, 0) = "Boring"
            Sstring(3, 0) = "Length"
            Sstring(4, 0) = "Width"
            Sstring(5, 0) = "Depth"
            Sstring(6, 0) = "Slurry at"
            Sstring(7, 0) = "g Slurry"
            Sstring(8, 0) = "Surch. q"
            Sstring(9, 0) = "q Pattern"
            Sstring(10, 0) = "Cside R"
            Sstring(11, 0) = "Delta Fr"
            Sstring(12, 0) = "Delta c"
            Sstring(13, 0) = "Delta g"
            Sstring(14, 0) = "Depth to GWT"
            If MODprojectInfo.GeneralInfo.UnitSystem = 1 Then
                Sstring(1, 1) = "  "
                Sstring(2, 1) = "  "
                Sstring(3, 1) = "(ft)"
                Sstring(4, 1) = "(ft)"
                Sstring(5, 1) = "(ft)"
                Sstring(6, 1) = "(ft)"
                Sstring(7, 1) = "(pcf)"
                Sstring(8, 1) = "(psf)"
                Sstring(9, 1) = " - "
                Sstring(10, 1) = "(%)"

                Sstring(11, 1) = "(deg)"
                Sstring(12, 1) = "(psf)"
                Sstring(13, 1) = "(pcf)"
                Sstring(14, 1) = "(ft)"
            ElseIf MODprojectInfo.GeneralInfo.UnitSystem = 2 Then
                Sstring(1, 1) = "  "
                Sstring(2, 1) = "  "
                Sstring(3, 1) = "(m)"
                Sstring(4, 1) = "(m)"
                Sstring(5, 1) = "(m)"
                Sstring(6, 1) = "(m)"
                Sstring(7, 1) = "(kN/m3)"
                Sstring(8, 1) = "(kPa)"
                Sstring(9, 1) = " - "
                Sstring(10, 1) = "(%)"

                Sstring(11, 1) = "(deg)"
                Sstring(12, 1) = "(kPa)"
                Sstring(13, 1) = "(kN/m3)"
                Sstring(14, 1) = "(m)"
            End If
            For j = 2 To MaxCol
                Sstring(1, j) = j - 2
                Sstring(2, j) = MySL(j - 2).BoringN
                Sstring(3, j) = Math.Round(MySL(j - 2).Ls, 2)
                Sstring(4, j) = Math.Round(MySL(j - 2).W, 2)
                Sstring(5, j) = Math.Round(MySL(j - 2).Dtrench, 2)
                Sstring(6, j) = Math.Round(MySL(j - 2).Dslurry, 2)
                ' The printed slurry unit weight includes its variation, while "Slurry at" shows
                ' Dslurry without svDslurry.
                Sstring(7, j) = Math.Round(MySL(j - 2).Gsl + MySL(j - 2).svGSL, 2)
                ' Uniform q and the pattern index exclude each other: only one of the two cells
                ' carries a value.
                If MySL(j - 2).UseCustomQ = True Then
                    Sstring(8, j) = "N/A"
                Else
                    Sstring(8, j) = Math.Round(MySL(j - 2).q, 2)
                End If

                If MySL(j - 2).UseCustomQ = True Then
                    Sstring(9, j) = Math.Round(MySL(j - 2).Qindex, 0)
                Else
                    Sstring(9, j) = "N/A"
                End If
                Sstring(10, j) = Math.Round(MySL(j - 2).Cred, 3)
                Sstring(11, j) = Math.Round(MySL(j - 2).svf, 2)
                Sstring(12, j) = Math.Round(MySL(j - 2).svc, 2)
                Sstring(13, j) = Math.Round(MySL(j - 2).svG, 2)
                ' Depth to groundwater = surface elevation EL(0) − WaterEL, so EL must be filled.
                Sstring(14, j) = Math.Round(MySL(j - 2).EL(0) - MySL(j - 2).WaterEL, 2)
            Next
            XmatrixWidth(1) = 80
            ' Each width comes from the label length: "Boring" (6 characters) gives 6 × 5.2 + 15 =
            ' 46 pixels.
            For i = 1 To 14
                XmatrixWidth(i) = Sstring(i, 0).Length * 5.2 + 15
            Next

            'Print table title
            ev.Graphics.DrawString("Table 4: Slurry Analysis Combinations", GraphP, Brush1, MyXo, MyYo)
            GraphH = GraphH + 25
            PaneLeft = GraphX
            iCount = GraphX
            XmatrixWidth(0) = 0
            For iLine = 1 To 14
                PaneW = XmatrixWidth(iLine)
                PaneH = 40
                ' Each column starts where the previous one ended; width 0 at index 0 makes the
                ' first column start at GraphX.
                iCount = iCount + XmatrixWidth(iLine - 1)
                PaneLeft = iCount
                PaneUP = GraphH
                ev.Graphics.DrawRectangle(Pen, PaneLeft, PaneUP, PaneW, PaneH)

                'Print Title in Italic
                GraphP.Dispose()
                GraphP = New Font("Times New Roman", 8, FontStyle.Italic)
                ' Text is roughly centred by taking 2.5 pixels per character off the cell midpoint
                ' (3 pixels for values).
                Xs = CInt(PaneLeft + (PaneW / 2) - Sstring(iLine, 0).Length * 2.5)
                ev.Graphics.DrawString(Sstring(iLine, 0), GraphP, Brush1, Xs, GraphH + 10)
                GraphP.Dispose()
                GraphP = New Font("Times New Roman", 8, FontStyle.Regular)
                Xs = CInt(PaneLeft + (PaneW / 2) - Sstring(iLine, 1).Length * 2.5)
                ev.Graphics.DrawString(Sstring(iLine, 1), GraphP, Brush1, Xs, GraphH + 25)

                For j = 2 To MaxCol
                    ' Row j − 2 sits 20 pixels below the previous row, under the 40-pixel header.
                    PaneDown = PaneUP + PaneH + 20 * (j - 2)
                    ev.Graphics.DrawRectangle(Pen, PaneLeft, PaneDown, PaneW, 20)
                    Xs = CInt(PaneLeft + (PaneW / 2) - Sstring(iLine, j).Length * 3)
                    ev.Graphics.DrawString(Sstring(iLine, j), GraphP, Brush1, Xs, PaneDown + 5)
                Next
            Next
            ' Notes follow the last drawn row and reflect only the first combination's settings.
            If MySL(0).UseActive2D = True Then
                GraphP.Dispose()
                GraphP = New Font("Times New Roman", 8, FontStyle.Regular)
                Ystring = "Active pressure method used for 2D-Solutions."
                PaneDown = PaneDown + 20
                ev.Graphics.DrawString(Ystring, GraphP, Brush1, GraphX, PaneDown)
            End If
            If MySL(0).UseFSNoWater = True Then
                GraphP.Dispose()
                GraphP = New Font("Times New Roman", 8, FontStyle.Regular)
                Ystring = "NOTE: FACTOR OF SAFETY DEFINITION = (Pfluid-Pwater)/ Pdrive, Pdrive does not include Pwater"
                PaneDown = PaneDown + 20
                ev.Graphics.DrawString(Ystring, GraphP, Brush1, GraphX, PaneDown)
                PaneH = PaneH + 20
            End If

            'the ratio for the tables is 20 pix per each row
            GraphP.Dispose()
            Pen.Dispose()
            Brush1.Dispose()
            Brush2.Dispose()
            ' Header height plus 20 per row plus a margin: three combinations give 40 + 80 + 20 =
            ' 140, or 160 with the water note.
            Return CInt(PaneH + 20 * MaxCol + 20)
        End Function
        ''' <summary>
        ''' Returns the text from Nstart up to the first MyChar found at or before Nfin, with or
        ''' without that character. "ab,cd" from 0 to 4 with "," gives "ab", or "ab," when
        ''' ExcludeLastChar is False. It returns "" when the character is not found or an index
        ''' falls outside the string.
        ''' </summary>
        Public Function GetTextToChar2(ByVal MyS As String, ByVal Nstart As Integer, ByVal Nfin As Integer, ByVal MyChar As String, ByVal ExcludeLastChar As Boolean) As String
            Dim MyCH1, MyCH2 As Integer
            Dim i As Integer
            Dim N1 As Integer
            Dim X As String
            Try
                For i = Nstart To Nfin
                    MyCH1 = Asc(MyS.Substring(i, 1))
                    MyCH2 = Asc(MyChar)
                    Try
                        X = MyS.Substring(i, 1)
                        X = MyS.Substring(i + 1, 1)
                    Catch ex As Exception
                    End Try
                    If MyCH1 = MyCH2 Then
                        N1 = i
                        If ExcludeLastChar = True Then
                            GetTextToChar2 = MyS.Substring(Nstart, N1 - Nstart)
                        Else
                            GetTextToChar2 = MyS.Substring(Nstart, N1 + 1 - Nstart)
                        End If
                        Exit Function
                    End If
                Next
                GetTextToChar2 = ""
            Catch ex As Exception
                GetTextToChar2 = ""
            End Try
        End Function
        ''' <summary>
        ''' Selects the 14-row summary or the 18-row table with the extra 2D forces.
        ''' </summary>
        Public Sub GenerateFSTHtable(ByRef SC As SlurryCombination, ByRef S(,) As String, ByRef IncludeHeadersB As Boolean, Optional ByVal ShowDetailed2d As Boolean = False)
            If ShowDetailed2d = False Then
                GenerateFSTHtableBase(SC, S, IncludeHeadersB)
            Else
                GenerateFSTHtableDetailed2D(SC, S, IncludeHeadersB)
            End If
        End Sub
        ''' <summary>
        ''' Fills S(parameter, column): column 0 holds labels, column 1 units, and columns 2 onward
        ''' one per elevation. Rows 0–13 match the base table; rows 14–17 add the 2D forces per unit
        ''' length. If EL is Nothing only the header area is sized, and every result array must be
        ''' at least as long as EL.
        ''' </summary>
        Public Sub GenerateFSTHtableDetailed2D(ByRef SC As SlurryCombination, ByRef S(,) As String, ByRef IncludeHeadersB As Boolean)
            Dim i As Integer
            Dim nE, nc As Integer
            Try
                nE = SC.EL.GetUpperBound(0)
            Catch ex As Exception
                nE = -1
            End Try
            ' One column per elevation plus the two header columns: 61 elevations give an upper
            ' bound of 62.
            nc = nE + 2
            ReDim S(17, nc)
            If IncludeHeadersB = True Then
                S(0, 0) = "Elevation"
                S(1, 0) = "Safety factor"
                S(2, 0) = "Safety factor"
                S(3, 0) = "Critical angle 3D"
                S(4, 0) = "Critical angle 2D"
                S(5, 0) = "Tc"
                S(6, 0) = "Tq"
                S(7, 0) = "cf.bot"
                S(8, 0) = "Tw.bot"
                S(9, 0) = "Qn"
                S(10, 0) = "Pf"
                S(11, 0) = "Pwbot"
                S(12, 0) = "Tres3D"
                S(13, 0) = "Freq"
                S(14, 0) = "Px.active2D"
                S(15, 0) = "Px.water2D"
                S(16, 0) = "Px.surcharge2D"
                S(17, 0) = "Px.res2D"
                S(13, 0) = "Freq"
                S(0, 1) = "(" & MODprojectInfo.GeneralInfo.UnitL & ")"
                S(1, 1) = "3D Analysis"
                S(2, 1) = "2D"
                S(3, 1) = "(degrees)"
                S(4, 1) = "(degrees)"
                S(5, 1) = "(" & MODprojectInfo.GeneralInfo.UnitF & ")"
                S(6, 1) = "(" & MODprojectInfo.GeneralInfo.UnitF & ")"
                S(7, 1) = "(" & MODprojectInfo.GeneralInfo.UnitF & ")"
                S(8, 1) = "(" & MODprojectInfo.GeneralInfo.UnitF & ")"
                S(9, 1) = "(" & MODprojectInfo.GeneralInfo.UnitF & ")"
                S(10, 1) = "(" & MODprojectInfo.GeneralInfo.UnitF & ")"
                S(11, 1) = "(" & MODprojectInfo.GeneralInfo.UnitF & ")"
                S(12, 1) = "(" & MODprojectInfo.GeneralInfo.UnitF & ")"
                S(13, 1) = "(" & MODprojectInfo.GeneralInfo.UnitF & ")"
                S(14, 1) = "(" & MODprojectInfo.GeneralInfo.UnitF & ")"
                S(15, 1) = "(" & MODprojectInfo.GeneralInfo.UnitF & ")"
                S(16, 1) = "(" & MODprojectInfo.GeneralInfo.UnitF & ")"
                S(17, 1) = "(" & MODprojectInfo.GeneralInfo.UnitF & ")"
            End If
            If nE >= 0 Then
                For i = 0 To nE
                    nc = i + 2
                    S(0, nc) = Math.Round(SC.EL(i), 3)
                    S(1, nc) = Math.Round(SC.FSpanel(i), 3)
                    S(2, nc) = Math.Round(SC.FSsimpleWedge(i), 3)
                    S(3, nc) = Math.Round(SC.ThetaPanel(i), 2)
                    S(4, nc) = Math.Round(SC.ThetaPanel2(i), 2)
                    S(5, nc) = Math.Round(SC.MyTc(i), 1)
                    S(6, nc) = Math.Round(SC.MyTq(i), 1)
                    S(7, nc) = Math.Round(SC.MyCf(i), 1)
                    S(8, nc) = Math.Round(SC.MyTw(i), 1)
                    S(9, nc) = Math.Round(SC.MyQn(i), 1)
                    S(10, nc) = Math.Round(SC.MyPf(i), 1)
                    S(11, nc) = Math.Round(SC.MyPub(i), 1)
                    S(12, nc) = Math.Round(SC.MyTres(i), 1)
                    S(13, nc) = Math.Round(SC.MyFXreq(i), 1)
                    S(14, nc) = Math.Round(SC.MyFactive2D(i), 1)
                    S(15, nc) = Math.Round(SC.MyFwater2D(i), 1)
                    S(16, nc) = Math.Round(SC.MyFsurcharge2D(i), 1)
                    S(17, nc) = Math.Round(SC.MyFres2D(i), 1)

                Next

            End If
        End Sub
        ''' <summary>
        ''' Same layout as the detailed table without the four 2D force rows.
        ''' </summary>
        Public Sub GenerateFSTHtableBase(ByRef SC As SlurryCombination, ByRef S(,) As String, ByRef IncludeHeadersB As Boolean)
            Dim i As Integer
            Dim nE, nc As Integer
            Try
                nE = SC.EL.GetUpperBound(0)
            Catch ex As Exception
                nE = -1
            End Try
            nc = nE + 2
            ReDim S(13, nc)
            If IncludeHeadersB = True Then
                S(0, 0) = "Elevation"
                S(1, 0) = "Safety factor"
                S(2, 0) = "Safety factor"
                S(3, 0) = "Critical angle 3D"
                S(4, 0) = "Critical angle 2D"
                S(5, 0) = "Tc"
                S(6, 0) = "Tq"
                S(7, 0) = "cf.bot"
                S(8, 0) = "Tw.bot"
                S(9, 0) = "Qn"
                S(10, 0) = "Pf"
                S(11, 0) = "Pwbot"
                S(12, 0) = "Tres3D"
                S(13, 0) = "Freq"
                S(0, 1) = "(" & MODprojectInfo.GeneralInfo.UnitL & ")"
                S(1, 1) = "3D Analysis"
                S(2, 1) = "2D"
                S(3, 1) = "(degrees)"
                S(4, 1) = "(degrees)"
                S(5, 1) = "(" & MODprojectInfo.GeneralInfo.UnitF & ")"
                S(6, 1) = "(" & MODprojectInfo.GeneralInfo.UnitF & ")"
                S(7, 1) = "(" & MODprojectInfo.GeneralInfo.UnitF & ")"
                S(8, 1) = "(" & MODprojectInfo.GeneralInfo.UnitF & ")"
                S(9, 1) = "(" & MODprojectInfo.GeneralInfo.UnitF & ")"
                S(10, 1) = "(" & MODprojectInfo.GeneralInfo.UnitF & ")"
                S(11, 1) = "(" & MODprojectInfo.GeneralInfo.UnitF & ")"
                S(12, 1) = "(" & MODprojectInfo.GeneralInfo.UnitF & ")"
                S(13, 1) = "(" & MODprojectInfo.GeneralInfo.UnitF & ")"
            End If
            If nE >= 0 Then
                For i = 0 To nE
                    nc = i + 2
                    S(0, nc) = Math.Round(SC.EL(i), 3)
                    S(1, nc) = Math.Round(SC.FSpanel(i), 3)
                    S(2, nc) = Math.Round(SC.FSsimpleWedge(i), 3)
                    S(3, nc) = Math.Round(SC.ThetaPanel(i), 2)
                    S(4, nc) = Math.Round(SC.ThetaPanel2(i), 2)
                    S(5, nc) = Math.Round(SC.MyTc(i), 1)
                    S(6, nc) = Math.Round(SC.MyTq(i), 1)
                    S(7, nc) = Math.Round(SC.MyCf(i), 1)
                    S(8, nc) = Math.Round(SC.MyTw(i), 1)
                    S(9, nc) = Math.Round(SC.MyQn(i), 1)
                    S(10, nc) = Math.Round(SC.MyPf(i), 1)
                    S(11, nc) = Math.Round(SC.MyPub(i), 1)
                    S(12, nc) = Math.Round(SC.MyTres(i), 1)
                    S(13, nc) = Math.Round(SC.MyFXreq(i), 1)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Builds ten two-line labels with a value column for this instance's inputs. The Cred cell
        ''' gets "+base" when base cohesion is also reduced, and the surcharge cell gets "+ model"
        ''' when custom loads are used.
        ''' </summary>
        Public Sub GenerateInputTable(ByRef S(,) As String, ByVal ID As String)
            ReDim S(9, 2)
            S(0, 0) = "Name"
            S(0, 1) = "-"
            S(1, 0) = "Design"
            S(1, 1) = "Section"
            S(2, 0) = "Stage"
            S(2, 1) = "number"
            S(3, 0) = "Panel"
            S(3, 1) = "length " & MODprojectInfo.GeneralInfo.UnitL
            S(4, 0) = "Panel"
            S(4, 1) = "width " & MODprojectInfo.GeneralInfo.UnitL
            S(5, 0) = "Panel"
            S(5, 1) = "depth " & MODprojectInfo.GeneralInfo.UnitL
            S(6, 0) = "Slurry"
            S(6, 1) = "g " & MODprojectInfo.GeneralInfo.UnitDS
            S(7, 0) = "Side reduce"
            S(7, 1) = "cRed (%)"
            S(8, 0) = "Surcharge"
            S(8, 1) = MODprojectInfo.GeneralInfo.UnitS
            S(9, 0) = "2D analysis"
            S(9, 1) = "method"


            S(0, 2) = ID
            S(1, 2) = DSindex
            S(2, 2) = MyStage
            S(3, 2) = Math.Round(Ls, 3)
            S(4, 2) = Math.Round(W, 3)
            S(5, 2) = Math.Round(Dtrench, 3)
            S(6, 2) = Math.Round(Gsl, 3)
            S(7, 2) = Math.Round(Cred, 2)
            If ApplyCreductionToBase = True Then S(7, 2) = S(7, 2) & "+base"
            If UseCustomQ = False Then
                S(8, 2) = Math.Round(q, 2)
            Else
                S(8, 2) = Math.Round(q, 2) & "+ model"
            End If
            If UseActive2D = True Then S(9, 2) = "Ka" Else S(9, 2) = "Wedge"
        End Sub
        ''' <summary>
        ''' Converts lengths by U.L, unit weights by U.g and stresses by U.c, with optional rounding
        ''' to the matching digit counts. X, Y, Top, SlurryEL, WaterEL, MyMesh and the angle
        ''' variation svf are left unchanged.
        ''' </summary>
        Public Sub ModifyUnits_TrenchComb(ByRef T As SlurryCombination, ByVal U As UnitConversion, ByVal DoRound As Boolean)
            Dim ix As Integer
            With T
                .Dslurry = .Dslurry * U.L
                .Dtrench = .Dtrench * U.L
                .W = .W * U.L
                .Ls = .Ls * U.L
                ' The try covers a Nothing EL array, in which case the elevations are skipped.
                Try
                    For ix = 0 To .EL.GetUpperBound(0)
                        .EL(ix) = .EL(ix) * U.L
                    Next
                Catch ex As Exception
                End Try
                .Gsl = .Gsl * U.g
                ' Surcharge converts with the stress factor, like cohesion.
                .q = .q * U.c
                .svc = .svc * U.c
                .svG = .svG * U.g
                .svGSL = .svGSL * U.g
                .svW = .svW * U.L
                If DoRound = True Then
                    .Dslurry = Math.Round(.Dslurry, U.rL)
                    .Dtrench = Math.Round(.Dtrench, U.rL)
                    Try
                        For ix = 0 To .EL.GetUpperBound(0)
                            .EL(ix) = Math.Round(.EL(ix), U.rL)
                        Next
                    Catch ex As Exception
                    End Try
                    .Gsl = Math.Round(.Gsl, U.rg)
                    .Ls = Math.Round(.Ls, U.rL)
                    .svW = Math.Round(.svW, U.rL)
                    .W = Math.Round(.W, U.rL)
                    .q = Math.Round(.q, U.rc)
                    .svc = Math.Round(.svc, U.rc)
                    .svG = Math.Round(.svG, U.rg)
                    .svGSL = Math.Round(.svGSL, U.rg)


                End If
            End With
        End Sub
        ''' <summary>
        ''' Only the vertical axis is rescaled and retitled with the length unit; the horizontal
        ''' axis is left as it is.
        ''' </summary>
        Public Sub ModifyUnits_GraphAxis(ByRef G As GraphSetting, ByVal U As UnitConversion, ByVal I As ProjectInformation, ByVal DoRound As Boolean)
            G.Ytitle = "El. " & I.UnitL
            G.Ymax = G.Ymax * U.L
            G.Ymin = G.Ymin * U.L
            G.MajorGridY = G.MajorGridY * U.L
            G.MinorGridY = G.MinorGridY * U.L
            If DoRound = True Then
                G.Ymax = Math.Round(G.Ymax, U.rL)
                G.Ymin = Math.Round(G.Ymin, U.rL)
                G.MajorGridY = Math.Round(G.MajorGridY, U.rL)
                G.MinorGridY = Math.Round(G.MinorGridY, U.rL)
            End If
        End Sub
        ''' <summary>
        ''' Removes entry n by shifting later entries down one place and shortening the array.
        ''' Example: four entries with n = 1 become entries 0, 2, 3. A single-entry array becomes
        ''' Nothing. Any error, such as a Nothing array or a negative n, is swallowed and leaves the
        ''' array unchanged.
        ''' </summary>
        Public Sub EraseComb(ByRef S1() As SlurryCombination, ByRef n As Integer)
            Try
                Dim i, j As Integer
                j = S1.GetUpperBound(0)
                If j = 0 Then
                    S1 = Nothing
                    Exit Sub
                End If
                ' When n is the last index nothing shifts and the resize alone drops it.
                If n < j Then
                    For i = n To j - 1
                        S1(i) = S1(i + 1)
                    Next
                Else
                End If
                ReDim Preserve S1(j - 1)
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Draws only when this combination belongs to the given design section and stage.
        ''' </summary>
        Public Sub Draw_FS(ByRef g As Graphics, ByVal MyN As Integer, ByVal MyG As GraphSetting, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyGS As GraphSetting, ByRef MyFont As Font, ByRef OptShow3D As Boolean, ByRef OptShow2D As Boolean, ByRef DSindex1 As Integer)

            If BelongsToDSandStage(DSindex1, MyN) = False Then Exit Sub
            Call Draw_FS(g, MyN, MyG, SCLDraw, Xo, Yo, MyGS, MyFont, OptShow3D, OptShow2D)
        End Sub
        ''' <summary>
        ''' Shades the trench band from EL(0) to the bottom, then plots the 2D factor dashed and the
        ''' 3D factor solid against elevation, in this combination's colour. Any error stops drawing
        ''' silently.
        ''' </summary>
        Public Sub Draw_FS(ByRef g As Graphics, ByVal MyN As Integer, ByVal MyG As GraphSetting, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyGS As GraphSetting, ByRef MyFont As Font, ByRef OptShow3D As Boolean, ByRef OptShow2D As Boolean)
            On Error GoTo L0
            Dim TAllY, TAllX, Talln, CH, k As Integer
            Dim AcZ As New System.Drawing.Pen(Color.DarkGray)
            AcZ.Width = 3
            ModMain.DrawResultsSettings(10).UseLine = True
            Dim TAl1, TAl2, TallA, TALls, TALC, UNITa As Integer
            Dim coloring As Color = Color.FromArgb(30, 255, 50, 25)
            Dim HTB As New SolidBrush(coloring)
            Dim brush2 As New SolidBrush(Color.Black)
            Dim Scx, Scy As Double
            Scx = MyG.ScaleX
            Scy = MyG.ScaleY
            Dim TextStr As String
            Dim DeltaPac As Integer = 2
            Dim PacW As Integer
            Dim PacH As Integer
            If MODprojectInfo.GeneralInfo.UnitSystem = 6 Then DeltaPac = 4
            TextStr = " "
            'Get coords for stage data
            TAl1 = Yo + (MyG.Ymax - EL(0)) * Scy
            TAl2 = Yo + (MyG.Ymax - EL(EL.GetUpperBound(0))) * Scy
            TallA = Xo + (X - MyG.Xmin) * Scx
            ' A custom zero-X location overrides the computed horizontal pixel position.
            If MyGS.CustomLocateZeroX = True Then
                TallA = MyGS.CustomLocation.X
            End If
            ' Three overlapping fills with alpha 30 at widths 1.5, 1.25 and 1 make the band darker
            ' toward its left edge.
            PacW = 1.5 * MyGS.ScaleX
            PacH = TAl2 - TAl1
            g.FillRectangle(HTB, TallA, TAl1, PacW, PacH)
            PacW = 1.25 * MyGS.ScaleX
            PacH = TAl2 - TAl1
            g.FillRectangle(HTB, TallA, TAl1, PacW, PacH)
            PacW = 1 * MyGS.ScaleX
            PacH = TAl2 - TAl1
            g.FillRectangle(HTB, TallA, TAl1, PacW, PacH)
            Dim SeriesST As New DataSeriesSettings
            Call DefaultSingleDataSeriesSettings(SeriesST, MyColor)
            Dim SeriesST2 As New DataSeriesSettings
            Call DefaultSingleDataSeriesSettings(SeriesST2, MyColor)
            SeriesST2.MyPen.DashStyle = Drawing2D.DashStyle.Dash
            If OptShow2D = True Then
                Call Draw_NewSingleArrayGraph(g, FSsimpleWedge, EL, 1, MyG, SeriesST2, SCLDraw, X, Xo, Yo, Show_MinMax, TextStr, 2, DrawResultsSettings(36).MyFillBrush, False, MyGS, DeltaPac, MyFont)
            End If
            If OptShow3D = True Then
                Call Draw_NewSingleArrayGraph(g, FSpanel, EL, 1, MyG, SeriesST, SCLDraw, X, Xo, Yo, Show_MinMax, TextStr, 2, DrawResultsSettings(35).MyFillBrush, False, MyGS, DeltaPac, MyFont)
            End If
            TAllY = TAllY
            AcZ.Dispose()
            HTB.Dispose()
            brush2.Dispose()
            Exit Sub
L0:
        End Sub
        ''' <summary>
        ''' Largest 3D factor but never less than 2; if FSpanel is Nothing the error handler returns
        ''' 2.
        ''' </summary>
        Public Function DetermineFSmax() As Double
            On Error GoTo L0
            Dim i As Integer, MyF As Double
            MyF = 2
            For i = 0 To FSpanel.GetUpperBound(0)
                MyF = Math.Max(MyF, FSpanel(i))
            Next
L0:
            Return MyF
        End Function
        ''' <summary>
        ''' True only when both the design section index and the stage match.
        ''' </summary>
        Function BelongsToDSandStage(ByRef D1 As Integer, ByRef MyN As Integer) As Boolean
            If DSindex = D1 And MyStage = MyN Then BelongsToDSandStage = True
        End Function
        ''' <summary>
        ''' Returns 0 if Array_FindMax fails, because execution resumes with MyF still at 0.
        ''' </summary>
        Function ReturnMaxFS() As Double
            On Error Resume Next
            Dim MyF As Double = 0
            MyF = Array_FindMax(FSpanel)
            Return MyF
        End Function
    End Class
    ''' <summary>
    ''' Module-level count; ResetSlurryCombination sets it to 0.
    ''' </summary>
    Public nSlurryCombs As Integer
    ''' <summary>
    ''' Index of the combination currently shown.
    ''' </summary>
    Public CurrentSLcomb As Integer = 0
    ''' <summary>
    ''' Shared list of combinations; AnalyzeTrenchStabilityT writes results into it by index.
    ''' </summary>
    Public SLcomb() As SlurryCombination

End Module
