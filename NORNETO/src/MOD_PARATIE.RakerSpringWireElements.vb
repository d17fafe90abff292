Imports System.IO

Partial Module MOD_PARATIE
#Region "Paratie Input File"


#End Region

#Region "Paratie Input File Items"
    'Returns string to assign to Paratie File for a raker as an elastoplastic spring element:
    'ename, wname = raker element and walls name
    'SP = support object
    'SB = strut section object
    'mat= surface material (assigned to raker)
    'CalcString1 = print out calc paths
    'myN= count of actual stage for VARPRE entry
    'tempSpace1 = line space (used in calc docs only)
    Public Function PAR_GEN_ELPL_FromRaker(ename As String, wname As String, ByRef SP As Support, ByRef SB As Strut, ByRef mat As String, ByVal MyN As Integer, ByVal MyU As Integer, ByRef MyI As ProjectInformation, ByRef CalcString1 As String, ByRef tempSpace1 As String) As String
        PAR_GEN_ELPL_FromRaker = ""
        Dim ConvA As Double = 144
        ' Negated so compression capacity is negative per unit spacing. For example, Pult 50 and S
        ' 8 give -6.25.
        Dim CAP As Double = Math.Round(-SP.Pult(MyN) / SP.S, 5)
        Dim CAP2 As Double
        Dim PSTRESS As Double = Math.Round(SP.Prestress(MyN) / SP.S, 4)
        Dim PSTRESS2 As Double = SP.Prestress(MyN)
        If SP.IsPrestressed(MyN) = False Then
            PSTRESS = 0
            PSTRESS2 = 0
        End If
        If MyU = 2 Then ConvA = 10000
        ' Any MyU of 2 or more ends with ConvA = 1 / ConvDX^2. Only MyU below 2 keeps 144.
        If MyU >= 2 Then ConvA = 1 / MyI.ConvDX ^ 2
        ' Stiffness is area / ConvA / spacing / free length. For example, A 10, ConvA 144, S 8,
        ' Lfree 20 gives 10 / 144 / 160, about 0.000434.
        Dim kT As Double = SB.A / ConvA
        kT *= 1 / SP.S
        kT *= 1 / SP.Lfree
        kT = Math.Round(kT, 10)
        CalcString1 = tempSpace1 & "*Raker support at elevation " & SP.Z & " for wall " & wname & " modeled as elastoplastic spring" & vbCrLf
        CalcString1 = CalcString1 & tempSpace1 & "*Convert Raker to Elastoplastic Spring: Stiffness a/L= (Area/ConvA) /  [Spacing x Free Length ] =>" & vbCrLf
        CalcString1 = CalcString1 & tempSpace1 & "*Stiffness a/L= (" & Math.Round(SB.A, 4) & MyI.UnitA & "/" & ConvA & MyI.UnitA & " /" & MyI.UnitL & "2) /[" & SP.S & " " & MyI.UnitL & " x " & SP.Lfree & " " & MyI.UnitL & "] = " & kT & vbCrLf
        CalcString1 = CalcString1 & tempSpace1 & "*Ultimate Capacity (negative compression, + tension) =   Ultimate Capacity / Spacing = -" & Math.Round(SP.Pult(MyN), 3) & "/ " & SP.S & " = " & Math.Round(CAP, 3) & " " & MyI.UnitF & "/" & MyI.UnitL & vbCrLf
        CalcString1 = CalcString1 & tempSpace1 & "*Raker Prestress/Spacing = " & Math.Round(PSTRESS2, 3) & " " & MyI.UnitF & "/ " & Math.Round(SP.S, 3) & " " & MyI.UnitL & " = " & PSTRESS & " " & MyI.UnitF & "/" & MyI.UnitL & vbCrLf
        'end the deflection. If User selects to allow tension in hte raker
        CAP2 = -CAP
        'end the deflection. If User selects to allow tension in hte raker
        CAP2 = 0.1
        ' Without tension, the tension limit stays at 0.1. With tension allowed, it becomes -CAP,
        ' the same size as the compression limit but positive.
        If SP.AllowTension = True Then
            CalcString1 = CalcString1 & tempSpace1 & "* Raker tension permitted by user: equal and negative to compression capacity: " & vbCrLf
            CAP2 = -CAP
        End If
        ' Set after the calc notes, so the notes still show the real capacity while the element
        ' gets a limit it will not reach.
        If SB.ModelAsElastic = True Then
            CalcString1 = CalcString1 & tempSpace1 & "* Raker modeled as elastic, set very high capacity limits: " & vbCrLf
            CAP = -10000000.0
        End If
        ' SL stays Nothing for non-slave supports, and Nothing concatenates as an empty string.
        Dim SL As String : If SP.IsSlave = True Then SL = " slave"
        ' Field order: name, wall, z, material, stiffness, prestress, compression limit, tension
        ' limit, angle, optional slave.
        PAR_GEN_ELPL_FromRaker = tempSpace1 & "ELPL " & ename & " " & wname & " " & SP.Z & " " & mat & " " & kT & " " & PSTRESS & " " & CAP & " " & CAP2 & " " & SP.Angle & SL & vbCrLf & vbCrLf

    End Function


    Public Function PAR_GEN_ELPL_FromSPRING(ename As String, wname As String, ByRef SP As Support, ByVal mat As String, ByVal MyN As Integer, ByRef Estandard As Double, ByVal MyU As Integer, ByRef MAT_C As String(), ByRef MAT_S As String(), ByRef MAT_R As String(), ByRef MAT_U As String(), ByRef tempSpace1 As String) As String
        PAR_GEN_ELPL_FromSPRING = ""
        Dim convD As Double = 1
        Dim CAP As Double = SP.FSP_MIN
        Dim CAP2 As Double = SP.FSP_MAX
        ' Unlike the raker, prestress per spacing is not rounded here.
        Dim PSTRESS As Double = SP.Prestress(MyN) / SP.S
        If SP.IsPrestressed(MyN) = False Then PSTRESS = 0
        Dim kT As Double
        ' Without material stiffness, kT is divided by ConvDX, Estandard and spacing, and mat
        ' stays as passed. Otherwise mat is picked from one of four arrays by MatType, and
        ' ELPL_stiff is used without a spacing division.
        If SP.UseMaterialStiff = False Then
            convD = GeneralInfo.ConvDX
            kT = SP.kT / GeneralInfo.ConvDX / Estandard
            kT *= 1 / SP.S 'divide by tb spacing
            ' This note goes into the returned string ahead of the ELPL line, and only in this
            ' branch.
            PAR_GEN_ELPL_FromSPRING = PAR_GEN_ELPL_FromSPRING & "*Spring stiffnes a/L = kT / (conversion factor x Estandard x horizontal spacing) = " & SP.kT & " " & GeneralInfo.UnitF & "/" & GeneralInfo.UnitD & "/(" & convD & " x " & Estandard & " x " & SP.S & ")=" & kT & vbCrLf
        Else
            ' A MatType outside 0 to 3 keeps the material name that was passed in.
            Select Case SP.MatType
                Case 0
                    mat = MAT_S(SP.MatIndex)
                Case 1
                    mat = MAT_C(SP.MatIndex)
                Case 2
                    mat = MAT_R(SP.MatIndex)
                Case 3
                    mat = MAT_U(SP.MatIndex)
            End Select
            kT = SP.ELPL_stiff
        End If
        Dim SL As String : If SP.IsSlave = True Then SL = " slave"
        PAR_GEN_ELPL_FromSPRING = PAR_GEN_ELPL_FromSPRING & tempSpace1 & "ELPL " & ename & " " & wname & " " & SP.Z & " " & mat & " " & kT & " " & PSTRESS & " " & CAP & " " & CAP2 & " " & SP.Angle & SL & vbCrLf
    End Function

    Public Function PAR_GEN_CELA_fromSpring(ename As String, wname As String, ByRef SP As Support, ByRef MyI As ProjectInformation) As String
        PAR_GEN_CELA_fromSpring = ""
        Dim convD As Double = 1
        ' Translational stiffness is divided by spacing and ConvDX, rotational only by spacing.
        ' For example, kT 100, S 10, ConvDX 12 gives about 0.833.
        Dim kx As Double = SP.kT / (SP.S * MyI.ConvDX)
        Dim kr As Double = SP.kROT / SP.S
        Dim focp As Double = Math.Cos(SP.AnglePlane * Math.PI / 180)
        Dim focap As Double = Math.Cos(SP.Angle * Math.PI / 180)
        ' A zero stiffness zeroes its own cosine. When both are zero, focap is restored and focp
        ' stays 0.
        If kr = 0 Then focp = 0
        If kx = 0 Then focap = 0
        If kx = 0 And kr = 0 Then focap = Math.Cos(SP.Angle * Math.PI / 180)
        PAR_GEN_CELA_fromSpring = "*Elastic spring:  name  wall z ktranslation krotation  cos1(angle out of plane) cos2(angle from horizontal)" & vbCrLf
        PAR_GEN_CELA_fromSpring = PAR_GEN_CELA_fromSpring & "* Kt = " & SP.kT & " " & MyI.UnitF & "/" & MyI.UnitD & "/spacing = " & SP.kT & "/" & SP.S & " " & MyI.UnitL & "= " & Math.Round(kx, 5) & " " & MyI.UnitF & "/" & MyI.UnitL & "^2" & vbCrLf
        Dim SL As String : If SP.IsSlave = True Then SL = " slave"
        PAR_GEN_CELA_fromSpring = PAR_GEN_CELA_fromSpring & "CELA " & ename & " " & wname & " " & SP.Z & " " & kx & " " & kr & " " & focp & " " & focap & SL & vbCrLf
    End Function

    'Returns string to assign to Paratie File for a tieback to a wire and wire element:
    'ename, wname, myangle = tieback element and walls name and angle
    'SP = support object
    'TB = tiebacks section object
    'mat= surface material (assigned to tieback)
    'CalcString1 = print out calc paths
    'myN= count of actual stage for VARPRE entry
    'tempSpace1 = line space (used in calc docs only
    Public Function PAR_GEN_WIRE_FromTieback(ename As String, wname As String, ByRef SP As Support, ByRef TB As Tieback, ByRef mat As String, ByVal MyN As Integer, ByVal myAngle As Double, ByVal MyU As Integer, ByRef MyI As ProjectInformation, ByRef CalcString1 As String, ByRef tempSpace1 As String) As String
        PAR_GEN_WIRE_FromTieback = ""
        Dim ConvA As Double = 144
        Dim PSTRESS As Double = Math.Round(SP.Prestress(MyN) / SP.S, 4)
        Dim CAP As Double = 0
        If MyU = 2 Then ConvA = 10000
        If MyU >= 2 Then ConvA = 1 / MyI.ConvDX ^ 2
        If SP.IsPrestressed(MyN) = False Then PSTRESS = 0
        Dim kT As Double = TB.Afree / ConvA
        kT *= 1 / SP.S
        kT *= 1 / (SP.Lfree + 0.5 * SP.Lfix)
        ' 100000000000.0 is a sentinel. If no active stage beats it, CAP stays 0, which writes a
        ' wire with no yield limit.
        Dim cap_min As Double = 100000000000.0
        Dim ISTAGE As Integer

        '=================================
        ' Use mobille support method stiffness
        Dim kxx As Double
        ' The fixed length counts only by Rfix percent. For example, Afree 1.0, S 8, Lfree 30,
        ' Rfix 50, Lfix 20 gives 1 / (8 x (30 + 10) x 144) = 1 / 46080, about 2.17E-5.
        kxx = TB.Afree / (SP.S * (SP.Lfree + SP.Rfix * SP.Lfix / 100) * ConvA)
        kT = kxx
        'end mobille
        '===============================
        kT = Math.Round(kT, 10)
        ' When UseWire is true, CAP stays 0 and the wire gets no yield limits.
        If TB.UseWire = False Then
            cap_min = 100000000000.0
            ' Takes the first active stage whose Pult is below the sentinel and stops there. MyN
            ' is switched to that stage so the capacity note names it. MyN is ByVal, so the
            ' caller's value is unchanged.
            For ISTAGE = 0 To SP.IsActive.GetUpperBound(0)
                If SP.IsActive(ISTAGE) Then
                    If SP.Pult(ISTAGE) < cap_min Then
                        cap_min = Math.Min(cap_min, SP.Pult(ISTAGE)) : MyN = ISTAGE : Exit For
                    End If
                End If
            Next
            If cap_min <> 100000000000.0 Then CAP = Math.Round(cap_min / SP.S, 4)
        End If
        ' With comments suppressed, CalcString1 is not assigned and keeps the caller's value.
        If OptionIgnoreParatieCommentsB = False Then
            CalcString1 = tempSpace1 & "*Tieback support at elevation " & SP.Z & " for wall " & wname & " modeled as a wire (with or without yielding limits), using section: " & TB.Name & vbCrLf

            CalcString1 = CalcString1 & tempSpace1 & "*Convert Tieback to Wire: Stiffness a/L= (Area/ConvA) /  [Spacing x (Free Length + Fixed Length x Stiffness Ratio / 100] =>" & vbCrLf
            CalcString1 = CalcString1 & tempSpace1 & "*Stiffness a/L= (" & Math.Round(TB.Afree, 4) & MyI.UnitA & "/" & ConvA & MyI.UnitA & " /" & MyI.UnitL & "2) /[" & SP.S & " " & MyI.UnitL & " x (" & SP.Lfree & " " & MyI.UnitL & " + " & SP.Rfix & " x " & SP.Lfix & " " & MyI.UnitL & "/100] = " & kT & vbCrLf
            If CAP <> 0 Then
                CalcString1 = CalcString1 & tempSpace1 & "*Ultimate Capacity, Stage " & MyN & "=  min(Geotech Capacity, Structural Capacity) / Spacing = min(" & Math.Round(SP.PultGEO(MyN), 3) & "," & Math.Round(SP.PultSTR(MyN), 3) & ")/ " & SP.S & " = " & Math.Round(CAP, 3) & " " & MyI.UnitF & "/" & MyI.UnitL & vbCrLf
            Else
                CalcString1 = CalcString1 & tempSpace1 & "*No yield limits specified for wire support" & vbCrLf
            End If
        End If

        Dim SL As String : If SP.IsSlave = True Then SL = " slave"
        ' Field order: name, wall, z, material, stiffness, prestress, angle, 0, capacity, optional
        ' slave.
        PAR_GEN_WIRE_FromTieback = tempSpace1 & "WIRE " & ename & " " & wname & " " & SP.Z & " " & mat & " " & kT & " " & PSTRESS & " " & myAngle & " 0 " & CAP & SL & vbCrLf & vbCrLf
    End Function


    'Returns string to assign to Paratie File for a helical anchor to a wire and wire element:
    'ename, wname, myangle = anchor element and walls name and angle
    'SP = support object
    'TB = helical anchor section object
    'mat= surface material (assigned to anchor)
    'CalcString1 = print out calc paths
    'myN= count of actual stage for VARPRE entry
    'tempSpace1 = line space (used in calc docs only
    Public Function PAR_GEN_WIRE_FromHelical(ename As String, wname As String, ByRef SP As Support, ByRef TB As Helical_Anchor, ByRef mat As String, ByVal MyN As Integer, ByVal myAngle As Double, ByVal MyU As Integer, ByRef MyI As ProjectInformation, ByRef CalcString1 As String, ByRef tempSpace1 As String) As String
        PAR_GEN_WIRE_FromHelical = ""
        Dim ConvA As Double = 144
        Dim PSTRESS As Double = Math.Round(SP.Prestress(MyN) / SP.S, 4)
        Dim CAP As Double = 0
        Dim icap As Integer
        Dim istage As Integer
        Dim cap_min As Double
        ' Percent to fraction, for example 50 becomes 0.5.
        Dim ElasticModification = TB.ElasticModification / 100.0        'convert from % to 1.0
        If MyU = 2 Then ConvA = 10000
        If MyU >= 2 Then ConvA = 1 / MyI.ConvDX ^ 2
        If SP.IsPrestressed(MyN) = False Then PSTRESS = 0
        Dim aTB As Double, IMAX As Integer
        'If UseDifferentPlates then find the plate with the largest Dh
        If TB.UseDifferentPlates = True Then
            IMAX = 0
            For icap = 1 To TB.MyPlates.GetUpperBound(0)
                If TB.MyPlates(icap).Dh > TB.MyPlates(IMAX).Dh Then IMAX = icap
            Next
        End If
        ' Equivalent area is a series sum of the bar term 1/A and a plate term, so a larger Dh or
        ' E lowers aTB. A PultGEO of zero at stage MyN makes the plate term infinite and aTB zero.
        aTB = 1.0 / (1.0 / TB.A + ElasticModification * TB.MyPlates(IMAX).Dh * TB.E / (0.65 * SP.PultGEO(MyN) * MyI.ConvLD * (SP.Lfree + SP.Rfix * SP.Lfix / 100)))
        Dim kT As Double = TB.A / ConvA
        kT *= 1 / SP.S
        kT *= 1 / (SP.Lfree + 0.5 * SP.Lfix)


        If TB.MyTB.UseWire = False Then
            cap_min = 100000000000.0
            ' istage is only the stage named in the capacity note. Prestress and PultGEO still use
            ' MyN.
            For icap = 0 To SP.IsActive.GetUpperBound(0)
                If SP.IsActive(icap) Then
                    If SP.Pult(icap) < cap_min Then
                        cap_min = Math.Min(cap_min, SP.Pult(icap)) : istage = icap : Exit For
                    End If
                End If
            Next
            If cap_min <> 100000000000.0 Then CAP = Math.Round(cap_min / SP.S, 4)
        End If

        '=================================
        ' Use mobille support method stiffness
        Dim kxx As Double
        ' Same formula as the tieback but with the equivalent area aTB in place of the steel area.
        kxx = aTB / (SP.S * (SP.Lfree + SP.Rfix * SP.Lfix / 100) * ConvA)
        kT = kxx
        'end mobille
        '===============================
        kT = Math.Round(kT, 10)
        CalcString1 = tempSpace1 & "*Helical anchor support at elevation " & SP.Z & " for wall " & wname & " modeled as a wire (with or without yielding limits), using section: " & TB.Name & vbCrLf
        CalcString1 = CalcString1 & tempSpace1 & "*Calculate equivalent helical anchor : Stiffness aEQ= 1 / (1 / A  + F1 * Dh  * E/ (0.65 * PultGEO(MyN) * ConvL * (Free Length + Fixed Length x Stiffness Ratio / 100)) =>" & vbCrLf
        CalcString1 = CalcString1 & tempSpace1 & "*   aEQ= 1/ (1 /" & TB.A & " + " & ElasticModification & " * " & TB.MyPlates(IMAX).Dh & "* " & TB.E & "/ (0.65 * " & SP.PultGEO(MyN) & " * " & MyI.ConvLD & " * (" & SP.Lfree & " + " & SP.Lfix & " * " & SP.Rfix & " / 100)) =" & Math.Round(aTB, 4) & MyI.UnitA & vbCrLf

        CalcString1 = CalcString1 & tempSpace1 & "*Convert helical anchor to Wire: Stiffness a/L= (Area Equivalent/ConvA) /  [Spacing x (Free Length + Fixed Length x Stiffness Ratio / 100] =>" & vbCrLf
        CalcString1 = CalcString1 & tempSpace1 & "*Stiffness a/L= (" & Math.Round(aTB, 4) & MyI.UnitA & "/" & ConvA & MyI.UnitA & " /" & MyI.UnitL & "2) /[" & SP.S & " " & MyI.UnitL & " x (" & SP.Lfree & " " & MyI.UnitL & " + " & SP.Rfix & " x " & SP.Lfix & " " & MyI.UnitL & "/100] = " & kT & vbCrLf
        If CAP <> 0 Then
            CalcString1 = CalcString1 & tempSpace1 & "*Ultimate Capacity, Stage " & istage & "=  min(Geotech Capacity, Structural Capacity) / Spacing = min(" & Math.Round(SP.PultGEO(istage), 3) & "," & Math.Round(SP.PultSTR(istage), 3) & ")/ " & SP.S & " = " & Math.Round(CAP, 3) & " " & MyI.UnitF & "/" & MyI.UnitL & vbCrLf
        Else
            CalcString1 = CalcString1 & tempSpace1 & "*No yield limits specified for wire support" & vbCrLf
        End If

        Dim SL As String : If SP.IsSlave = True Then SL = " slave"
        PAR_GEN_WIRE_FromHelical = tempSpace1 & "WIRE " & ename & " " & wname & " " & SP.Z & " " & mat & " " & kT & " " & PSTRESS & " " & myAngle & " 0 " & CAP & SL & vbCrLf & vbCrLf
    End Function

    'Returns string for a very stiff wire element modelling a fixed support
    Public Function PAR_GEN_WIRE_ForFixed(ename As String, wname As String, ByRef SP As Support, ByRef mat As String, ByVal MyN As Integer, ByVal MyU As Integer, ByRef MyI As ProjectInformation) As String
        PAR_GEN_WIRE_ForFixed = ""
        Dim ConvA As Double = 144
        Dim PSTRESS As Double = 0
        If MyU = 2 Then ConvA = 10000
        If MyU >= 2 Then ConvA = 1 / MyI.ConvDX ^ 2
        ' A large fixed stiffness stands in for a rigid support, with zero prestress, angle and
        ' capacity.
        Dim kT As Double = 100000.0
        kT *= 1 'Tieback spacing
        Dim SL As String : If SP.IsSlave = True Then SL = " slave"
        PAR_GEN_WIRE_ForFixed = "WIRE " & ename & " " & wname & " " & SP.Z & " " & mat & " " & kT & " " & PSTRESS & " 0  0 0" & SL & vbCrLf
    End Function


    Public Function PAR_GEN_BEAM(ByRef ename As String, ByRef wname As String, Z1 As Double, Z2 As Double, ByVal mat As String, ByVal th As Double, ByVal erc1 As String, ByVal erc2 As String, ByVal IsSlaveB As Boolean) As String
        Dim SL As String : If IsSlaveB = True Then SL = " slave"
        ' Thickness is rounded to 6 decimals, and erc1 and erc2 are written as given.
        PAR_GEN_BEAM = "BEAM " & ename & " " & wname & " " & Z1 & " " & Z2 & " " & mat & " " & Math.Round(th, 6) & " " & erc1 & " " & erc2 & SL & vbCrLf
    End Function

    'Calculates Equivalent Wall Thickness for this wall (1, or 2)
    'MyW= wall object
    'Emat= material value
    'MyU= default unit system for input file conversion - reset here
    'MyI= user selected project unit system - output in this units
    'CalcString1 = calculation text
    'TempSpace1= line space
    Public Function PAR_GEN_WALL_TH(ByRef MyW As Wall, ByRef Emat As Double, MyU As Integer, ByRef MyI As ProjectInformation, ByRef CalcString1 As String, tempSpace1 As String) As Double
        PAR_GEN_WALL_TH = 0
        Dim kT As Double = 1 'tiebacks
        If MyU = 2 Then
        End If
        Dim tempS As String : Dim PW_IxxINIT As Double = PAR_GEN_WALL_I(MyW, MyU, Emat, MyI, tempS, tempSpace1)
        Dim PW_I As Double = PW_IxxINIT
        Dim PW_TH As Double = (12 * PW_I) ^ (1 / 3)
        If OptionIgnoreParatieCommentsB = False Then
            ' The note starts from the text built by PAR_GEN_WALL_I.
            CalcString1 = tempS
            CalcString1 = CalcString1 & tempSpace1 & "*Now calculate Equivalent Wall Thickness from Ixx/Length" & vbCrLf
            CalcString1 = CalcString1 & tempSpace1 & "* Wall thick= (12 x Ixx/L)^(1/3) = (12 x " & Math.Round(PW_I, 5) & ")^(1/3) = " & Math.Round(PW_TH, 5) & " (" & MyI.UnitL & ")" & vbCrLf
        End If
        PAR_GEN_WALL_TH = PW_TH
    End Function

    'Returns string to assign Material matrix for MAT (wall material name) and MAT_WUSER (user input beam and plate material)
    Public Function PAR_ADD_WALLMAT(ByRef MyW As Wall, MyN As Integer, MyU As Integer, ByRef MyI As ProjectInformation) As String
        PAR_ADD_WALLMAT = ""
        ' ConvE is 1000 by default, 144 for MyU 1, and ConvE x ConvEL for MyU 2 or more.
        Dim ConvE As Double = 1000 : If MyU = 1 Then ConvE = 144
        If MyU >= 2 Then ConvE = MyI.ConvE * MyI.ConvEL
        ' Prefixing MyN gives each wall its own material names.
        PAR_ADD_WALLMAT = "mate " & MyN & "_WCONC " & MyW.Econc * ConvE & vbCrLf
        PAR_ADD_WALLMAT = PAR_ADD_WALLMAT & "mate " & MyN & "_WSTEEL " & MyW.Esteel * ConvE & vbCrLf
        ' A WUSER material is written only for WallType 6, using the E of the first user beam.
        If MyW.WallType = 6 Then PAR_ADD_WALLMAT = PAR_ADD_WALLMAT & "mate " & MyN & "_WUSER " & MyW.UserBeams(0).E * ConvE & vbCrLf
    End Function

    'ADDS OR REMOVES A WALL ELEMENT FOR A NEW STAGE (SOIL REMOVED)
    'MyW= wall inputs
    'MyName= element name
    'myN = current stage number
    'tempSpace= space for lines
    Public Function AddParatieWallBeam(ByRef MyW As Wall, ByRef MyName As String, ByRef MyN As Integer, ByRef tempSpace As String) As String
        AddParatieWallBeam = "" : Dim ReturnString As String = ""
        ' At stage 0 a wall is only added. Later stages write a line only when activity changes
        ' from the previous stage, and an unchanged wall returns an empty string.
        If MyN = 0 Then
            If MyW.IsActive(MyN) = True Then ReturnString = tempSpace & "ADD " & MyName & vbCrLf
        Else
            If MyW.IsActive(MyN) <> MyW.IsActive(MyN - 1) Then
                If MyW.IsActive(MyN) = True Then
                    ReturnString = tempSpace & "ADD " & MyName & vbCrLf 'removed = 0..addedin earlier stage
                Else
                    ReturnString = tempSpace & "REMOVE " & MyName & vbCrLf
                End If
            End If
        End If
        If ReturnString <> "" Then AddParatieWallBeam = ReturnString
    End Function

    'Orders supports and returns array variables
    'SP= support object array sorted from top to bottom (0 .. 100)
    'sp_TYPE = 0 (spring) or 1 (rakers) or -1 (struts between walls)
    'SpREMOVE = stage at which support is removedd
    'nST1 = number of existing stages
    Public Sub PAR_DET_SUPPORTS(ByRef SP() As Support, ByRef sp_TYPE As Integer, ByRef SP_NAME() As String, ByRef SPI() As Integer, ByRef SPADD() As Integer, ByRef SPREMOVE() As Integer, ByRef nST1 As Integer)
        ' Each unbroken run of active stages becomes its own element. For example, with nST1 = 4
        ' and IsActive = F,T,T,F,T, one element is added at stage 1 and removed at 3, and a second
        ' is added at 4 with remove stage 5. A remove stage of nST1 + 1 means the element stays to
        ' the end. IsActive needs at least nST1 + 1 entries.
        Dim icount As Integer : Dim K As Integer : Dim iadd As Integer : Dim l As Integer : Dim found As Integer = -1 : Dim mycount As Integer = -1
        For K = 0 To SP.GetUpperBound(0) 'loop through existing supports:
            found = -1
            Select Case sp_TYPE
                Case 0 'search springs
                    ' This case takes supports on wall 0 with no end wall (WallIndexEnd of 0 or
                    ' less). Case 1 takes the same for wall 1, and case -1 takes supports that
                    ' span wall 0 and wall 1 in either direction.
                    If SP(K).WallIndex = 0 And SP(K).WallIndexEnd <= 0 Then
                        found = -1
                        'next add all elements tiebacks or bracing wires or members
                        For iadd = 0 To nST1
                            If SP(K).IsActive(iadd) = True And found < 0 Then
                                mycount = mycount + 1
                                ReDim Preserve SP_NAME(mycount), SPI(mycount), SPADD(mycount), SPREMOVE(mycount)
                                SP_NAME(mycount) = "SPL_" & mycount : SPI(mycount) = K : SPADD(mycount) = iadd
                                SPREMOVE(mycount) = nST1 + 1 : found = 0
                            End If
                            If SP(K).IsActive(iadd) = False And found = 0 Then SPREMOVE(mycount) = iadd : found = -1
                        Next iadd
                    End If
                Case 1 'search rakers
                    If SP(K).WallIndex = 1 And SP(K).WallIndexEnd <= 0 Then
                        found = -1
                        'next add all elements tiebacks or bracing wires or members
                        For iadd = 0 To nST1
                            If SP(K).IsActive(iadd) = True And found < 0 Then
                                mycount = mycount + 1
                                ReDim Preserve SP_NAME(mycount), SPI(mycount), SPADD(mycount), SPREMOVE(mycount)
                                SP_NAME(mycount) = "SPR_" & mycount : SPI(mycount) = K : SPADD(mycount) = iadd
                                SPREMOVE(mycount) = nST1 + 1 : found = 0
                            End If
                            If SP(K).IsActive(iadd) = False And found = 0 Then SPREMOVE(mycount) = iadd : found = -1
                        Next iadd
                    End If
                Case -1 'search struts between walls
                    If SP(K).WallIndex = 0 And SP(K).WallIndexEnd = 1 Then
                        found = -1
                        'next add all elements tiebacks or bracing wires or members
                        For iadd = 0 To nST1
                            If SP(K).IsActive(iadd) = True And found < 0 Then
                                mycount = mycount + 1
                                ReDim Preserve SP_NAME(mycount), SPI(mycount), SPADD(mycount), SPREMOVE(mycount)
                                SP_NAME(mycount) = "SPB_" & mycount : SPI(mycount) = K : SPADD(mycount) = iadd
                                SPREMOVE(mycount) = nST1 + 1 : found = 0
                            End If
                            If SP(K).IsActive(iadd) = False And found = 0 Then SPREMOVE(mycount) = iadd : found = -1
                        Next iadd
                    End If
                    If SP(K).WallIndex = 1 And SP(K).WallIndexEnd = 0 Then
                        found = -1
                        'next add all elements tiebacks or bracing wires or members
                        For iadd = 0 To nST1
                            If SP(K).IsActive(iadd) = True And found < 0 Then
                                mycount = mycount + 1
                                ReDim Preserve SP_NAME(mycount), SPI(mycount), SPADD(mycount), SPREMOVE(mycount)
                                SP_NAME(mycount) = "SPB_" & mycount : SPI(mycount) = K : SPADD(mycount) = iadd
                                SPREMOVE(mycount) = nST1 + 1 : found = 0
                            End If
                            If SP(K).IsActive(iadd) = False And found = 0 Then SPREMOVE(mycount) = iadd : found = -1
                        Next iadd
                    End If
            End Select
        Next K

    End Sub
#End Region

End Module
