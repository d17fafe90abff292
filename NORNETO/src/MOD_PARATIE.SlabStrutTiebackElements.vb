' Builds the text records of a PAR input file: per-stage support elements (slab, trus and ELPL
' spring lines), plus soil elastic and wall material lines. Each support builder turns per-support
' section and force values into per-unit-wall-length values by dividing by the spacing SP.S, and
' picks an area or inertia conversion from the unit code MyU or from MyI.ConvDX. The builders
' overwrite the ByRef CalcString1 with a human-readable derivation of those numbers, indented by
' tempSpace1, and return the element line itself. The global flag OptionIgnoreParatieCommentsB can
' suppress that derivation for the slab and strut trus builders only. The stage index MyN selects
' that stage's prestress and capacity from the Support arrays.
Option Strict Off
Option Explicit On

Imports System.math
Imports System.Reflection
Imports DevExpress.Utils.Drawing


''' <summary>
''' WORKING CLASS STRING &amp; STRING()
''' SINGLE SUPPORT MUST CONTAIN INFORMATION TO CREATE CM &amp; PAR
''' FOR MULTI-SUPPORT IMPLEMENTS MULTI LAYER BEDDING SPRINGS
''' </summary>
''' <remarks></remarks>
Partial Module MOD_PARATIE
    ''' <summary>
    ''' Returns one line of an ELPL element from a soil layer
    ''' </summary>
    ''' <param name="SL"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PAR_ADD_SOILelastic(ByRef SL As Soil) As String
        '====================================================================
        Dim MySoil As String 'holds output
        ' SpringType picks the soil model keyword. Types 0 and 3 give the same "Young E Eur"
        ' record, so the two differ only upstream.
        Select Case SL.SpringType
            Case 0 'non linear       
                MySoil = "Young " & SL.E & " " & SL.Eur
            Case 1 'moduli
                ' The second value is the unload/reload ratio Eur/E rather than Eur itself, e.g.
                ' E=10000 and Eur=30000 give 3. An E of zero gives an infinite or NaN ratio.
                MySoil = "Moduli " & SL.E & " " & SL.Eur / SL.E & " " & SL.Coefv & " " & SL.Coefh & " " & SL.Pref & " " & SL.m
            Case 2 'winkler
                ' MySoil is still Nothing here, and VB concatenation treats it as an empty string,
                ' so the record starts with "Winkler".
                MySoil = MySoil & "Winkler " & SL.f & " " & SL.kur
            Case 3 'Ely (2005)
                MySoil = "Young " & SL.E & " " & SL.Eur
        End Select
        ' A SpringType outside 0 to 3 leaves MySoil as Nothing, which VB compares equal to "". The
        ' function then ends without a Return and yields Nothing instead of a line.
        If MySoil <> "" Then
            MySoil = MySoil & vbCrLf
            Return MySoil
        Else
        End If
    End Function
    ''' <summary>
    ''' PARATIE ADD MATERIALS
    ''' </summary>
    ''' <param name="MyW">wall</param>
    ''' <param name="MyI">PROJET INFORMATION</param>
    ''' <param name="nW">nW  wall name</param>
    ''' <returns>String for PAR file</returns>
    ''' <remarks></remarks>
    Public Function PAR_ADD_MAT(ByRef MyW As Wall, ByRef MyI As ProjectInformation, ByRef nW As String, ByVal MyU As Integer) As String
        Dim MyString As String
        ' Default modulus factor 1000 applies to unit codes 0 and 2. Code 1 uses 144, the square
        ' inches in a square foot, so a per-square-inch modulus becomes per square foot. Codes
        ' above 2 take the project's own factor.
        Dim myConvE As Double = 1000
        If MyU = 1 Then myConvE = 144 'english units
        If MyU > 2 Then myConvE = MyI.ConvE
        ' Two material records are written for each wall, named by suffixing the wall name with
        ' _STEEL and _CONC. Supports elsewhere presumably reference those names through their mat
        ' argument.
        MyString = "mate " & nW & "_STEEL" & " " & MyW.Esteel * myConvE & vbCrLf
        MyString = MyString & "mate " & nW & "_CONC" & " " & MyW.Econc * myConvE & vbCrLf
        Return MyString
    End Function
    ''' <summary>
    ''' Generates multiple lines of code describing a single slab
    ''' </summary>
    ''' <param name="EleName">UNIQUE ELEMENT NAME</param>
    ''' <param name="SP">Support</param>
    ''' <param name="SL">slab object</param>
    ''' <param name="MyN">active stage</param>
    ''' <param name="IgnoreInertia">bypasses bending</param>
    ''' <param name="mat">material name</param>
    ''' <param name="Estandard"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PAR_GEN_SLAB(ByRef ename As String,
                                 ByRef SP As Support,
                                 ByRef SL As Slab,
                                 ByVal MyN As Integer,
                                 ByVal IgnoreInertia As Boolean,
                                 ByVal mat As String,
                                 ByVal Estandard As Double,
                                 ByVal MyU As Integer,
                                 ByRef MyI As ProjectInformation,
                                 ByRef CalcString1 As String,
                                 ByRef tempSpace1 As String) As String

        ' inConv converts section area to square output length units and IeConv converts the
        ' moment of inertia. The default 144 and 20736 are 12^2 and 12^4 for inches to feet.
        Dim myEng As String = ""
        Dim inConv As Double = 144 '12x12 inches/feet
        Dim IeConv As Double = 20736    '12x12x12x12 inches/feet
        ' Unit code 2 uses 100^2 and 100^4. Codes above 2 invert ConvDX squared and to the fourth
        ' power, so dividing by these factors multiplies by ConvDX^2 or ConvDX^4.
        If MyU = 2 Then
            inConv = 100 * 100
            IeConv = inConv * inConv
        End If
        If MyU > 2 Then
            inConv = 1 / (MyI.ConvDX ^ 2)
            IeConv = 1 / (MyI.ConvDX ^ 4)
        End If

        Dim myTempString As String

        Dim MyLoad As Double
        ' Stiffness per unit wall length is Ixx/IeConv/S scaled by the slab-to-reference modulus
        ' ratio, and is then reduced by MomentEffective percent. Example: Ixx=1000 in^4, S=10 ft,
        ' E equal to Estandard, MomentEffective 50 gives 1000/20736/10*0.5 = 0.002411 ft^4/ft.
        Dim MyStiffness As Double = SL.Ixx / IeConv / SP.S * (SL.E / Estandard)
        ' The axial area is not reduced by MomentEffective, only by spacing and the modulus ratio.
        ' Example: A=20 in^2, S=10 ft gives 20/144/10 = 0.01389 ft^2/ft.
        Dim myArea As Double = SL.A / inConv / SP.S * (SL.E / Estandard)

        'adjust stiffness by moment effective percentage
        MyStiffness = MyStiffness * SP.MomentEffective / 100

        ' All of the slab derivation text is skipped when the comment option is on, so CalcString1
        ' then keeps whatever the caller passed in.
        If Not (OptionIgnoreParatieCommentsB) Then
            CalcString1 = tempSpace1 & "*Support at Elevation " & SP.Z & " " & MyI.UnitL & " is a slab with slab section " & SL.Name & vbCrLf
            CalcString1 = CalcString1 & tempSpace1 & "*Calculate Slab Equivalent Area/Unit L: Area/L= (Area/ConvA) /  Spacing x [Eslab / Estandard]  " & vbCrLf
            CalcString1 = CalcString1 & tempSpace1 & "*Area/L= (" & Math.Round(SL.A, 4) & MyI.UnitA & "/" & inConv & MyI.UnitA & ")/" & MyI.UnitL & "2) /" & SP.S & " " & MyI.UnitL & " x (" & SL.E & " " & MyI.UnitE & "/" & Estandard & MyI.UnitE & ") = " & Math.Round(myArea, 6) & " " & MyI.UnitL & "^2/" & MyI.UnitL & vbCrLf
        End If
        ' The slab dead load SL.W is taken as an area (panel) load. It is turned into a line load
        ' per unit wall length just below.
        MyLoad = SL.W '[kN/m^2 or kips/ft^2] model as panel load

        ' Ignoring inertia zeroes only the bending stiffness. The area and the load still go into
        ' the slab line.
        If IgnoreInertia Then
            MyStiffness = 0
            If Not (OptionIgnoreParatieCommentsB) Then CalcString1 = CalcString1 & tempSpace1 & "* User has selected to ignore slab stiffness" & vbCrLf
        Else
            If Not (OptionIgnoreParatieCommentsB) Then CalcString1 = CalcString1 & tempSpace1 & "* Slab stiffness/Unit Length = Ixx/L x  Moment Connection Effective%= (" _
                                                 & SL.Ixx & MyI.UnitI & "/" & IeConv & MyI.UnitI & ")/" _
                                                 & SP.S & " " & MyI.UnitL & " x (" & SL.E & " " & MyI.UnitE _
                                                 & "/" & Estandard & MyI.UnitE & ") x (" & SP.MomentEffective & "/100) =" _
                                                 & MyStiffness & MyI.UnitL & " " & MyI.UnitL & "^4/" & MyI.UnitL & vbCrLf

        End If
        'no load transfers
        If SP.MomentEffective = 0 Then MyLoad = 0
        ' A pinned connection (MomentEffective 0) transfers no load, so the load stays zero.
        ' Otherwise the load is W times slab width Bf (converted by ConvDX) divided by spacing.
        ' Example: W=0.1, Bf*ConvDX=5, S=10 gives 0.05.
        If MyLoad <> 0 Then MyLoad = MyLoad * SL.Bf * MyI.ConvDX / SP.S 'panel load, convert from [kN/m/m or psf] to distributed load [kN/m^2 or ksf]
        If Not (OptionIgnoreParatieCommentsB) Then
            CalcString1 = CalcString1 & tempSpace1 & "* Unfactored loads: Live= " & SP.wL(MyN) & ", Slab dead load wD1= " & Math.Round(SL.W, 3) _
                                & " on slab width: " & Math.Round(SL.Bf, 3) & MyI.UnitD & vbCrLf
            If MyLoad <> 0 Then
                CalcString1 = CalcString1 & tempSpace1 & "* Slab load adjusted to account for support spacing Wd = wD1 x  Slab width/Support Spacing  = " _
                                    & Math.Round(SL.W, 3) & "x" & Math.Round(SL.Bf * MyI.ConvDX, 3) & MyI.UnitL & " /" _
                                    & Math.Round(SP.S, 3) & MyI.UnitL & "= " & Math.Round(MyLoad, 5) & vbCrLf
            End If
            ' The reported total adds the stage live load wL(MyN) to the converted dead load for
            ' the text only. The slab line below carries just MyLoad.
            CalcString1 = CalcString1 & "* Total load= " & Math.Round((SP.wL(MyN) + MyLoad), 5) _
                & ", here dead load is specified" & vbCrLf
            If SP.MomentEffective = 0 Then CalcString1 = CalcString1 & tempSpace1 & "* Pinned slab, load is defined as zero: " & vbCrLf
        End If
        Dim SlaveStatus As String
        ' SlaveStatus stays Nothing when the support is not a slave, and concatenation turns that
        ' into nothing in the output.
        If SP.IsSlave Then
            SlaveStatus = " SLAVE"
        End If
        ' Slab record layout: keyword, element name, elevation Z, material, area per length,
        ' bending stiffness per length, load rounded to 5 decimals, optional SLAVE flag, then a
        ' blank line.
        myTempString = tempSpace1 & "slab" & " " & ename & " " & SP.Z & " " & mat & " " & myArea & " " & MyStiffness & " " & Math.Round(MyLoad, 5) & SlaveStatus & vbCrLf & vbCrLf
        Return myTempString
    End Function
    ''' <summary>
    ''' Generates element from strut at wall stage n location
    ''' </summary>
    ''' <param name="EleName">UNIQUE ELEMENT NAME</param>
    ''' <param name="SP">ACTIVE SUPPORT</param>
    ''' <param name="SB">STRUT</param>
    ''' <param name="mat">MATERIAL NAME</param>
    ''' <param name="UseGap"></param>
    ''' <param name="MyN">active stage</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' Convert Strut to Truss: Thickness/UnitLength = (Area/ConvA) /  Spacing
    ''' </remarks>
    Public Function PAR_GEN_TRUS(ByRef ename As String, _
                                ByRef SP As Support, _
                                ByRef SB As Strut, _
                                ByRef mat As String, _
                                ByVal UseGap As Boolean, _
                                ByVal MyN As Integer, _
                                ByVal MyU As Integer, _
                                ByRef MyI As ProjectInformation, _
                                ByRef CalcString1 As String, _
                                ByRef tempSpace1 As String) As String
        PAR_GEN_TRUS = ""
        Dim myCap As Double = 0
        ' Same area conversion as the slab builder, without the inertia factor, because a truss
        ' carries only axial stiffness.
        Dim InConv As Double = 144 '12x12 inches/feet
        If MyU = 2 Then InConv = 10000
        If MyU > 2 Then InConv = 1 / (MyI.ConvDX ^ 2)

        ' The truss thickness is the area per unit wall length, e.g. A=20 in^2 at S=8 ft gives
        ' 20/144/8 = 0.01736 ft^2/ft. SP.S must be nonzero for every value derived here.
        Dim myArea As Double = SB.A / InConv / SP.S
        Dim PG As Double = Nothing
        Dim WD As Double = Nothing
        ' PG is the prestress per unit length for this stage. WD keeps the total prestress only
        ' for the derivation text, and both stay zero when the stage is not prestressed.
        If SP.IsPrestressed(MyN) Then
            WD = SP.Prestress(MyN)
            PG = SP.Prestress(MyN) / SP.S
        End If
        If Not (SP.IsPrestressed(MyN)) Then PG = 0
        'COMPRESSIVE STRUT?
        Dim MyGAP As String
        ' "gap" survives only when UseGap is set and the strut is modeled as elastic. A yielding
        ' strut is always written with "no".
        If UseGap Then
            MyGAP = "gap"
        Else
            MyGAP = "no"
        End If
        If SB.ModelAsElastic = False Then MyGAP = "no"
        If Not (OptionIgnoreParatieCommentsB) Then
            CalcString1 = tempSpace1 & "*Support at Elevation " & SP.Z & " " & MyI.UnitL & " is a steel strut with strut section " & SB.Name & vbCrLf
            CalcString1 = CalcString1 & tempSpace1 & "*Convert Strut to Truss: Thickness/UnitLength = (Area/ConvA) /  Spacing =>" & vbCrLf
            CalcString1 = CalcString1 & tempSpace1 & "*Stiffness a/L= (" & Math.Round(SB.A, 4) & MyI.UnitA & "/" & InConv & MyI.UnitA & " /" & MyI.UnitL & "2) /" & SP.S & " " & MyI.UnitL & " = " & myArea & MyI.UnitL & vbCrLf
            CalcString1 = CalcString1 & tempSpace1 & "*Strut Prestress/Spacing = " & Math.Round(WD, 3) & " " & MyI.UnitF & "/ " & Math.Round(SP.S, 3) & " " & MyI.UnitL &
            " = " & PG & " " & MyI.UnitF & "/" & MyI.UnitL & vbCrLf
        End If
        Dim MyP As Double
        ' A yielding strut takes its capacity from the first stage whose IsActive flag is true,
        ' not from stage MyN. The capacity is negated so compression is negative, then divided by
        ' spacing and rounded to 4 decimals.
        If SB.ModelAsElastic = False Then
            Dim i As Integer = 0
            For i = 0 To SP.IsActive.GetUpperBound(0)
                If SP.IsActive(i) Then
                    'pick first active capacity
                    MyP = Math.Round((-1 * SP.Pult(i)) / SP.S, 4)
                    Exit For
                End If
            Next i
            ' After Exit For, i still holds the index of that first active stage, so the text
            ' reports the same Pult used for MyP.
            If Not (OptionIgnoreParatieCommentsB) Then CalcString1 = CalcString1 & tempSpace1 & "*Strut Capacity/Spacing - (for compression)= " & Math.Round(-1 * SP.Pult(i), 3) & " " & MyI.UnitF & "/ " & Math.Round(SP.S, 3) & " " & MyI.UnitL & " = " & MyP & " " & MyI.UnitF & "/" & MyI.UnitL & vbCrLf
        Else
            ' A non-yielding strut writes a capacity of zero.
            If Not (OptionIgnoreParatieCommentsB) Then CalcString1 = CalcString1 & tempSpace1 & "*Strut modeled as non yielding strut." & vbCrLf
            MyP = 0
        End If
        Dim MySlave As String
        If SP.IsSlave Then
            MySlave = " slave"
        End If
        ' Trus record layout: keyword, name, elevation, material, area per length rounded to 6
        ' decimals, gap keyword, prestress per length, capacity per length, a constant 0, optional
        ' slave flag.
        PAR_GEN_TRUS = tempSpace1 & "trus" & " " & ename & " " & SP.Z & " " & mat & " " & Math.Round(myArea, 6) & " " & MyGAP & " " & PG & " " & MyP & " 0" & MySlave & vbCrLf & vbCrLf
    End Function

    ''' <summary>
    ''' Generates element from tieback at wall stage n location
    ''' </summary>
    ''' <param name="EleName">UNIQUE ELEMENT NAME</param>
    ''' <param name="SP">ACTIVE SUPPORT objet</param>
    ''' <param name="TB">tieback object</param>
    ''' <param name="mat">MATERIAL NAME</param>
    ''' <param name="UseGap">GAP YES/NO</param>
    ''' <param name="MyN">active stage</param>
    ''' <returns>String for PAR file</returns>
    ''' <remarks>
    ''' Convert Tieback to Truss: Thickness/UnitLength = (Area/ConvA) /  Spacing
    ''' </remarks>
    Public Function PAR_GEN_TRUS_FromTieback(ByRef ename As String, _
                                            ByRef SP As Support, _
                                            ByRef TB As Tieback, _
                                            ByRef mat As String, _
                                            ByVal UseGap As Boolean, _
                                            ByVal MyN As Integer, _
                                            ByVal MyU As Integer, _
                                            ByRef MyI As ProjectInformation, _
                                            ByRef CalcString1 As String, _
                                            ByRef tempSpace1 As String) As String

        PAR_GEN_TRUS_FromTieback = ""
        Dim myCap As Double = 0
        Dim InConv As Double = 144 '12x12 inches/feet
        If MyU = 2 Then InConv = 10000
        If MyU > 2 Then InConv = 1 / (MyI.ConvDX ^ 2)

        ' Only the free-length tendon area Afree is used as the truss area. It is converted and
        ' divided by spacing the same way as a strut's area.
        Dim myArea As Double = TB.Afree / InConv / SP.S
        Dim PG As Double = Nothing
        Dim WD As Double = Nothing
        If SP.IsPrestressed(MyN) Then
            WD = SP.Prestress(MyN)
            PG = SP.Prestress(MyN) / SP.S
        End If
        If Not (SP.IsPrestressed(MyN)) Then PG = 0
        'COMPRESSIVE TIEBACK
        Dim MyGAP As String
        If UseGap Then
            MyGAP = "gap"
        Else
            MyGAP = "no"
        End If
        ' Unlike the strut version, the capacity here comes from stage MyN and stays positive,
        ' e.g. Pult=200 at S=8 gives 25.
        Dim MyP As Double = Math.Round(SP.Pult(MyN) / SP.S, 4)

        ' This builder writes its derivation regardless of OptionIgnoreParatieCommentsB, replacing
        ' any previous content of CalcString1.
        CalcString1 = tempSpace1 & "* Tieback at elevation " & SP.Z & ", section " & TB.Name & " connects two walls and is modeled as a trus element" & vbCrLf
        CalcString1 = CalcString1 & tempSpace1 & "*Convert Tieback to Truss: Thickness/UnitLength = (Area/ConvA) /  Spacing =>" & vbCrLf
        CalcString1 = CalcString1 & tempSpace1 & "*Stiffness a/L= (" & Math.Round(TB.Afree, 4) & MyI.UnitA & "/" & InConv & MyI.UnitA & " /" & MyI.UnitL & "2) /" & SP.S & " " & MyI.UnitL & " = " & myArea & MyI.UnitL & vbCrLf
        CalcString1 = CalcString1 & tempSpace1 & "*Tieback Prestress/Spacing = " & Math.Round(WD, 3) & " " & MyI.UnitF & "/ " & Math.Round(SP.S, 3) & " " & MyI.UnitL &
        " = " & PG & " " & MyI.UnitF & "/" & MyI.UnitL & vbCrLf
        ' A wire tieback (UseWire) is written as non-yielding with zero capacity. Otherwise the
        ' stage capacity computed above is kept.
        If TB.UseWire = False Then
            CalcString1 = CalcString1 & tempSpace1 & "*Structural Capacity/Spacing = " & Math.Round(SP.Pult(MyN), 3) & " " & MyI.UnitF & "/ " & Math.Round(SP.S, 3) & " " & MyI.UnitL & " = " & MyP & " " & MyI.UnitF & "/" & MyI.UnitL & vbCrLf
        Else
            CalcString1 = CalcString1 & tempSpace1 & "*Tieback is modeled as non-yielding" & vbCrLf
            MyP = 0
        End If
        Dim MySlave As String
        If SP.IsSlave Then
            MySlave = " slave"
        End If
        ' Same field order as the strut trus line, but without the tempSpace1 indent and with a
        ' single line break at the end.
        PAR_GEN_TRUS_FromTieback = "trus" & " " & ename & " " & SP.Z & " " & mat & " " & Math.Round(myArea, 6) & " " & MyGAP & " " & PG & " " & MyP & " 0" & MySlave & vbCrLf
    End Function

    ''' <summary>
    ''' Generates element for TIEBACK AT WALL STAGE n LOCATION
    ''' </summary>
    ''' <param name="ename">UNIQUE ELEMENT NAME</param>
    ''' <param name="wname">UNIQUE WALL NAME</param>
    ''' <param name="SP">ACTIVE SUPPORT OBJECT</param>
    ''' <param name="TB">TIEBACK OBJECT</param>
    ''' <param name="mat">MATERIAL NAME</param>
    ''' <param name="MyN">active stage</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' Convert Tieback to Elastoplastic Spring: Stiffness a/L = (Area/ConvA) / [Spacing x (Free Length + Fixed Length x Stiffness Ratio / 100)]
    ''' </remarks>
    Public Function PAR_GEN_ELPL_FromTieback(ByVal ename As String, _
                                      ByVal wname As String, _
                                      ByRef SP As Support, _
                                      ByRef TB As Tieback, _
                                      ByRef mat As String, _
                                      ByVal MyN As Integer, _
                                      ByVal MyU As Integer, _
                                      ByRef MyI As ProjectInformation, _
                                      ByRef CalcString1 As String, _
                                      ByRef tempSpace1 As String) As String
        Dim myElement As String
        Dim myACE As Double
        Dim myConv As Double = 144
        ' The gap field of the tieback spring is always written as zero.
        Dim myGap As Double = 0
        ' The spring's yield force is the smaller of the geotechnical and structural capacities at
        ' stage MyN, divided by spacing. Example: 300 and 250 at S=10 gives 25.
        Dim myPG As Double = Math.Min(SP.PultGEO(MyN), SP.PultSTR(MyN)) / SP.S
        Dim MyWD As Double = SP.Prestress(MyN) / SP.S
        Dim MyWDD As Double = SP.Prestress(MyN)
        ' Both prestress values are read before this check and are zeroed when the stage is not
        ' prestressed, so the line and the text both show 0.
        If SP.IsPrestressed(MyN) = False Then
            MyWDD = 0
            MyWD = 0
        End If
        If MyU = 2 Then
            myConv = 10000
        End If
        ' Codes above 2 override the 144 default with the ConvDX factor, just as in the truss
        ' builders.
        If MyU > 2 Then
            myConv = 1 / (MyI.ConvDX ^ 2)
        End If
        ' The axial stiffness per unit length divides area by spacing and by an effective length:
        ' the free length plus Rfix percent of the fixed length. Example: Afree=1 in^2, S=5 ft,
        ' Lfree=20, Rfix=50, Lfix=30 gives 1/144/5/35 = 3.97e-5.
        myACE = TB.Afree / myConv '(inches^2)/(inches^2/feet^2)= ft^2
        myACE = myACE * (1 / SP.S) 'free area/unit length
        myACE = myACE * (1 / (SP.Lfree + SP.Rfix * SP.Lfix / 100))  'convert area to stiffness according to eq 4.21 of spring manual

        CalcString1 = tempSpace1 & "*Tieback support at elevation " & SP.Z & " for wall " & wname & " modeled as elastoplastic spring" & vbCrLf
        CalcString1 = CalcString1 & tempSpace1 & "*Convert Tieback to Elastoplastic Spring: Stiffness a/L= (Area/ConvA) /  [Spacing x (Free Length + Fixed Length x Stiffness Ratio / 100] =>" & vbCrLf
        CalcString1 = CalcString1 & tempSpace1 & "*Stiffness a/L= (" & Math.Round(TB.Afree, 4) & MyI.UnitA & "/" & myConv & MyI.UnitA & " /" & MyI.UnitL & "2) /[" & SP.S & " " & MyI.UnitL & " x (" & SP.Lfree & " " & MyI.UnitL & " + " & SP.Rfix & " x " & SP.Lfix & " " & MyI.UnitL & "/100] = " & myACE & vbCrLf
        CalcString1 = CalcString1 & tempSpace1 & "*Ultimate Capacity =  min(Geotech Capacity, Structural Capacity) / Spacing = min(" & Math.Round(SP.PultGEO(MyN), 3) & "," & Math.Round(SP.PultSTR(MyN), 3) & ")/ " & SP.S & " = " & Math.Round(myPG, 3) & " " & MyI.UnitF & "/" & MyI.UnitL & vbCrLf
        CalcString1 = CalcString1 & tempSpace1 & "*Tieback Prestress/Spacing = " & Math.Round(MyWDD, 3) & " " & MyI.UnitF & "/ " & Math.Round(SP.S, 3) & " " & MyI.UnitL &
        " = " & MyWD & " " & MyI.UnitF & "/" & MyI.UnitL & vbCrLf

        Dim MySlave As String
        If SP.IsSlave Then
            MySlave = " slave"
        End If
        ' ELPL tieback layout: name, wall, elevation, material, stiffness, prestress, gap, yield
        ' force, then the support's own Angle field and the optional slave flag.
        PAR_GEN_ELPL_FromTieback = "ELPL" & " " & ename & " " & wname & " " & SP.Z & " " & mat & " " & myACE & " " & Math.Round(MyWD, 3) & " " & Math.Round(myGap, 3) & " " & Math.Round(myPG, 3) & " " & SP.Angle & MySlave & vbCrLf & vbCrLf
    End Function


    ''' <summary>
    ''' FOR strut nodes, the element type is an elastoplastic spring
    ''' </summary>
    ''' <param name="ename"></param>
    ''' <param name="wname"></param>
    ''' <param name="SP">support object</param>
    ''' <param name="SB">strut object</param>
    ''' <param name="mat">material name</param>
    ''' <param name="MyN">active stage</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PAR_GEN_ELPL_FromStrut(ByVal ename As String, _
                                      ByVal wname As String, _
                                      ByRef SP As Support, _
                                      ByRef SB As Strut, _
                                      ByRef mat As String, _
                                      ByVal MyN As Integer, _
                                      ByRef MyAngle As Double, _
                                      ByVal MyU As Integer, _
                                      ByRef MyI As ProjectInformation, _
                                      ByRef CalcString1 As String, _
                                      ByRef tempSpace1 As String) As String

        Dim myElement As String
        Dim myACE As Double
        Dim myConv As Double = 144
        ' Compression capacity is stored as a negative force per unit length rounded to 5
        ' decimals, e.g. Pult=100 at S=10 gives -10. myPP is the tension limit and stays 0 unless
        ' tension is allowed.
        Dim myPM As Double = Math.Round(-SP.Pult(MyN) / SP.S, 5)
        Dim myPP As Double = 0
        ' The prestress per length is rounded to 4 decimals before being written. The tieback
        ' spring instead rounds it only at output, to 3 decimals.
        Dim MyWD As Double = Math.Round(SP.Prestress(MyN) / SP.S, 4)
        Dim MyWDD As Double = SP.Prestress(MyN) 'This is the spacing used for prestress!!!
        If SP.IsPrestressed(MyN) = False Then
            MyWD = 0
            MyWDD = 0
        End If
        If MyU = 2 Then
            myConv = 10000
        End If
        ' Because the test is >= 2, unit code 2 also ends up with the ConvDX-based factor, and the
        ' 10000 set just above is overwritten.
        If MyU >= 2 Then
            myConv = 1 / (MyI.ConvDX ^ 2)
        End If
        ' Rfix is a percentage scaling the area. A zero or negative Rfix is treated as 100 percent,
        ' as in the slab spring.
        Dim myRfix As Double = SP.Rfix / 100
        If myRfix <= 0 Then myRfix = 1
        ' Stiffness is Rfix times area over spacing over the free length only, with no
        ' fixed-length term. Example: Rfix 0 treated as 1, A=10 in^2, S=10, Lfree=20 gives
        ' 10/144/10/20 = 3.47e-4. Lfree must be nonzero.
        myACE = myRfix * SB.A / myConv '(inches^2)/(inches^2/feet^2)= ft^2        
        myACE = myACE * (1 / SP.S) 'free area/unit length
        myACE = myACE * (1 / SP.Lfree)  'EA/L        
        ' Rounding to 10 decimals keeps very small stiffness values from printing with long
        ' floating-point tails.
        myACE = Math.Round(myACE, 10)

        CalcString1 = tempSpace1 & "*Strut support at elevation " & SP.Z & " for wall " & wname & " modeled as elastoplastic spring" & vbCrLf
        CalcString1 = CalcString1 & tempSpace1 & "*Convert Strut to Elastoplastic Spring: Stiffness a/L= Effective length factor x (Area/ConvA) /  [Spacing x Free Length ] =>" & vbCrLf
        CalcString1 = CalcString1 & tempSpace1 & "*Stiffness a/L= " & myRfix & "x (" & Math.Round(SB.A, 4) & MyI.UnitA & "/" & myConv & MyI.UnitA & " /" & MyI.UnitL & "2) /[" & SP.S & " " & MyI.UnitL & " x " & SP.Lfree & " " & MyI.UnitL & "] = " & myACE & vbCrLf
        CalcString1 = CalcString1 & tempSpace1 & "*Ultimate Capacity =   Ultimate Capacity / Spacing = " & Math.Round(SP.Pult(MyN), 3) & "/ " & SP.S & " = " & Math.Round(myPM, 3) & " " & MyI.UnitF & "/" & MyI.UnitL & vbCrLf
        CalcString1 = CalcString1 & tempSpace1 & "*Strut Prestress/Spacing = " & Math.Round(MyWDD, 3) & " " & MyI.UnitF & "/ " & Math.Round(SP.S, 3) & " " & MyI.UnitL &
        " = " & MyWD & " " & MyI.UnitF & "/" & MyI.UnitL & vbCrLf
        ' Allowing tension mirrors the compression limit, so -10 compression gives +10 tension.
        If SP.AllowTension Then

            CalcString1 = CalcString1 & tempSpace1 & "* Strut tension permitted by user: equal and negative to compression capacity: " & vbCrLf
            myPP = -myPM
        End If
        ' An elastic strut replaces the limits with 1e7 magnitudes so it never yields. The tension
        ' limit is raised only when tension is allowed, otherwise it stays 0.
        If SB.ModelAsElastic Then
            CalcString1 = CalcString1 & tempSpace1 & "* Strut modeled as elastic, set very high capacity limits: " & vbCrLf
            If SP.AllowTension Then myPP = 10000000
            myPM = -10000000
        End If

        Dim MySlave As String
        If SP.IsSlave Then
            MySlave = " slave"
        End If
        ' The angle written comes from the MyAngle argument rather than SP.Angle. The capacity
        ' pair is compression limit then tension limit.
        PAR_GEN_ELPL_FromStrut = tempSpace1 & "ELPL" & " " & ename & " " & wname & " " & SP.Z & " " & mat & " " & myACE & " " & MyWD & " " & myPM & " " & myPP & " " & MyAngle & MySlave & vbCrLf & vbCrLf
    End Function

    ''' <summary>
    ''' FOR slab nodes, the element type is an elastoplastic spring
    ''' </summary>
    ''' <param name="ename"></param>
    ''' <param name="wname"></param>
    ''' <param name="SP">support object</param>
    ''' <param name="SB">slab object</param>
    ''' <param name="mat">material name</param>
    ''' <param name="MyN">active stage</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PAR_GEN_ELPL_FromSLAB(ByVal ename As String, _
                                      ByVal wname As String, _
                                      ByRef SP As Support, _
                                      ByRef SB As Slab, _
                                      ByRef mat As String, _
                                      ByVal MyN As Integer, _
                                      ByRef MyAngle As Double, _
                                      ByVal MyU As Integer, _
                                      ByRef MyI As ProjectInformation, _
                                      ByRef CalcString1 As String, _
                                      ByRef tempSpace1 As String) As String

        Dim myElement As String
        Dim myACE As Double
        Dim myConv As Double = 144
        ' Same capacity and prestress handling as the strut spring, but the slab has no tension or
        ' elastic options, so myPP is always written as 0.
        Dim myPM As Double = Math.Round(-SP.Pult(MyN) / SP.S, 5)
        Dim myPP As Double = 0
        Dim MyWD As Double = Math.Round(SP.Prestress(MyN) / SP.S, 4)
        Dim MyWDD As Double = SP.Prestress(MyN) 'This is the spacing used for prestress!!!
        If SP.IsPrestressed(MyN) = False Then
            MyWD = 0
            MyWDD = 0
        End If
        If MyU = 2 Then
            myConv = 10000
        End If
        If MyU >= 2 Then
            myConv = 1 / (MyI.ConvDX ^ 2)
        End If
        ' As in the strut spring, a zero or negative Rfix counts as a factor of 1, and stiffness
        ' uses only the free length.
        Dim myRfix As Double = SP.Rfix / 100
        If myRfix <= 0 Then myRfix = 1
        myACE = myRfix * SB.A / myConv '(inches^2)/(inches^2/feet^2)= ft^2
        myACE = myACE * (1 / SP.S) 'free area/unit length
        myACE = myACE * (1 / SP.Lfree)  'EA/L
        myACE = Math.Round(myACE, 10)

        CalcString1 = tempSpace1 & "*Slab support at elevation " & SP.Z & " for wall " & wname & " modeled as elastoplastic spring" & vbCrLf
        CalcString1 = CalcString1 & tempSpace1 & "*Convert Slab to Elastoplastic Spring: Stiffness a/L=  (Effective length factor Rfix) x (Area/ConvA) /  [Spacing x Free Length ] =>" & vbCrLf
        CalcString1 = CalcString1 & tempSpace1 & "*Stiffness a/L= " & myRfix & "x (" & Math.Round(SB.A, 4) & MyI.UnitA & "/" & myConv & MyI.UnitA & " /" & MyI.UnitL & "2) /[" & SP.S & " " & MyI.UnitL & " x " & SP.Lfree & " " & MyI.UnitL & "] = " & myACE & vbCrLf
        CalcString1 = CalcString1 & tempSpace1 & "*Ultimate Capacity =   Ultimate Capacity / Spacing = " & Math.Round(SP.Pult(MyN), 3) & "/ " & SP.S & " = " & Math.Round(myPM, 3) & " " & MyI.UnitF & "/" & MyI.UnitL & vbCrLf
        CalcString1 = CalcString1 & tempSpace1 & "*Slab Prestress/Spacing = " & Math.Round(MyWDD, 3) & " " & MyI.UnitF & "/ " & Math.Round(SP.S, 3) & " " & MyI.UnitL &
        " = " & MyWD & " " & MyI.UnitF & "/" & MyI.UnitL & vbCrLf
        Dim MySlave As String
        If SP.IsSlave Then
            MySlave = " slave"
        End If
        ' Same field layout as the strut ELPL line, so a slab spring is written exactly like a
        ' compression-only strut.
        PAR_GEN_ELPL_FromSLAB = tempSpace1 & "ELPL" & " " & ename & " " & wname & " " & SP.Z & " " & mat & " " & myACE & " " & MyWD & " " & myPM & " " & myPP & " " & MyAngle & MySlave & vbCrLf & vbCrLf
    End Function
End Module
