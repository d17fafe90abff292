' Builds text blocks for an analysis input script, and the caller joins the returned strings
' together. The blocks are "change" lines that reset one soil parameter at a layer boundary,
' "material" lines with stiffness scaled to force per length squared, a "dload step" surcharge
' line, a "DRED" spacing-reduction line and surcharge strips for sloping ground. When there is
' nothing to write, the functions return Nothing. PAR_AddGeneralMaterials and
' WINPARA_SetDefaultWallMaterial build material names with the same prefix, index, underscore and
' 8-character rule, so a wall's material name matches a generated "material" line.
Option Strict Off
Option Explicit On
Imports NORNETO.ModMain
Imports NORNETO.MOD_Materials
Imports NORNETO.MODsoils
Imports NORNETO.MODprojectInfo
Imports NORNETO.MODwater
Imports NORNETO.MOD_DesignSections
Imports NORNETO.MOD_Excavations
Imports NORNETO.MOD_CSs
Imports NORNETO.MOD_SoilCodes
Imports NORNETO.ModBorings
Imports NORNETO.MODwallPresFi


Partial Module MOD_PARATIE


    ''' <summary>
    ''' Writes the "change" lines that reset the ka value at boundary nL1 of the layer prefix
    ''' LayerBaseDes. SL.TYPE chooses the side: -1 gives the u- line, 0 gives both lines and 1 gives
    ''' the d- line. Any other TYPE writes nothing. For example, LayerBaseDes "L", nL1 = 3, TYPE 0
    ''' and VAL 0.33 give "change L3 u-ka 0.33" and "change L3 d-ka 0.33".
    ''' </summary>
    Public Function PAR_CHANGEcommand_KA(ByRef IsCL() As Boolean, ByRef MyB As Boring, ByVal nL1 As Integer, ByRef SL As SOIL_CHANGE, ByRef iSL As Integer, ByRef LayerBaseDes As String) As String
        Dim CHcmdKA As String
        Dim nL11 As Integer
        nL11 = nL1

        ' The ka lines are written only when IsCL(iSL) is False. PAR_CHANGEcommand_Su, _Eu, _Kwu
        ' and _UBEHAVI take the opposite branch, so a given soil index gets either this group or
        ' that one.
        If Not IsCL(iSL) Then
            Select Case SL.TYPE
                Case -1 'change on last soil only 
                    CHcmdKA = CHcmdKA & "change " & LayerBaseDes & nL11 & " u-ka " & SL.VAL & vbCrLf
                Case 0  'change on both
                    CHcmdKA = CHcmdKA & "change " & LayerBaseDes & nL11 & " u-ka " & SL.VAL & vbCrLf
                    CHcmdKA = CHcmdKA & "change " & LayerBaseDes & nL11 & " d-ka " & SL.VAL & vbCrLf
                Case 1  'change on first soil only  
                    CHcmdKA = CHcmdKA & "change " & LayerBaseDes & nL11 & " d-ka " & SL.VAL & vbCrLf
            End Select
        End If

        ' An uninitialised String compares equal to "" in VB, so when no line was built the
        ' function leaves its result unset and returns Nothing.
        If CHcmdKA <> "" Then PAR_CHANGEcommand_KA = CHcmdKA
    End Function
    ''' <summary>
    ''' Same pattern as PAR_CHANGEcommand_KA but for kp, with the same IsCL(iSL) = False condition
    ''' and the same TYPE-to-prefix mapping.
    ''' </summary>
    Public Function PAR_CHANGEcommand_Kp(ByRef IsCL() As Boolean, ByRef MyB As Boring, ByVal nL1 As Integer, ByRef SL As SOIL_CHANGE, ByRef iSL As Integer, ByRef LayerBaseDes As String) As String
        Dim CHcmdK As String
        Dim nL11 As Integer
        nL11 = nL1

        If Not IsCL(iSL) Then
            Select Case SL.TYPE
                Case -1 'change on last soil only 
                    CHcmdK = CHcmdK & "change " & LayerBaseDes & nL11 & " u-kp " & SL.VAL & vbCrLf
                Case 0  'change on both
                    CHcmdK = CHcmdK & "change " & LayerBaseDes & nL11 & " u-kp " & SL.VAL & vbCrLf
                    CHcmdK = CHcmdK & "change " & LayerBaseDes & nL11 & " d-kp " & SL.VAL & vbCrLf
                Case 1  'change on first soil only  
                    CHcmdK = CHcmdK & "change " & LayerBaseDes & nL11 & " d-kp " & SL.VAL & vbCrLf
            End Select
        End If

        If CHcmdK <> "" Then PAR_CHANGEcommand_Kp = CHcmdK
    End Function
    ''' <summary>
    ''' Writes u-stifac and/or d-stifac lines for every soil, because it has no IsCL check. The TYPE
    ''' mapping is -1 for u-, 0 for both and 1 for d-.
    ''' </summary>
    Public Function PAR_CHANGEcommand_STIFAC(ByRef MyB As Boring, ByVal nL1 As Integer, ByRef SL As SOIL_CHANGE, ByRef LayerBaseDes As String) As String
        Dim CHcmdSTIFAC As String
        Dim nL11 As Integer
        nL11 = nL1

        Select Case SL.TYPE
            Case -1 'change on last soil only 
                CHcmdSTIFAC = CHcmdSTIFAC & "change " & LayerBaseDes & nL11 & " u-stifac " & SL.VAL & vbCrLf
            Case 0  'change on both
                CHcmdSTIFAC = CHcmdSTIFAC & "change " & LayerBaseDes & nL11 & " u-stifac " & SL.VAL & vbCrLf
                CHcmdSTIFAC = CHcmdSTIFAC & "change " & LayerBaseDes & nL11 & " d-stifac " & SL.VAL & vbCrLf
            Case 1  'change on first soil only  
                CHcmdSTIFAC = CHcmdSTIFAC & "change " & LayerBaseDes & nL11 & " d-stifac " & SL.VAL & vbCrLf
        End Select
        If CHcmdSTIFAC <> "" Then PAR_CHANGEcommand_STIFAC = CHcmdSTIFAC
    End Function
    ''' <summary>
    ''' Writes su lines only when IsCL(iSL) is True. SL.VAL is divided by FSU before it is written,
    ''' which moves it into the units the script expects.
    ''' </summary>
    Public Function PAR_CHANGEcommand_Su(ByRef IsCL() As Boolean, ByRef MyB As Boring, ByVal nL1 As Integer, ByRef SL As SOIL_CHANGE, ByVal MyU As Integer, ByRef iSL As Integer, ByRef LayerBaseDes As String) As String
        Dim CHcmdSU As String
        Dim nL11 As Integer
        Dim FSU As Double
        nL11 = nL1

        ' With MyU below 2, VAL is divided by 1000, so 50 becomes 0.05. With MyU of 2 or more,
        ' dividing by 1/ConvC multiplies VAL by GeneralInfo.ConvC instead.
        FSU = 1000
        If MyU >= 2 Then FSU = 1 / MODprojectInfo.GeneralInfo.ConvC

        If IsCL(iSL) Then
            Select Case SL.TYPE
                Case -1 'change on last soil only 
                    CHcmdSU = CHcmdSU & "change " & LayerBaseDes & nL11 & " u-su " & SL.VAL / FSU & vbCrLf
                Case 0  'change on both
                    CHcmdSU = CHcmdSU & "change " & LayerBaseDes & nL11 & " u-su " & SL.VAL / FSU & vbCrLf
                    CHcmdSU = CHcmdSU & "change " & LayerBaseDes & nL11 & " d-su " & SL.VAL / FSU & vbCrLf
                Case 1  'change on first soil only  
                    CHcmdSU = CHcmdSU & "change " & LayerBaseDes & nL11 & " d-su " & SL.VAL / FSU & vbCrLf
            End Select
        End If

        If CHcmdSU <> "" Then PAR_CHANGEcommand_Su = CHcmdSU
    End Function
    ''' <summary>
    ''' Writes eu lines without unit conversion, only when IsCL(iSL) is True. The TYPE mapping is
    ''' the same as the other change builders.
    ''' </summary>
    Public Function PAR_CHANGEcommand_Eu(ByRef IsCL() As Boolean, ByRef MyB As Boring, ByVal nL1 As Integer, ByRef SL As SOIL_CHANGE, ByRef iSL As Integer, ByRef LayerBaseDes As String) As String
        Dim CHcmdEu As String
        Dim nL11 As Integer
        nL11 = nL1

        If IsCL(iSL) Then
            Select Case SL.TYPE
                Case -1 'change on last soil only 
                    CHcmdEu = CHcmdEu & "change " & LayerBaseDes & nL11 & " u-eu " & SL.VAL & vbCrLf
                Case 0  'change on both
                    CHcmdEu = CHcmdEu & "change " & LayerBaseDes & nL11 & " u-eu " & SL.VAL & vbCrLf
                    CHcmdEu = CHcmdEu & "change " & LayerBaseDes & nL11 & " d-eu " & SL.VAL & vbCrLf
                Case 1  'change on first soil only  
                    CHcmdEu = CHcmdEu & "change " & LayerBaseDes & nL11 & " d-eu " & SL.VAL & vbCrLf
            End Select
        End If

        If CHcmdEu <> "" Then PAR_CHANGEcommand_Eu = CHcmdEu
    End Function
    ''' <summary>
    ''' Writes kwu lines without unit conversion, only when IsCL(iSL) is True. The TYPE mapping is
    ''' the same as the other change builders.
    ''' </summary>
    Public Function PAR_CHANGEcommand_Kwu(ByRef IsCL() As Boolean, ByRef MyB As Boring, ByVal nL1 As Integer, ByRef SL As SOIL_CHANGE, ByRef iSL As Integer, ByRef LayerBaseDes As String) As String
        Dim CHcmdKWU As String
        Dim nL11 As Integer
        nL11 = nL1

        If IsCL(iSL) Then
            Select Case SL.TYPE
                Case -1 'change on last soil only 
                    CHcmdKWU = CHcmdKWU & "change " & LayerBaseDes & nL11 & " u-kwu " & SL.VAL & vbCrLf
                Case 0  'change on both
                    CHcmdKWU = CHcmdKWU & "change " & LayerBaseDes & nL11 & " u-kwu " & SL.VAL & vbCrLf
                    CHcmdKWU = CHcmdKWU & "change " & LayerBaseDes & nL11 & " d-kwu " & SL.VAL & vbCrLf
                Case 1  'change on first soil only  
                    CHcmdKWU = CHcmdKWU & "change " & LayerBaseDes & nL11 & " d-kwu " & SL.VAL & vbCrLf
            End Select
        End If

        If CHcmdKWU <> "" Then PAR_CHANGEcommand_Kwu = CHcmdKWU
    End Function
    ''' <summary>
    ''' Writes a behavi switch, only when IsCL(iSL) is True. The value written comes from SL.VAR
    ''' rather than SL.VAL.
    ''' </summary>
    Public Function PAR_CHANGEcommand_UBEHAVI(ByRef IsCL() As Boolean, ByRef MyB As Boring, ByVal nL1 As Integer, ByRef SL As SOIL_CHANGE, ByRef iSL As Integer, ByRef LayerBaseDes As String) As String
        Dim CHcmdBEHAVI As String, CHcmd As String
        Dim nL11 As Integer
        nL11 = nL1

        If IsCL(iSL) Then
            ' VAR 11 maps to "d" and VAR 12 maps to "u". For any other VAR the token stays empty,
            ' so the lines end right after "behavi ".
            If SL.VAR = 11 Then CHcmdBEHAVI = "d"
            If SL.VAR = 12 Then CHcmdBEHAVI = "u"
            Select Case SL.TYPE
                Case -1 'change on last soil only 
                    CHcmd = CHcmd & "change " & LayerBaseDes & nL11 & " u-behavi " & CHcmdBEHAVI & vbCrLf
                Case 0  'change on both
                    CHcmd = CHcmd & "change " & LayerBaseDes & nL11 & " u-behavi " & CHcmdBEHAVI & vbCrLf
                    CHcmd = CHcmd & "change " & LayerBaseDes & nL11 & " d-behavi " & CHcmdBEHAVI & vbCrLf
                Case 1  'change on first soil only  
                    CHcmd = CHcmd & "change " & LayerBaseDes & nL11 & " d-behavi " & CHcmdBEHAVI & vbCrLf
            End Select
        End If

        If CHcmd <> "" Then PAR_CHANGEcommand_UBEHAVI = CHcmd
    End Function

    ''' <summary>
    ''' Writes permeability change lines for every soil, with no IsCL check. The TYPE mapping is the
    ''' same as the other change builders.
    ''' </summary>
    Public Function PAR_CHANGEcommand_PERM(ByRef MyB As Boring, ByVal nL1 As Integer, ByRef SL As SOIL_CHANGE, ByRef LayerBaseDes As String) As String
        Dim CHcmdKA As String
        Dim nL11 As Integer
        nL11 = nL1

        Select Case SL.TYPE
            Case -1 'change on last soil only 
                CHcmdKA = CHcmdKA & "change " & LayerBaseDes & nL11 & " u-perm " & SL.VAL & vbCrLf
            Case 0  'change on both
                CHcmdKA = CHcmdKA & "change " & LayerBaseDes & nL11 & " u-perm " & SL.VAL & vbCrLf
                CHcmdKA = CHcmdKA & "change " & LayerBaseDes & nL11 & " d-perm " & SL.VAL & vbCrLf
            Case 1  'change on first soil only  
                CHcmdKA = CHcmdKA & "change " & LayerBaseDes & nL11 & " d-perm " & SL.VAL & vbCrLf
        End Select

        If CHcmdKA <> "" Then PAR_CHANGEcommand_PERM = CHcmdKA
    End Function


    ''' <summary>
    ''' Writes one "material" line per concrete, steel, rebar and user material. The ByRef arrays
    ''' MCS, MSS, MRS and MUS are resized to match their material arrays and receive the generated
    ''' names, so callers can refer to each material later by index. Each line gives the name and E
    ''' multiplied by FCC.
    ''' </summary>
    Public Function PAR_AddGeneralMaterials(ByRef MC() As StructuralMaterial, ByRef MST() As StructuralMaterial, ByRef MREB() As StructuralMaterial, ByRef MyI As ProjectInformation, ByRef MCS() As String, ByRef MSS() As String, ByRef MRS() As String, ByRef MUSER() As StructuralMaterial, ByRef MUS() As String) As String
        Dim tempSpace1 As String
        Dim i As Integer

        Dim PAR_AddGeneralMaterialsStr As String
        Dim FCC, tempv As Double

        FCC = 1000 ' SI
        If MyI.UnitSystem = UnitSystemID.ENGLISH Then
            FCC = 144
        End If
        If MyI.UnitSystem >= UnitSystemID.MKS Then
            FCC = MyI.ConvE
        End If

        ' This product is the factor actually applied to every E below, whatever the unit-system
        ' branches above set. For example, E = 30000 with ConvE * ConvEL = 1000 is written as
        ' 30000000.
        FCC = MyI.ConvE * MyI.ConvEL

        tempSpace1 = "     "

        PAR_AddGeneralMaterialsStr = PAR_AddGeneralMaterialsStr & "*START GENERAL MATERIALS" & vbCrLf
        PAR_AddGeneralMaterialsStr = PAR_AddGeneralMaterialsStr & tempSpace1 & "* GENERAL CONCRETE MATERIALS - CONVERTED TO CONSISTENT UNITS WITH FORCE/LENGTH^2" & vbCrLf
        ' ReDim Preserve makes MCS the same size as MC, so MCS(i) always names MC(i).
        ReDim Preserve MCS(MC.GetUpperBound(0))
        For i = 0 To MC.GetUpperBound(0)
            MCS(i) = "CONC_" & i & "_" & MC(i).Name
            MCS(i) = MCS(i).Replace(" ", "_")
            ' Names are capped at 8 characters. For example, "CONC_0_C25 30" becomes
            ' "CONC_0_C25_30" after the space replacement and then "CONC_0_C". Min keeps short
            ' names from throwing.
            MCS(i) = MCS(i).Substring(0, System.Math.Min(MCS(i).Length, 8))

            PAR_AddGeneralMaterialsStr = PAR_AddGeneralMaterialsStr & tempSpace1 & "*Concrete material: " & i & " Name= " & MC(i).Name & ", E= " & System.Math.Round(MC(i).E, 3) & MyI.UnitFy & vbCrLf
            tempv = MC(i).E * FCC
            PAR_AddGeneralMaterialsStr = PAR_AddGeneralMaterialsStr & tempSpace1 & tempSpace1 & "material " & MCS(i) & " " & tempv & vbCrLf & vbCrLf
        Next i

        PAR_AddGeneralMaterialsStr = PAR_AddGeneralMaterialsStr & tempSpace1 & "* GENERAL STEEL MEMBER MATERIALS - CONVERTED TO CONSISTENT UNITS WITH FORCE/LENGTH^2" & vbCrLf
        ReDim Preserve MSS(MST.GetUpperBound(0))
        For i = 0 To MST.GetUpperBound(0)
            MSS(i) = "STEEL_" & i & "_" & MST(i).Name
            MSS(i) = MSS(i).Replace(" ", "_")
            ' Substring(0, 8) without Min works here because "STEEL_" plus at least one digit plus
            ' "_" is always 8 or more characters. As a result, the material name never survives
            ' truncation: "STEEL_0_S355" becomes "STEEL_0_".
            MSS(i) = MSS(i).Substring(0, 8)

            PAR_AddGeneralMaterialsStr = PAR_AddGeneralMaterialsStr & tempSpace1 & "*Steel material: " & i & " Name= " & MST(i).Name & ", E= " & System.Math.Round(MST(i).E, 3) & MyI.UnitFy & vbCrLf
            tempv = MST(i).E * FCC
            PAR_AddGeneralMaterialsStr = PAR_AddGeneralMaterialsStr & tempSpace1 & tempSpace1 & "material " & MSS(i) & " " & tempv & vbCrLf & vbCrLf
        Next i

        PAR_AddGeneralMaterialsStr = PAR_AddGeneralMaterialsStr & "* GENERAL REBAR MATERIALS - CONVERTED TO CONSISTENT UNITS WITH FORCE/LENGTH^2, USED FOR ANCHORS" & vbCrLf
        ReDim Preserve MRS(MREB.GetUpperBound(0))
        For i = 0 To MREB.GetUpperBound(0)
            MRS(i) = "REB_" & i & "_" & MREB(i).Name
            MRS(i) = MRS(i).Replace(" ", "_")
            MRS(i) = MRS(i).Substring(0, System.Math.Min(MRS(i).Length, 8))

            PAR_AddGeneralMaterialsStr = PAR_AddGeneralMaterialsStr & tempSpace1 & "*Rebar material: " & i & " Name= " & MREB(i).Name & ", E= " & System.Math.Round(MREB(i).E, 3) & MyI.UnitFy & vbCrLf
            tempv = MREB(i).E * FCC
            PAR_AddGeneralMaterialsStr = PAR_AddGeneralMaterialsStr & tempSpace1 & tempSpace1 & "material " & MRS(i) & " " & tempv & vbCrLf & vbCrLf
        Next i

        PAR_AddGeneralMaterialsStr = PAR_AddGeneralMaterialsStr & tempSpace1 & "* USER DEFINED MATERIALS - CONVERTED TO CONSISTENT UNITS WITH FORCE/LENGTH^2, USED FOR ANCHORS" & vbCrLf
        ReDim Preserve MUS(MUSER.GetUpperBound(0))
        For i = 0 To MUSER.GetUpperBound(0)
            ' User names ignore MUSER(i).Name. "USER_0_U" is exactly 8 characters, so the
            ' fixed-length Substring below always has enough characters.
            MUS(i) = "USER_" & i & "_" & "U"
            MUS(i) = MUS(i).Replace(" ", "_")
            MUS(i) = MUS(i).Substring(0, 8)

            PAR_AddGeneralMaterialsStr = PAR_AddGeneralMaterialsStr & tempSpace1 & "*User material: " & i & " Name= " & MUSER(i).Name & ", E= " & System.Math.Round(MUSER(i).E, 3) & MyI.UnitFy & vbCrLf
            tempv = MUSER(i).E * FCC
            PAR_AddGeneralMaterialsStr = PAR_AddGeneralMaterialsStr & tempSpace1 & tempSpace1 & "material " & MUS(i) & " " & tempv & vbCrLf & vbCrLf
        Next i

        PAR_AddGeneralMaterialsStr = PAR_AddGeneralMaterialsStr & "* END GENERAL MATERIALS " & vbCrLf

        PAR_AddGeneralMaterials = PAR_AddGeneralMaterialsStr

    End Function

    ''' <summary>
    ''' Returns a single "dload step" line for surcharge column i on wall Wname, with both
    ''' intensities multiplied by load factor LF. The return type is undeclared, so the result is an
    ''' Object holding a String.
    ''' </summary>
    Public Function PAR_AddWallSurcharge(ByRef SUR As Surcharge, ByRef tempSpace1 As String, ByRef i As Integer, ByRef Wname As String, ByRef LF As Double)
        Dim PAR_AddWallSurchargeStr As String

        ' Row 1 of SUR.Z and SUR.qX is written before row 0, giving the first elevation/intensity
        ' pair and then the second. Intensities are rounded to 10 decimals to trim floating-point
        ' noise.
        PAR_AddWallSurchargeStr = PAR_AddWallSurchargeStr & tempSpace1 & tempSpace1 & "dload step " & Wname & " " & SUR.Z(1, i) & " " & System.Math.Round(SUR.qX(1, i) * LF, 10) & " " & SUR.Z(0, i) & " " & System.Math.Round(SUR.qX(0, i) * LF, 10) & vbCrLf
        PAR_AddWallSurcharge = PAR_AddWallSurchargeStr
    End Function

    ''' <summary>
    ''' Sets matST to the script name of the wall's material and Estandard to its modulus. The name
    ''' uses the same prefix, index and 8-character rule as PAR_AddGeneralMaterials, so it matches a
    ''' declared material. Estandard is a String, so the Double modulus is stored as text.
    ''' </summary>
    Public Sub WINPARA_SetDefaultWallMaterial(ByRef MyW As Wall, ByRef Windex As Integer, ByRef matST As String, ByRef Estandard As String, ByRef MC() As StructuralMaterial, ByRef MST() As StructuralMaterial)

        ' Clamping keeps each index within the bounds of its material array. For example,
        ' ConcMatIndex 5 with only 3 concretes becomes 2, so the MC and MST lookups below cannot
        ' go out of range. The clamped value is written back to the wall.
        MyW.ConcMatIndex = System.Math.Min(MyW.ConcMatIndex, MC.GetUpperBound(0))
        MyW.SteelMatIndex = System.Math.Min(MyW.SteelMatIndex, MST.GetUpperBound(0))
        MyW.ConcSteelIndex = System.Math.Min(MyW.ConcSteelIndex, RebarSteel.GetUpperBound(0))
        Dim Lm As Integer
        If MyW.WallType = MWALLTYPE.CONCRETE Then
            matST = "CONC_" & MyW.ConcMatIndex & "_" & MC(MyW.ConcMatIndex).Name
            Estandard = MyW.Econc
        ElseIf MyW.WallType = MWALLTYPE.USER Then
            ' User walls get the fixed name "0_WUSER" and take their modulus from the first user
            ' beam.
            matST = "0_WUSER"
            Estandard = MyW.UserBeams(0).E
        Else
            matST = "STEEL_" & MyW.SteelMatIndex & "_" & MST(MyW.SteelMatIndex).Name
            Estandard = MyW.Esteel

            ' For these three wall types, UseReinforcement switches the name and modulus from the
            ' steel material to the concrete material.
            If MyW.WallType = MWALLTYPE.DIAPHRAGM_WALL Or MyW.WallType = MWALLTYPE.CONTIGUOUS_ROW Or MyW.WallType = MWALLTYPE.SHEETPILES Then
                'IF IT IS A CONCRETE SECTION YET USER-REINFORCED EXT CONCRETE IS USED, YOU MUST CHANGE MATERIALS
                If MyW.UseReinforcement = True Then
                    'TEST CONCRETE MATERIAL
                    matST = "CONC_" & MyW.ConcMatIndex & "_" & MC(MyW.ConcMatIndex).Name
                    Estandard = MyW.Econc
                End If
            End If
        End If
        ' Applying the same space replacement and 8-character cut as PAR_AddGeneralMaterials makes
        ' this name equal the MCS or MSS entry for the same index.
        matST = matST.Replace(" ", "_")
        Lm = System.Math.Min(matST.Length, 8)
        matST = matST.Substring(0, Lm)

    End Sub


    ''' <summary>
    ''' Builds the DRED line for wall spacing, which sets reduction ratios of the effective spacings
    ''' over the horizontal spacing S. Explanatory comment lines are written into ByRef CalcString1
    ''' and the DRED command itself is returned. When no reduction is needed, both are left
    ''' untouched and the function returns Nothing.
    ''' </summary>
    Public Function PAR_Generate_DRED_WALL(ByRef MyW As Wall, ByRef ST As Stage, ByRef MyN As Integer, ByRef CalcString1 As String, ByRef tempSpace1 As String) As String
        Dim PAR_Generate_DRED_WALL_C2 As String
        Dim HSPACING, SACT, SPASS, SWATER As Double
        Dim R_WATER As Double
        Dim R_SPASS As Double
        Dim R_SACT As Double
        Dim HasReductions As Boolean
        Dim ZRED As Double

        HasReductions = False


        HSPACING = MyW.S
        SACT = MyW.Sact
        SPASS = MyW.Spass
        SWATER = MyW.Swater

        ' Ratios are rounded to 4 decimals before the equality tests. For example, S = 2.5, Spass
        ' = 1.25 and Swater = 2.5 give Re = 0.5 and Ru = 1, which counts as a reduction.
        R_WATER = System.Math.Round(SWATER / HSPACING, 4)
        R_SPASS = System.Math.Round(SPASS / HSPACING, 4)
        R_SACT = System.Math.Round(SACT / HSPACING, 4)
        ' Only the water and earth-downhill ratios decide whether DRED is written. A wall with
        ' only R_SACT different from 1 gets no DRED line.
        If R_WATER <> 1 Or R_SPASS <> 1 Then HasReductions = True
        If HasReductions = False Then Exit Function

        ' The default reduction elevation is the lower of the last left-surface point and the
        ' first right-surface point.
        ZRED = System.Math.Min(ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y, ST.SurfaceR(0).Y)
        ' Both statements belong to the single-line If. When a fixed passive elevation is used,
        ' ZRED becomes ELpass and the line is written only for stage 0.
        If MyW.UseElPass = True Then ZRED = MyW.ELpass : If MyN > 0 Then Exit Function

        CalcString1 = tempSpace1 & "*Reduction effects for wall spacing are applied with the Dred command:" & vbCrLf

        CalcString1 = CalcString1 & tempSpace1 & "* Wall spacing: Horizontal S= " & System.Math.Round(HSPACING, 3) & " " & MODprojectInfo.GeneralInfo.UnitL & ", For water pressures Sact= " & Math.Round(SACT, 3) & " " & MODprojectInfo.GeneralInfo.UnitL & ", For earth pressures Spass= " & Math.Round(SPASS, 3) & " " & MODprojectInfo.GeneralInfo.UnitL & vbCrLf
        CalcString1 = CalcString1 & tempSpace1 & "* Reduction factors Resisting: Earth downhill Re= Sres/S= " & R_SPASS & ", Earth uphill Ract= Sact/S= " & R_SACT & ", Water Ru= Swater/S = " & R_WATER & vbCrLf
        CalcString1 = CalcString1 & tempSpace1 & "* DRED   " & "Zred     " & "Re    " & "Ru.down    " & "Ract   " & "Ru.uphill " & vbCrLf
        ' Field order is Zred, Re, downhill water ratio, Ract, uphill water ratio. R_WATER fills
        ' both water fields.
        PAR_Generate_DRED_WALL_C2 = tempSpace1 & "DRED " & ZRED & " " & R_SPASS & " " & R_WATER & " " & R_SACT & " " & R_WATER & vbCrLf
        If PAR_Generate_DRED_WALL_C2 <> "" Then PAR_Generate_DRED_WALL = PAR_Generate_DRED_WALL_C2

    End Function
    ''' <summary>
    ''' Turns the ground profile on one side of the wall into surcharge strips, one segment at a
    ''' time. DR_Side of 0 or less uses SurfaceL and anything greater uses SurfaceR. Each segment
    ''' lying wholly at or above the reference level becomes strips from
    ''' PAR_GenerateStripsBetweenTwoPoints.
    ''' </summary>
    Public Function PAR_GenerateUphillStripsForSurface(ByRef MyN As Integer, ByRef Wname As String, ByRef DR_Side As Integer, ByRef ST As Stage, ByRef MyW As Wall, ByRef GWT As GroundWater, ByRef DS As DesignSection, ByRef MyB As Boring, ByRef MySoils() As Soil, ByRef nDIV As Integer, ByRef MinDX As Double, ByRef MyLF As Double) As String
        Dim PAR_GeneralSoilStrC1 As String

        Dim SV1, SV2 As Double
        Dim i, j As Integer

        Dim MyUS_H As Double
        Dim Upper_Y As Double

        Dim Surf_X As Double
        Dim Surf_Y As Double

        Dim N_Y As Double

        'GROUND SURFACE
        If DR_Side <= 0 Then
            ' On the left side, the reference level is the last SurfaceL point. The water level is
            ' the stage value GWT.Z, or the custom water surface sampled at the wall's X.
            j = ST.SurfaceL.GetUpperBound(0)
            Upper_Y = ST.SurfaceL(j).Y
            N_Y = GWT.Z(MyN)
            If GWT.UseCustomSurface(MyN) Then N_Y = GWT.CustomSurface(MyN).Y_Surface(MyW.X)
        Else
            ' On the right side, the reference level is the first SurfaceR point. The water level
            ' comes from GWT.Zexc, or from the custom surface sampled at that point's X.
            Upper_Y = ST.SurfaceR(0).Y
            j = ST.SurfaceR.GetUpperBound(0)
            N_Y = GWT.Zexc(MyN)
            If GWT.UseCustomSurface(MyN) Then N_Y = GWT.CustomSurface(MyN).Y_Surface(ST.SurfaceR(0).X)
        End If

        Dim Surf_Xt As Double
        Dim Surf_Yt As Double

        If DR_Side <= 0 Then
            For i = 0 To j - 1
                Surf_Y = ST.SurfaceL(i).Y
                Surf_Yt = ST.SurfaceL(i + 1).Y
                Surf_X = ST.SurfaceL(i).X
                Surf_Xt = ST.SurfaceL(i + 1).X
                ' A flat segment lying exactly at the reference level adds no load and is skipped.
                ' A segment dipping below the reference level at either end gets a warning comment
                ' instead of strips. For example, with Upper_Y = 0, a segment rising from 0 to 2
                ' becomes strips, and one falling from 0 to -1 gets a warning.
                If Surf_Y = Surf_Yt And Surf_Y = Upper_Y Then
                ElseIf Surf_Y >= Upper_Y And Surf_Yt >= Upper_Y Then
                    ' SV1 and SV2 come from ModMain.SVE evaluated at the reference depth Upper_Y,
                    ' at each end of the segment.
                    SV1 = ModMain.SVE(MyN, Surf_X, Upper_Y, N_Y, MyUS_H, ST, MyB, MyW, True, DS.ProjectInfo.UnitSystem, MySoils, DS, False, DS.UseCustomLineMode, MOD_SoilCodes.SoilCodes(0), False)
                    SV2 = ModMain.SVE(MyN, Surf_Xt, Upper_Y, N_Y, MyUS_H, ST, MyB, MyW, True, DS.ProjectInfo.UnitSystem, MySoils, DS, False, DS.UseCustomLineMode, MOD_SoilCodes.SoilCodes(0), False)

                    ' The strip builder receives the segment's X range and end stresses. The fixed
                    ' arguments 1, 3 and 10 are passed on unchanged.
                    PAR_GeneralSoilStrC1 = PAR_GeneralSoilStrC1 & PAR_GenerateStripsBetweenTwoPoints(MyN, Wname, True, Upper_Y, MyW, Surf_X, Surf_Xt, SV1, SV2, 1, 3, 10, MyLF, ST)
                Else
                    PAR_GeneralSoilStrC1 = PAR_GeneralSoilStrC1 & "* WARNING Stage:" & MyN & " irregular slope does not meet conditions for automatic inclusion" & vbCrLf
                End If
            Next i
        Else
            ' This is the mirror of the left-side loop over SurfaceR segments, using the same
            ' skip, strip and warning rules.
            For i = 0 To j - 1
                Surf_Y = ST.SurfaceR(i).Y
                Surf_Yt = ST.SurfaceR(i + 1).Y
                Surf_X = ST.SurfaceR(i).X
                Surf_Xt = ST.SurfaceR(i + 1).X
                If Surf_Y = Surf_Yt And Surf_Y = Upper_Y Then
                ElseIf Surf_Y >= Upper_Y And Surf_Yt >= Upper_Y Then
                    SV1 = ModMain.SVE(MyN, Surf_X, Upper_Y, N_Y, MyUS_H, ST, MyB, MyW, True, DS.ProjectInfo.UnitSystem, MySoils, DS, False, DS.UseCustomLineMode, MOD_SoilCodes.SoilCodes(0), False)
                    SV2 = ModMain.SVE(MyN, Surf_Xt, Upper_Y, N_Y, MyUS_H, ST, MyB, MyW, True, DS.ProjectInfo.UnitSystem, MySoils, DS, False, DS.UseCustomLineMode, MOD_SoilCodes.SoilCodes(0), False)

                    PAR_GeneralSoilStrC1 = PAR_GeneralSoilStrC1 & PAR_GenerateStripsBetweenTwoPoints(MyN, Wname, True, Upper_Y, MyW, Surf_X, Surf_Xt, SV1, SV2, 1, 3, 10, MyLF, ST)
                Else
                    PAR_GeneralSoilStrC1 = PAR_GeneralSoilStrC1 & "* WARNING Stage:" & MyN & " irregular slope does not meet conditions for automatic inclusion" & vbCrLf
                End If

            Next i
        End If



        ' A surface with a single point runs no loop iterations, so the function returns Nothing.
        If PAR_GeneralSoilStrC1 <> "" Then PAR_GenerateUphillStripsForSurface = PAR_GeneralSoilStrC1

    End Function

End Module
