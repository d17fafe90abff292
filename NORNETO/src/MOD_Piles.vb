''' <summary>
''' Piles (vertical type-2 supports) under the base of retaining walls: settings of the axial
''' capacity, axial capacity from skin friction and end bearing, lateral analysis of the pile group
''' (NAVFAC DM-7.2, subgrade reaction constant with depth) and structural checks of the pile section.
''' </summary>
Module MOD_Piles

    ''' <summary>Pile options shown only when enabled (command "ENABLE PILES" or a development build).</summary>
    Public EnablePiles As Boolean

    Public PileSettings() As PileSetting

    ''' <summary>
    ''' Axial capacity settings. The ultimate capacity is divided by FSallow (FSeq in seismic stages);
    ''' in tension it is cut to TensionRP percent. mSkin multiplies the unit skin friction;
    ''' LimitSkinFriction caps it at the ultimate bond (qS) of the soil.
    ''' </summary>
    Public Class PileSetting
        Public mSkin As Double
        Public LimitSkinFriction As Boolean
        Public FSallow As Double
        Public FSeq As Double
        Public TensionRP As Double

        Public Function PileSettingToString(ByRef DIVS As String, ByRef MyVER As Double) As String
            Return mSkin & DIVS & LimitSkinFriction & DIVS & FSallow & DIVS & FSeq & DIVS & TensionRP & vbCrLf
        End Function

        ''' <summary>
        ''' Reads the line written by PileSettingToString into PS, moving n past it.
        ''' </summary>
        Public Sub StringToPileSetting(ByRef e As String, ByRef n As Integer, ByRef PS As PileSetting, ByRef DIVS As String, ByRef MyVER As Double)
            PS.mSkin = CDbl(GetTextToCharNew(e, n, DIVS, True))
            PS.LimitSkinFriction = CBool(GetTextToCharNew(e, n, DIVS, True))
            PS.FSallow = CDbl(GetTextToCharNew(e, n, DIVS, True))
            PS.FSeq = CDbl(GetTextToCharNew(e, n, DIVS, True))
            PS.TensionRP = CDbl(GetTextToCharNew(e, n))
        End Sub
    End Class

    ''' <summary>
    ''' One default setting: full skin friction without limit, FS 2 (1.5 seismic), tension capacity
    ''' 75% of compression. The values have no units, so MyU does not change them.
    ''' </summary>
    Public Sub Reset_PileSettings(ByRef MyU As Integer)
        ReDim PileSettings(0)
        PileSettings(0) = New PileSetting
        PileSettings(0).mSkin = 1.0
        PileSettings(0).LimitSkinFriction = False
        PileSettings(0).FSallow = 2.0
        PileSettings(0).FSeq = 1.5
        PileSettings(0).TensionRP = 75.0
    End Sub

    ''' <summary>
    ''' Ultimate axial capacity of pile SP below the wall base at elevation Ytop: skin friction on
    ''' the embedded length (nF steps, trapezoidal rule as in Tieback_CAPG: K0 sv' tan(phi) times
    ''' mSkin plus cohesion) and, in compression (WallIsAbove), end bearing sv' Nq + c Nc at the tip.
    ''' Stresses of the retaining wall R are included in sv'.
    ''' </summary>
    Public Function PILE_FindAxialCapacity(ByRef MyN As Integer, ByRef SP As Support, ByRef Ytop As Double, ByRef MyB As Boring, ByRef MyW As Wall,
                                           ByRef ST As Stage, ByRef GWT As MODwater.GroundWater, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode,
                                           ByVal nF As Integer, ByRef DS As DesignSection, ByRef LimitSkin As Boolean, ByRef A_Skin As Double, ByRef WallIsAbove As Boolean,
                                           ByRef MyU As Integer, ByRef R As MOD_RT_WALL.RT_Wall, ByRef PS As PileSetting, ByRef UseCustomLineMode As Boolean) As Double
        Dim i As Integer, zi As Integer
        Dim Ipile As Double, DX As Double, DY As Double, Epile As Double
        Dim Perim As Double, Atip As Double
        Dim X(nF) As Double, Z(nF) As Double, T(nF) As Double
        Dim WEL As Double, Wu As Double, Sv As Double, K0 As Double, Cap As Double
        Dim MyS As Soil
        Dim DIFk As Double, WRK As Double
        Dim b As Double, Lemb As Double, Lstep As Double, ZtipPile As Double

        If nF < 1 Then nF = 1
        ' Same unit handling as the tieback capacity (Tieback_CAPG): stresses from SVE and c / DIFk,
        ' pile sizes from GetPileSizeFromSupport; WRK converts a soil bond to the same units.
        DIFk = 1 / DS.ProjectInfo.ConvC
        If MyU = 1 Then
            WRK = 0.144
        Else
            WRK = DS.ProjectInfo.ConvC
            If MyU = 5 Then WRK = WRK * 10000
        End If

        GetPileSizeFromSupport(SP, Ipile, DX, DY, Epile, MyU)
        If Struts(SP.Index).IsPipe Then
            Perim = Math.PI * DX
            Atip = Math.PI * DX ^ 2 / 4
        Else
            Perim = 2 * (DX + DY)
            Atip = DX * DY
        End If

        b = SP.Angle * Math.PI / 180
        ' Embedded length: from the wall base (or the pile top if lower) to the pile tip.
        ZtipPile = SP.Z - SP.Lfree * Math.Abs(Math.Sin(b))
        Dim Zstart As Double = Math.Min(Ytop, SP.Z)
        Lemb = Zstart - ZtipPile
        If Lemb <= 0 Then Return 0.0
        Lstep = Lemb / nF

        For i = 0 To nF
            Z(i) = Zstart - Lstep * i
            X(i) = SP.X
            If Math.Abs(Math.Sin(b)) > 0.0001 Then X(i) = SP.X - (SP.Z - Z(i)) * Math.Cos(b) / Math.Sin(b)
            If UseCustomLineMode = True Then DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, X(i), DS, MyB, MySoils)
            WEL = Water_EL(MyN, GWT, X(i), MyW.X)
            Wu = Water_UatXYZ(MyN, GWT, MyW, ST, ST, X(i), Z(i), 0, MyU, DS.ProjectInfo, DS)
            Sv = SVE(MyN, X(i), Z(i), WEL, Wu, ST, MyB, MyW, True, MyU, MySoils, DS, R, UseCustomLineMode, tempUserCode, False)
            MyS = SoilAt_XYZ(MyN, X(i), Z(i), ST, MyB, MyW, MySoils, tempUserCode, False, DS, False, False, False)
            zi = LayerAt_XYZ(MyN, X(i), Z(i), ST, MyB, MyW, DS, False)
            If zi >= 0 Then
                K0 = MyB.Ko(zi)
                T(i) = A_Skin * (K0 * Math.Abs(Sv) * Math.Tan(MyS.FR * Math.PI / 180) + MyS.c / DIFk)
                ' The ultimate bond of the soil caps the unit skin friction (bond times WRK, as the
                ' bond capacity of Tieback_CAPG).
                If LimitSkin And MyS.Bond > 0 Then T(i) = Math.Min(T(i), MyS.Bond * WRK)
            Else
                T(i) = 0
            End If
            If i > 0 Then Cap += Perim * Lstep * (T(i - 1) + T(i)) / 2
        Next

        If WallIsAbove Then
            ' End bearing at the tip, bearing factors of a deep foundation.
            Dim phi As Double = MyS.FR * Math.PI / 180
            Dim Nq As Double = Math.Exp(Math.PI * Math.Tan(phi)) * Math.Tan(Math.PI / 4 + phi / 2) ^ 2
            Dim Nc As Double = 9.0
            If phi > 0.0001 Then Nc = (Nq - 1) / Math.Tan(phi)
            If zi >= 0 Then Cap += Atip * (Math.Abs(Sv) * Nq + Nc * MyS.c / DIFk)
        End If

        Return Cap
    End Function

    ''' <summary>
    ''' Lateral loads of a group of piles fixed in a rigid wall base, NAVFAC DM-7.2 with a subgrade
    ''' reaction constant with depth (long piles, Hetenyi): beta = (K/4EI)^0.25 with K = ks x width;
    ''' fixed head: head deflection P beta / K, head moment P / (2 beta). The group load FXgroup per
    ''' unit wall length moves all heads by the same DXcalc; each pile takes GLPP = stiffness x DXcalc
    ''' and its head moment is FXep.
    ''' </summary>
    Public Sub DM7_LateralPileAnalysis(ByRef DR_Side As Integer, ByRef Xpile() As Double, ByRef Lfree() As Double, ByRef spile() As Double, ByRef Kpile() As Double,
                                       ByRef FXgroup As Double, ByRef ZbotWall() As Double, ByRef DXpile() As Double, ByRef dypile() As Double,
                                       ByRef Ipile() As Double, ByRef Epile() As Double, ByRef MyU As Integer,
                                       ByRef GLPP() As Double, ByRef FXep() As Double, ByRef DXcalc As Double)
        Dim n As Integer, MN As Integer = Xpile.GetUpperBound(0)
        Dim Beta(MN) As Double, Kh(MN) As Double, Kstiff(MN) As Double
        Dim SumK As Double
        ReDim GLPP(MN)
        ReDim FXep(MN)
        DXcalc = 0
        For n = 0 To MN
            Kh(n) = Math.Max(Kpile(n), 0) * DXpile(n)
            If Kh(n) > 0 And Epile(n) * Ipile(n) > 0 Then
                Beta(n) = (Kh(n) / (4 * Epile(n) * Ipile(n))) ^ 0.25
                ' Lateral stiffness of a fixed-head pile.
                Kstiff(n) = Kh(n) / Beta(n)
                If spile(n) > 0 Then SumK += Kstiff(n) / spile(n)
            End If
        Next
        If SumK <= 0 Then Exit Sub
        DXcalc = FXgroup / SumK
        For n = 0 To MN
            If Beta(n) > 0 Then
                GLPP(n) = Kstiff(n) * DXcalc
                FXep(n) = GLPP(n) / (2 * Beta(n))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Average subgrade modulus on the vertical line at X from Ztop down to Zbot (nDiv steps): ks of
    ''' each soil (f), or E / D of the pile width D when no ks is given.
    ''' </summary>
    Public Function Find_SubgradeModulusAlongVerticalLine(ByRef MyN As Integer, ByRef DS As DesignSection, ByRef MySoils() As Soil, ByRef MyB As Boring,
                                                          ByRef ST As Stage, ByRef GWT As MODwater.GroundWater, ByRef X As Double, ByVal Ztop As Double, ByRef Zbot As Double,
                                                          ByRef MyW As Wall, ByRef tempUserCode As General_SoilCode, ByVal nDiv As Integer, ByRef D As Double,
                                                          ByRef MyU As Integer, ByRef UseCustomLineMode As Boolean) As Double
        Dim i As Integer, Z As Double, ks As Double, Sum As Double, nP As Integer
        Dim MyS As Soil
        If nDiv < 1 Then nDiv = 1
        For i = 0 To nDiv
            Z = Ztop - (Ztop - Zbot) * i / nDiv
            If UseCustomLineMode = True Then DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, X, DS, MyB, MySoils)
            If LayerAt_XYZ(MyN, X, Z, ST, MyB, MyW, DS, False) < 0 Then Continue For
            MyS = SoilAt_XYZ(MyN, X, Z, ST, MyB, MyW, MySoils, tempUserCode, False, DS, False, False, False)
            ks = MyS.f
            If ks <= 0 And D > 0 Then ks = MyS.E / D
            Sum += ks
            nP += 1
        Next
        If nP = 0 Then Return 0.0
        Return Sum / nP
    End Function

    ''' <summary>
    ''' Steel section of the pile (its strut section) as a beam for the steel design routines.
    ''' </summary>
    Private Function PileBeam(ByRef STR As MOD_Struts.Strut) As MOD_SteelBeams.SteelBeam
        Dim TempBeam As New MOD_SteelBeams.SteelBeam
        TempBeam.A = STR.A : TempBeam.bf = STR.bf : TempBeam.Cw = STR.Cw : TempBeam.D = STR.D
        TempBeam.E = STR.E : TempBeam.Fy = STR.Fy : TempBeam.IsBeam = STR.IsBeam : TempBeam.IsCustom = STR.IsCustom
        TempBeam.IsPipe = STR.IsPipe : TempBeam.IsFlat = STR.IsFlat : TempBeam.Ixx = STR.Ixx : TempBeam.Iyy = STR.Iyy
        TempBeam.J = STR.J : TempBeam.k = STR.k : TempBeam.rT = STR.rT : TempBeam.rX = STR.rX : TempBeam.rY = STR.rY
        TempBeam.Section = STR.Section : TempBeam.Sxx = STR.Sxx : TempBeam.Syy = STR.Syy : TempBeam.T = STR.T
        TempBeam.tf = STR.tf : TempBeam.tP = STR.tP : TempBeam.tw = STR.tw : TempBeam.W = STR.W
        TempBeam.Zxx = STR.Zxx : TempBeam.Zyy = STR.Zyy
        Return TempBeam
    End Function

    ''' <summary>
    ''' Beam check lengths of a pile as for a raker (Check_Steel_Raker): the free length SP.Lfree.
    ''' </summary>
    Private Function PileBeamCheck(ByRef SP As Support, ByRef STR As MOD_Struts.Strut) As MOD_SteelBeams.Beam_Check
        Dim MyBM As MOD_SteelBeams.Beam_Check
        MyBM.AnA = 0 : MyBM.Cb = 1 : MyBM.CmX = 1 : MyBM.CmY = 1 : MyBM.Kx = 1 : MyBM.Ky = 1
        MyBM.Lb = SP.Lfree
        MyBM.Lx = SP.Lfree
        MyBM.Ly = SP.Lfree
        MyBM.UseAngleA = True
        MyBM.AnB = STR.Rotation
        MyBM.IncludeWeight = False
        Return MyBM
    End Function

    ''' <summary>
    ''' Structural stress ratio of the pile under moment M and axial force P with the allowable
    ''' support steel code. With OptionStoreResult the ratio is stored as the pile's structural
    ''' stress check of stage MyN.
    ''' </summary>
    Public Function PileStressCheck_STR(ByRef MyN As Integer, ByRef SP As Support, ByRef M As Double, ByRef P As Double, ByRef DS As DesignSection,
                                        ByRef MyU As Integer, ByVal OptionStoreResult As Boolean, ByRef iSP As Integer) As Double
        Dim MyBM As MOD_SteelBeams.Beam_Check
        Dim MyL As MOD_Loads.BeamLoad
        Dim TextR As String = ""
        Dim STR As MOD_Struts.Strut = Struts(SP.Index)
        Dim TempBeam As MOD_SteelBeams.SteelBeam = PileBeam(STR)
        MyBM = PileBeamCheck(SP, STR)
        MyL.P = P
        MyL.Mx = Math.Abs(M)
        MyL.My = 0 : MyL.MxDL = 0 : MyL.MyDL = 0 : MyL.Vx = 0 : MyL.Vy = 0 : MyL.T = 0
        MOD_SteelBeams.Analyze_SteelBeamComb(TempBeam, MyL, MyBM, TextR, SteelCodes(DS.MySupportSteelCodeALL), MyU, STR.SteelMatIndex, False)
        If OptionStoreResult Then
            Try
                SP.StressCheckSTR(MyN) = MyBM.StressCheck
            Catch ex As Exception
            End Try
        End If
        Return MyBM.StressCheck
    End Function

    ''' <summary>
    ''' Allowable moment of the pile section under axial force P (Mall_SteelBeam, allowable support
    ''' steel code).
    ''' </summary>
    Public Function PileStressCheck_FindMallow(ByRef MyN As Integer, ByRef SP As Support, ByRef MySTRS() As MOD_Struts.Strut, ByRef M As Double, ByRef P As Double,
                                               ByRef DS As DesignSection, ByRef MyU As Integer, ByRef iSP As Integer) As Double
        Dim STR As MOD_Struts.Strut = MySTRS(SP.Index)
        Dim TempBeam As MOD_SteelBeams.SteelBeam = PileBeam(STR)
        Dim MyBM As MOD_SteelBeams.Beam_Check = PileBeamCheck(SP, STR)
        Return MOD_SteelBeams.Mall_SteelBeam(TempBeam, SteelCodes(DS.MySupportSteelCodeALL), MyBM, Math.Abs(P), MyU, Math.Abs(M), 0)
    End Function

End Module
