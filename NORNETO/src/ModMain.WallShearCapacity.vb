' Computes the shear capacity of an excavation wall for one construction stage, turns it into a
' demand-to-capacity ratio, and redesigns wall sections and then refreshes capacities for every
' stage. Update_WallCapacity_V picks a capacity routine by wall type and reinforcement flags. Each
' routine writes VultL and VultR, indexed by wall node and stage, and the ratio loop then reads
' these against the end shears VI and VJ. A safety factor is applied afterwards by dividing those
' arrays, so a capacity routine must run before Vcap_DIVIDE, and the ratio loop must run last. The
' two redesign functions find the critical stage and location, call a section redesign routine,
' then call the moment capacity update for each stage.
Imports NORNETO.MOD_Concrete
Imports Microsoft.Office.Interop
Imports System.Threading.Thread
Imports NORNETO.MOD_RTW
Imports NORNETO.MOD_SoilStrata
Imports NORNETO.MOD_Liquefaction_Potential

Partial Module ModMain
    'MATERIAL PROPERTIES DATA BASE
    'DESIGN CODES DATA BASE

#Region "CALCULATE DEFORMATIONS AND CHECK IF STRESSES OR DEFORMATIONS GOVERN DESIGN"
    ''' <summary>
    ''' Fills VultL and VultR for stage MyN, then StressCheckV for nodes 0 to Nd. A Windex of 0
    ''' reads stage flags from DS.Stages and any other value reads them from DS.StagesR. FSwall is
    ''' applied only when UseWallFS is set.
    ''' </summary>
    Public Sub Update_WallCapacity_V(ByRef MyW As Wall, ByRef MyP() As Double, ByVal MyN As Integer, ByVal MyU As Integer, ByRef DS As MOD_DesignSections.DesignSection, ByVal Windex As Integer, ByRef UseWallFS As Boolean, ByVal FSwall As Double, ByRef ConcCodeIndex1 As Integer)
        Dim J As Integer
        Dim Go_ShearSpacingCheck As Boolean = False
        Dim Go_Seismic_ShearSpacingCheck As Boolean = False
        ' This result decides whether the shear spacing check runs at the end. The reinforced
        ' concrete pile branches and the diaphragm wall branch below set it to True whatever it
        ' was here.
        If Windex = 0 Then
            Go_Seismic_ShearSpacingCheck = MOD_Concrete.ConcreteCodes(ConcCodeIndex1).ExamineIfHighSeismicApplies(DS, DS.Stages(MyN))
        Else
            Go_Seismic_ShearSpacingCheck = MOD_Concrete.ConcreteCodes(ConcCodeIndex1).ExamineIfHighSeismicApplies(DS, DS.StagesR(MyN))
        End If
        Dim UseWallAxial As Boolean = If(Windex = 0, DS.Stages(MyN).UseWallAxial, DS.StagesR(MyN).UseWallAxial)
        Select Case MyW.WallType
            Case 0  'Soldier Pile
                If MyW.UseReinforcement = False Then
                    VSP_Wall(MyW, MyN, MyU, DS, False)
                    If UseWallFS Then
                        ' For steel sections only steel codes 1, 2 and 4 divide the capacity by
                        ' FSwall. Codes 0, 3 and 5, and any other code, leave it undivided.
                        Select Case DS.MySteelCode
                            Case 0
                            Case 1
                                Vcap_DIVIDE(MyN, MyW, FSwall)
                            Case 2
                                Vcap_DIVIDE(MyN, MyW, FSwall)
                            Case 3
                            Case 4
                                Vcap_DIVIDE(MyN, MyW, FSwall)
                            Case 5
                        End Select
                    End If
                Else
                    'Reinforced concrete
                    If MyW.UsePlainConcrete = False Then
                        ' Reinforced piles get their per-node capacity from Vu_CIRCOL, which also
                        ' updates the wall's shear spacing fields.
                        Call VSP_CIRCOL(MyW, MyN, MyU, MOD_Concrete.ConcreteCodes(DS.ConcCodeIndex), UseWallAxial)
                        Go_Seismic_ShearSpacingCheck = True
                    Else
                        Vcapacity_PlainPileWall(MyN, MyW, MyU, DS.ProjectInfo)
                    End If
                    ' This runs after either concrete routine, so both reinforced and plain pile
                    ' capacities are divided.
                    If UseWallFS Then Vcap_DIVIDE(MyN, MyW, FSwall)
                End If
            Case 1 'Sheet Pile
                Call VSheetPile_Wall(MyW, MyN, MyU, DS)
                If UseWallFS Then
                    Select Case DS.MySteelCode
                        Case 0
                        Case 1
                            Vcap_DIVIDE(MyN, MyW, FSwall)
                        Case 2
                            Vcap_DIVIDE(MyN, MyW, FSwall)
                        Case 3
                        Case 4
                            Vcap_DIVIDE(MyN, MyW, FSwall)
                        Case 5
                    End Select
                End If
            ' Unreinforced secant piles first take the steel beam capacity, divided by steel code
            ' as above. The overload called below then lowers it to the plain concrete capacity
            ' wherever that is smaller.
            Case 2 'Secant Pile Wall
                If MyW.UseReinforcement = False Then
                    Call VSP_Wall(MyW, MyN, MyU, DS, False)
                    If UseWallFS Then
                        Select Case DS.MySteelCode
                            Case 0
                            Case 1
                                Vcap_DIVIDE(MyN, MyW, FSwall)
                            Case 2
                                Vcap_DIVIDE(MyN, MyW, FSwall)
                            Case 3
                            Case 4
                                Vcap_DIVIDE(MyN, MyW, FSwall)
                            Case 5
                        End Select
                    End If
                    ' Passing FSwall divides only the concrete value, because the steel value was
                    ' already divided above. Passing 1 keeps the concrete value as computed before
                    ' the minimum is taken.
                    If UseWallFS Then
                        Vcapacity_PlainPileWall(MyN, MyW, MyU, DS.ProjectInfo, True, FSwall)
                    Else
                        Vcapacity_PlainPileWall(MyN, MyW, MyU, DS.ProjectInfo, True, 1)
                    End If
                Else
                    If MyW.UsePlainConcrete = False Then
                        'Reinforced concrete
                        Call VSP_CIRCOL(MyW, MyN, MyU, MOD_Concrete.ConcreteCodes(DS.ConcCodeIndex), UseWallAxial)
                        Go_Seismic_ShearSpacingCheck = True
                    Else
                        Vcapacity_PlainPileWall(MyN, MyW, MyU, DS.ProjectInfo)
                    End If
                    If UseWallFS Then Vcap_DIVIDE(MyN, MyW, FSwall)
                End If
            Case 3  'Secant Pile
                If MyW.UseReinforcement = False Then
                    VSP_Wall(MyW, MyN, MyU, DS, False)
                    If UseWallFS Then
                        Select Case DS.MySteelCode
                            Case 0
                            Case 1
                                Vcap_DIVIDE(MyN, MyW, FSwall)
                            Case 2
                                Vcap_DIVIDE(MyN, MyW, FSwall)
                            Case 3
                            Case 4
                                Vcap_DIVIDE(MyN, MyW, FSwall)
                            Case 5
                        End Select
                    End If
                Else
                    If MyW.UsePlainConcrete = False Then
                        'Reinforced concrete
                        Call VSP_CIRCOL(MyW, MyN, MyU, MOD_Concrete.ConcreteCodes(DS.ConcCodeIndex), UseWallAxial)
                        Go_Seismic_ShearSpacingCheck = True
                    Else
                        Vcapacity_PlainPileWall(MyN, MyW, MyU, DS.ProjectInfo)
                    End If
                    If UseWallFS Then Vcap_DIVIDE(MyN, MyW, FSwall)
                End If
            Case 4  'Diaphragm Wall
                ' The safety factor for this wall type is applied by Vcap_DIVIDE on the next line,
                ' and only when UseWallFS is set.
                Vcapacity_SlurryWall(MyW, MyP, MyN, FSwall, MyU, UseWallAxial, MOD_Concrete.ConcreteCodes(DS.ConcCodeIndex))
                If UseWallFS Then Vcap_DIVIDE(MyN, MyW, FSwall)
                Go_Seismic_ShearSpacingCheck = True
            Case 5  'Secant Pile Slab
                Call VSP_Wall(MyW, MyN, MyU, DS, False)
                If UseWallFS Then
                    Select Case DS.MySteelCode
                        Case 0
                        Case 1
                            Vcap_DIVIDE(MyN, MyW, FSwall)
                        Case 2
                            Vcap_DIVIDE(MyN, MyW, FSwall)
                        Case 3
                        Case 4
                            Vcap_DIVIDE(MyN, MyW, FSwall)
                        Case 5
                    End Select
                End If
            ' Case 7 hands the whole calculation to the retaining wall module, using the record
            ' DS.RT_Wal(Windex). Wall type 6 and any type above 7 match no case, so their VultL
            ' and VultR keep whatever values they already held.
            Case 7
                'Retaining Wall
                Call MOD_RT_WALL.Vcapacity_RetainingWall(MyW, MyP, MyN, MyU, DS, DS.RT_Wal(Windex), MOD_Concrete.ConcreteCodes(DS.ConcCodeIndex))
                If UseWallFS Then Vcap_DIVIDE(MyN, MyW, FSwall)
        End Select

        'DETERMINE STRESS CHECK RATIO
        Try
            ' Exceptions from the spacing check are swallowed so that the ratio loop below still
            ' runs.
            If Go_Seismic_ShearSpacingCheck Then MOD_Concrete.ConcreteCodes(ConcCodeIndex1).ExamineWallShearSpacing(MyW, DS.ProjectInfo, Go_ShearSpacingCheck)
        Catch ex As Exception
        End Try
        Try
            Dim V1, V2 As Double
            For J = 0 To MyW.Nd
                ' -1 marks an end whose ratio could not be formed, since any valid ratio is zero
                ' or positive.
                V1 = -1 : V2 = -1
                Try
                    ' The sign of the shear selects the capacity side: a shear at or below zero is
                    ' checked against VultL and a positive one against VultR. For example, VI =
                    ' -30 with VultL = 60 gives V1 = 0.5.
                    If MyW.VI(J, MyN) <= 0 Then
                        V1 = Math.Abs(MyW.VI(J, MyN) / MyW.VultL(J, MyN))
                    ElseIf MyW.VI(J, MyN) > 0 Then
                        V1 = Math.Abs(MyW.VI(J, MyN) / MyW.VultR(J, MyN))
                    End If
                    ' The same rule applies at end J. For example, VJ = 45 with VultR = 90 gives
                    ' V2 = 0.5, and the larger of the two end ratios is stored.
                    If MyW.VJ(J, MyN) <= 0 Then
                        V2 = Math.Abs(MyW.VJ(J, MyN) / MyW.VultL(J, MyN))
                    ElseIf MyW.VJ(J, MyN) > 0 Then
                        V2 = Math.Abs(MyW.VJ(J, MyN) / MyW.VultR(J, MyN))
                    End If
                    ' Zero shear over zero capacity gives NaN, which fails the >= 0 test and is
                    ' treated as a missing ratio. A nonzero shear over zero capacity gives
                    ' infinity, which passes the test and is stored.
                    If V2 >= 0 And V1 >= 0 Then
                        MyW.StressCheckV(J, MyN) = Math.Max(V1, V2)
                    Else
                        If V2 >= 0 Then
                            MyW.StressCheckV(J, MyN) = V2
                        ElseIf V1 >= 0 Then
                            MyW.StressCheckV(J, MyN) = V1
                        Else
                            ' 100 is stored when neither end yields a ratio; the catch below
                            ' stores the same value when an array access throws.
                            MyW.StressCheckV(J, MyN) = 100
                        End If
                    End If
                Catch ex As Exception
                    MyW.StressCheckV(J, MyN) = 100
                End Try
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Divides both capacity arrays by FS at every node of stage MyN, including nodes flagged
    ''' DoNotUseBaseWall; for example, FS = 2 turns 100 into 50. Each call divides again, so it must
    ''' run once per fresh capacity computation.
    ''' </summary>
    Public Sub Vcap_DIVIDE(ByVal MyN As Integer, ByRef MyW As Wall, ByVal FS As Double)
        Dim J As Integer
        For J = 0 To MyW.Nd
            MyW.VultL(J, MyN) = MyW.VultL(J, MyN) / FS : MyW.VultR(J, MyN) = MyW.VultR(J, MyN) / FS
        Next
    End Sub
    ''' <summary>
    ''' Computes concrete shear capacity per node of a diaphragm wall for stage MyN, using each
    ''' node's slab section chosen through SlabIndex. Both sides receive the same value, and nodes
    ''' flagged DoNotUseBaseWall are left untouched.
    ''' </summary>
    Public Sub Vcapacity_SlurryWall(ByRef MyW As Wall, ByVal MyP() As Double, ByVal MyN As Integer, ByVal FS As Double, ByVal MyU As Integer, ByVal IncludeAxialB As Boolean, ByRef CC As ConcreteCode)
        Dim J As Integer
        Dim V As Double
        Dim Mu As Double
        Dim MU1 As Double, VU1 As Double
        Dim TempSlab As MOD_Slabs.Slab

        Dim h As Double, d As Double

        'CONVERSIONS
        '1=cm,nn/cm2    nn*100/10000              n/100
        '2=in,ksi       nn/2.54*1000/25.4/25.4    nn/645.16
        '3=ft,ksf       nn*1000/(12*2.54)^2/10000 nn/929.03
        Dim ConvertRevStoPSI As Double = 1
        Dim ConvertRebarArea As Double = 1
        Dim ConvertMom As Double = 1
        Dim ConvertAxial As Double = 1
        Dim FvConc As Double = CC.Fv

        'If Beam Rebar is TYPE 2 (Lumped Point of Inflection Rebar distribution) 
        'then, Beam Rebar = Slope (Rv.Ast) of increasing/decreasing Ast region * total length
        '                             With Beam, Slope (Rv.Ast) must be converted to be in units of per unit-length,
        '                             thus multiply by unit length to get total Ast
        'Otherwise, For Uniformly Distributed Rebar
        'Beam Rebar = Rv.Ast is equal to total rebar provided

        CopySlab(MyW.Diaphragm(MyW.SlabIndex(0)), TempSlab)
        Dim UnitF As UnitConversion
        ' For unit systems 2 and above, the slab copy is converted and the three scale factors are
        ' taken from UnitF. For lower systems all factors stay at 1.
        If MyU >= 2 Then
            UnitF = DetermineUnitConvertor(UnitConvert(MyU - 1), UnitConvert(0))
            ModifyUnits_Slab(TempSlab, UnitF, False)
            ConvertRevStoPSI = 1 / UnitF.F
            ConvertMom = UnitF.F
            ConvertAxial = UnitF.M
        End If
        Dim SlabRebarConcentration As Double
        ' Rebar concentration is Ast scaled by Bf over Sh; for example, Ast 2, Bf 12 and Sh 6 give
        ' 4. When Sh is zero it stays at zero.
        If TempSlab.Sh > 0 Then
            SlabRebarConcentration = TempSlab.Rv.Ast * TempSlab.Bf / TempSlab.Sh
        End If
        Dim Svx As Double = TempSlab.Sv
        ' Index tracks which slab TempSlab currently holds, so the copy and unit conversion are
        ' redone only where SlabIndex changes along the wall.
        Dim Index As Integer = MyW.SlabIndex(0)
        For J = 0 To MyW.Nd
            If MyW.DoNotUseBaseWall(J, MyN) Then Continue For
            ' Mu holds the larger absolute end shear, not a moment.
            Mu = Math.Max(Math.Abs(MyW.VI(J, MyN)), Math.Abs(MyW.VJ(J, MyN))) 'STILL IN ABSOLUTE VALUES
            If Mu > 0 Then
                VU1 = Math.Abs(MyW.VI(J, MyN)) / Mu : d = Math.Abs(MyW.VJ(J, MyN)) / Mu
                If VU1 = 1 Then V = MyW.VI(J, MyN) Else V = MyW.VJ(J, MyN)
            Else
                V = 0
            End If
            ' MU1 takes the node's M and h takes its P. They reach Vconc_Cap_Rect scaled by
            ' ConvertAxial and ConvertMom respectively.
            MU1 = MyW.M(J, MyN)
            h = MyW.P(J, MyN)
            If MyW.SlabIndex(J) <> Index Then
                Index = MyW.SlabIndex(J)
                CopySlab(MyW.Diaphragm(Index), TempSlab)
                If MyU >= 2 Then ModifyUnits_Slab(TempSlab, UnitF, False)

                ' The concentration is reset so that a new slab with Sh of zero does not inherit
                ' the previous slab's value.
                SlabRebarConcentration = 0
                If TempSlab.Sh > 0 Then
                    SlabRebarConcentration = TempSlab.Rv.Ast * TempSlab.Bf / TempSlab.Sh
                End If
                Svx = TempSlab.Sv
            End If
            ' Without axial load, Vconc_Cap_Slab is used; with it, Vconc_Cap_Rect also receives
            ' moment and P. Either result is scaled by CC.Fv and by the inverse force factor.
            If Not IncludeAxialB Then
                MyW.VultL(J, MyN) = FvConc * ConvertRevStoPSI * Vconc_Cap_Slab(TempSlab, SlabRebarConcentration, Svx, ConvertMom * V)
                MyW.VultR(J, MyN) = FvConc * ConvertRevStoPSI * Vconc_Cap_Slab(TempSlab, SlabRebarConcentration, Svx, ConvertMom * V)
            Else
                MyW.VultL(J, MyN) = FvConc * ConvertRevStoPSI * Vconc_Cap_Rect(TempSlab, SlabRebarConcentration, Svx, MU1 * ConvertAxial, ConvertMom * V, ConvertMom * h, True, False)
                MyW.VultR(J, MyN) = FvConc * ConvertRevStoPSI * Vconc_Cap_Rect(TempSlab, SlabRebarConcentration, Svx, MU1 * ConvertAxial, ConvertMom * V, ConvertMom * h, True, False)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Sets steel soldier pile shear capacity from MyW.Beam. The value is the same at every used
    ''' node and on both sides. With OptionExamineWithExistingCap set, it only lowers the capacities
    ''' already stored.
    ''' </summary>
    Public Function VSP_Wall(ByRef MyW As Wall, ByVal MyN As Integer, ByVal MyU As Integer, ByRef DS As MOD_DesignSections.DesignSection, ByVal OptionExamineWithExistingCap As Boolean)
        Dim j As Integer
        'CONVERSIONS
        ' 1 = CM
        ' 2=cm,in
        '
        ' ConvL * j = CONVERTED to CM
        ' to CONVERT CM to in, USE *0.393701
        '
        If OptionExamineWithExistingCap = False Then
            For j = 0 To MyW.Nd
                If MyW.DoNotUseBaseWall(j, MyN) Then Continue For
                MyW.VultL(j, MyN) = Vcap_SoldierPile(MyW.Beam, DS.MySteelCode, MyU)
                MyW.VultR(j, MyN) = MyW.VultL(j, MyN)
            Next
        Else
            Dim Vc_SP As Double
            For j = 0 To MyW.Nd
                If MyW.DoNotUseBaseWall(j, MyN) Then Continue For
                Vc_SP = Vcap_SoldierPile(MyW.Beam, DS.MySteelCode, MyU)
                MyW.VultL(j, MyN) = Math.Min(Vc_SP, MyW.VultL(j, MyN))
                MyW.VultR(j, MyN) = Math.Min(Vc_SP, MyW.VultR(j, MyN))
            Next
        End If
    End Function
    ''' <summary>
    ''' For each used node, the left capacity comes from VI and the right capacity from VJ through
    ''' Vu_CIRCOL, using the node's own section, moment and P. Shear_MeetsSpacing is reset to True
    ''' before the loop and passed into every call. Len_BackSide counts calls that return
    ''' Rebar_Returned as False.
    ''' </summary>
    Public Function VSP_CIRCOL(ByRef MyW As Wall, ByVal MyN As Integer, ByVal MyU As Integer, ByRef CC As ConcreteCode, ByRef OptionIncludeAxial As Boolean) As Boolean
        Dim j As Integer
        MyW.Shear_MeetsSpacing = True
        Dim Shear_MsgLog As String
        Dim Is_RebarSteelSafe As Boolean
        Dim Rebar_Returned As Boolean
        Dim Len_BackSide As Integer = 0
        For j = 0 To MyW.Nd
            If MyW.DoNotUseBaseWall(j, MyN) Then Continue For
            MyW.VultL(j, MyN) = Vu_CIRCOL(MyW.Diaphragm(MyW.SlabIndex(j)), MyW.M(j, MyN), MyW.VI(j, MyN), Is_RebarSteelSafe, Rebar_Returned, Shear_MsgLog, MyU, MyW.Shear_MaxSpaceV, MyW.Shear_MeetsSpacing, CC, MyW.P(j, MyN), OptionIncludeAxial)
            If Rebar_Returned = False Then Len_BackSide = Len_BackSide + 1
            MyW.VultR(j, MyN) = Vu_CIRCOL(MyW.Diaphragm(MyW.SlabIndex(j)), MyW.M(j, MyN), MyW.VJ(j, MyN), Is_RebarSteelSafe, Rebar_Returned, Shear_MsgLog, MyU, MyW.Shear_MaxSpaceV, MyW.Shear_MeetsSpacing, CC, MyW.P(j, MyN), OptionIncludeAxial)
            If Rebar_Returned = False Then Len_BackSide = Len_BackSide + 1
        Next
        MyW.Shear_ReinforcementIsChecked = True
    End Function
    ''' <summary>
    ''' Returns allowable steel shear stress as Fy times phi times SteelCodes(MyN).Rv, where MyN is
    ''' a steel code index, not a stage. Phi is 0.9 for codes 1 and 2, 0.85 for code 4, and 1.0
    ''' otherwise. For example, Fy 50 with code 1 and Rv 0.6 gives 27.
    ''' </summary>
    Public Function Tall_Steel(ByVal MyN As Integer, ByVal Fy As Double) As Double
        'MyN = steel type
        'Fy = yield stress of steel section
        Dim Rv_cap As Double
        Dim PhiF As Double = 1.0
        Rv_cap = SteelCodes(MyN).Rv
        Select Case MyN
            Case 0
                PhiF = 1.0
            Case 1
                PhiF = 0.9
            Case 2
                PhiF = 0.9
            Case 3
                PhiF = 1.0
            Case 4
                PhiF = 0.85
        End Select
        Return Fy * PhiF * Rv_cap
    End Function
    Public Function Vcap_SoldierPile(ByRef MyST As MOD_SteelBeams.SteelBeam, ByVal MyN As Integer, ByRef MyU As Integer) As Double
        'CONVERSIONS
        ' 1 = cm,t/cm2,cm3,cm4,m,kN,kN-m
        ' 2 = in,Ksi,in3,in4,ft,kip.kip-ft
        ' 3 = ft,ksf.ft3,ft4,m,t,t-m
        'MyST = MyW.Beam
        'MyN = MyDS.MySteelCode
        '
        'strength reduction factor * empirical factors
        Dim Vcap As Double = Tall_Steel(MyN, MyST.Fy) * MODprojectInfo.GeneralInfo.ConvAE * MODprojectInfo.GeneralInfo.ConvE
        ' Multiplies the stress by the web area clear of both flanges. For example, D 12, tf 0.5
        ' and tw 0.4 give (12 - 1) × 0.4 = 4.4.
        Return Vcap * (MyST.D - 2 * MyST.tf) * MyST.tw
    End Function
    Public Function Vcap_SheetPile(ByRef SH As MOD_SheetPiles.SheetPile, ByVal MyN As Integer, ByRef MyW As Wall, ByRef MyU As Integer) As Double 'returns Vp
        'SHEET PILE
        'IF U = 1 Then RETURN Vp=Fy*t*hp*L kg,cm
        'ELSE RETURN Vp=Fy*t*hp*L t,m (sorry, but not updated to in,feet)
        Dim Fy As Double = Tall_Steel(MyN, MyW.FySteel)
        Dim tc As Double
        ' The flange thickness is used when the web thickness is zero.
        If SH.Tw = 0 Then tc = SH.Tf Else tc = SH.Tw
        ' Takes the capacity of one section, scales it by the converted spacing S over the section
        ' width b, and applies ConvAE and ConvE. A b of zero yields infinity.
        Dim Vp As Double = Fy * SH.h * tc *
                            (MyW.S * MODprojectInfo.GeneralInfo.ConvLD) * 'row spacing (ft) to appropriate units
                            MODprojectInfo.GeneralInfo.ConvAE *  'Empiracle factor to adjust for width of sheetpile gap
                            MODprojectInfo.GeneralInfo.ConvE / SH.b  'Empiracle factor to adjust for pile w/e
        Return Vp

    End Function
    Public Function VSheetPile_Wall(ByRef MyW As Wall, ByVal MyN As Integer, ByVal MyU As Integer, ByRef DS As MOD_DesignSections.DesignSection)
        'CONVERSIONS
        'FIRST LET CM=L2
        '1 = L2,m,t,t/m2,L2^2,m4,t/m3                      CONVERTED (kg)=(kg/cm2 * cm^2)=kg
        '2 = in,ft,kip, ksf,in^2,ft^2,ft4,kip/ft^3         (kip)=(ksf=k/ft*in/ft)*ft^2)
        Dim j As Integer
        ' Every used node gets the same capacity on both sides, since the sheet section and steel
        ' code do not vary along the wall.
        For j = 0 To MyW.Nd
            If MyW.DoNotUseBaseWall(j, MyN) Then Continue For
            MyW.VultL(j, MyN) = Vcap_SheetPile(MyW.Sheet, DS.MySteelCode, MyW, MyU)
            MyW.VultR(j, MyN) = MyW.VultL(j, MyN)
        Next
    End Function
    ''' <summary>
    ''' Sets plain concrete pile shear capacity for stage MyN, writing the same value on both sides
    ''' of every used node and overwriting what was there.
    ''' </summary>
    Public Sub Vcapacity_PlainPileWall(ByRef MyN As Integer, ByRef MyW As Wall, ByRef MyU As Integer, ByRef MyI As MODprojectInfo.ProjectInformation)
        Dim j As Integer
        ' The length factor defaults to 12 for unit systems below 2; otherwise the project's
        ' ConvLD is used.
        Dim ConvLD As Double = 12 : If MyU >= 2 Then ConvLD = MyI.ConvLD
        Dim Sx As Double = MyW.S * ConvLD
        ' Pile size comes from the first diaphragm section, replaced by the converted width W when
        ' the wall is unreinforced.
        Dim AstPer As Double = MyW.Diaphragm(0).D
        If MyW.UseReinforcement = False Then AstPer = MyW.W * ConvLD
        Dim Ro As Double = AstPer / 2

        Dim Fvc, VcR, phi, A, L As Double
        '0.85*fvc----ksf
        Fvc = VFrFvc_ACI318(0, MyW.Fc, 0.85, MyU, MyI)
        A = MyW.Diaphragm(0).A
        ' When the size is at most half the spacing, or the wall type is 0, half the area times
        ' Fvc is used. Otherwise the chord where neighbouring circles cut each other sets the
        ' shear length. This condition also keeps the Acos argument below 1.
        If AstPer <= 0.5 * Sx Or MyW.WallType = 0 Then
            VcR = (A * Fvc) / 2
        Else
            ' Example: size 36 and Sx 30 give Acos(15/36) ≈ 1.141 rad and sin ≈ 0.909, so L ≈
            ' 32.7. With ConvLD 12 that gives VcR ≈ 32.7 × 12 × 8 × Fvc ≈ 3142 Fvc.
            phi = Math.Acos(0.5 * Sx / AstPer)
            L = Ro * Math.Sin(phi) * 2    '= AstPer * Math.Sin(phi)
            VcR = L * ConvLD * Fvc * 4 * 2
        End If
        ' The loop bound is VultL's first upper bound rather than Nd.
        For j = 0 To MyW.VultL.GetUpperBound(0)
            If MyW.DoNotUseBaseWall(j, MyN) Then Continue For
            MyW.VultL(j, MyN) = VcR : MyW.VultR(j, MyN) = VcR
        Next
    End Sub
    ''' <summary>
    ''' Computes the same capacity as the overload above, divides it by FS_DIV, and only lowers
    ''' existing values, so it combines with a steel capacity already stored. An FS_DIV of zero
    ''' gives infinity and leaves the existing values.
    ''' </summary>
    Public Sub Vcapacity_PlainPileWall(ByRef MyN As Integer, ByRef MyW As Wall, ByRef MyU As Integer, ByRef MyI As MODprojectInfo.ProjectInformation, ByVal OptionReplaceVcap As Boolean, ByVal FS_DIV As Double)
        Dim j As Integer
        Dim ConvLD As Double = 12 : If MyU >= 2 Then ConvLD = MyI.ConvLD
        Dim Sx As Double = MyW.S * ConvLD
        Dim AstPer As Double = MyW.Diaphragm(0).D
        If MyW.UseReinforcement = False Then AstPer = MyW.W * ConvLD
        Dim Ro As Double = AstPer / 2

        Dim Fvc, VcR, phi, A, L As Double
        '0.85*fvc----ksf
        Fvc = VFrFvc_ACI318(0, MyW.Fc, 0.85, MyU, MyI)
        A = MyW.Diaphragm(0).A
        If AstPer <= 0.5 * Sx Or MyW.WallType = 0 Then
            VcR = (A * Fvc) / 2
        Else
            phi = Math.Acos(0.5 * Sx / AstPer)
            L = Ro * Math.Sin(phi) * 2    '= AstPer * Math.Sin(phi)
            VcR = L * ConvLD * Fvc * 4 * 2
        End If
        VcR = VcR / FS_DIV
        For j = 0 To MyW.VultL.GetUpperBound(0)
            If MyW.DoNotUseBaseWall(j, MyN) Then Continue For
            MyW.VultL(j, MyN) = Math.Min(VcR, MyW.VultL(j, MyN))
            MyW.VultR(j, MyN) = Math.Min(VcR, MyW.VultR(j, MyN))
        Next
    End Sub

#End Region

#Region "RE-DESIGN DIMENSIONS ENCASING STEELWORK (BP = Beam and Plate section)"

    ''' <summary>
    ''' Redesigns a wall without supports: it finds the critical stages and nodes, recomputes the
    ''' unbraced lengths, and calls the section redesign routine for the wall type. It then
    ''' refreshes moment capacity at every stage, whether or not a change was made, and returns
    ''' whether the section was redesigned.
    ''' </summary>
    Public Function Redesign_Wall_NoSupports(ByRef MyW As Wall, ByRef ST() As Stage, ByRef MyR As DEEP_Redesign, ByVal MyI As MODprojectInfo.ProjectInformation, ByVal Windex As Integer, ByRef DS As MOD_DesignSections.DesignSection, ByRef UserSoilCodeIndex1 As Integer) As Boolean
        Dim i, sn As Integer
        Dim SSn, SMx As Double
        Dim SSni, SMxi As Integer, SSnj, SMxj As Integer
        Dim DSPj1, DSPj, DELi, DELj, Lt As Double
        Dim Redesigned As Boolean = False

        'DETERMINE CRITICAL SHEAR AND MOMENT
        Call Redesign_Wall_DetCritical(MyW, ST, SSn, SMx, DSPj1, DSPj, DELi, DELj, SMxj, SMxi, SSnj, SSni)
        '
        DELi = Lu_Wall_At_I_noSupports(SSnj, MyW, ST, MyW.EL(SMxj), Lt, True) 'maximum length (top of wall to exc)
        ' The DELi and DELj values from Redesign_Wall_DetCritical are replaced here. DELi uses
        ' stage SSnj at elevation EL(SMxj), and DELj uses stage SSni at EL(SMxi).
        DELj = Lu_Wall_At_I_noSupports(SSni, MyW, ST, MyW.EL(SMxi), Lt, True) 'maximum length (top of wall to exc)

        'REDESIGN DIMENSIONS
        Select Case MyW.WallType
            Case 0      'SOLDIER PILE WALLS
                If MyW.UseReinforcement = False Then
                    Redesigned = Redesign_SoldierPileWall(MyW, SSnj, SMxj, SSni, SMxi, DELi, DELj, DS.MySteelCode, MyR, MyI.UnitSystem, MyI, DS.SizeStandard)
                Else
                    If MyW.UsePlainConcrete = False Then
                        'reinforced piles
                        Redesigned = Redesign_ReinforcedPileWall(MyW, ST, SSnj, SMxj, SSni, SMxi, DELi, DELj, DS.MySteelCode, MyR, MyI)
                    Else
                        'plain piles
                        Redesigned = Redesign_PlainConcreteWall(MyW, SSnj, SMxj, SSni, SMxi, ST, MyI.UnitSystem, MyI)
                    End If
                End If
            Case 1      'SHEET PILE (ALWAYS NO SUPPORT)
                Redesigned = Redesign_Wall_SheetPile(MyW, SSnj, SMxj, SSni, SMxi, DELi, DELj, DS.MySteelCode, MyR, MyI.UnitSystem)
            Case 2      'SECANT PILE (NO SUPPORT)
                If MyW.UseReinforcement = False Then
                    Redesigned = Redesign_SecantPileWall(MyW, SSnj, SMxj, SSni, SMxi, DELi, DELj, DS.MySteelCode, MyR, MyI.UnitSystem, MyI, DS.SizeStandard)
                Else
                    If MyW.UsePlainConcrete = False Then
                        'reinforced piles
                        Redesigned = Redesign_ReinforcedPileWall(MyW, ST, SSnj, SMxj, SSni, SMxi, DELi, DELj, DS.MySteelCode, MyR, MyI)
                    Else
                        'plain piles
                        Redesigned = Redesign_PlainConcreteWall(MyW, SSnj, SMxj, SSni, SMxi, ST, MyI.UnitSystem, MyI)
                    End If
                End If

            Case 3    'SECANT PILE (Not adding steel but resizing solider piles
                If MyW.UseReinforcement = False Then
                    Redesigned = Redesign_SecantPileWall(MyW, SSnj, SMxj, SSni, SMxi, DELi, DELj, DS.MySteelCode, MyR, MyI.UnitSystem, MyI, DS.SizeStandard)
                Else
                    If MyW.UsePlainConcrete = False Then
                        'reinforced piles
                        Redesigned = Redesign_ReinforcedPileWall(MyW, ST, SSnj, SMxj, SSni, SMxi, DELi, DELj, DS.MySteelCode, MyR, MyI)
                    Else
                        'plain piles
                        Redesigned = Redesign_PlainConcreteWall(MyW, SSnj, SMxj, SSni, SMxi, ST, MyI.UnitSystem, MyI)
                    End If
                End If
            Case 4      'DIAPHRAGM WALLS
                Redesigned = Redesign_DiaphragmWall(MyW, ST, SSnj, SMxj, SSni, SMxi, DELi, DELj, DS.MySteelCode, MyR, MyI)
            Case 5      'SECANT PILE
                Redesigned = Redesign_SecantPileWall(MyW, SSnj, SMxj, SSni, SMxi, DELi, DELj, DS.MySteelCode, MyR, MyI.UnitSystem, MyI, DS.SizeStandard)
            ' Other wall types, including 7, keep their section, and Redesigned stays False.
            Case Else   'NO REDESIGN
        End Select

        'UPDATE CAPACITY
        Dim P() As Double
        Dim UserSoilCode1 As General_SoilCode
        ReDim P(MyW.Nd)
        Dim ValidFS As Boolean
        Dim FSValue As Double = 1
        ' For each stage the factor starts at 1. The stage's wall FS applies when that stage flag
        ' is set, and the user soil code's F_Wall overrides it when its own flag is set.
        For sn = 0 To ST.GetUpperBound(0)
            ValidFS = False : FSValue = 1
            If ST(sn).UseWallFS Then
                ValidFS = True : FSValue = ST(sn).FS_STR_Wall
            End If
            Call Return_TempUserCode(sn, DS, UserSoilCodeIndex1, UserSoilCode1)

            If UserSoilCode1.S(0).UseWallFS Then
                ValidFS = True : FSValue = UserSoilCode1.S(0).F_Wall
            End If

            ' P receives stage sn's column of MyW.P as a one-dimensional array.
            For i = 0 To MyW.Nd : P(i) = MyW.P(i, sn) : Next
            Call Update_WallCapacity_M(MyW, P, sn, MyI, Windex, ST(sn), DS, Concrete, RebarSteel, ValidFS, FSValue)
        Next
        Return Redesigned
    End Function
    ''' <summary>
    ''' Follows the same steps as Redesign_Wall_NoSupports, except that unbraced lengths are
    ''' measured between the supports SP for wall Windex.
    ''' </summary>
    Public Function Redesign_Wall_WithSupports(ByRef MyW As Wall, ByRef ST() As Stage, ByRef SP() As Support, ByRef MyR As DEEP_Redesign, ByVal MyI As MODprojectInfo.ProjectInformation, ByVal Windex As Integer, ByRef DS As MOD_DesignSections.DesignSection, ByRef UserSoilCodeIndex1 As Integer) As Boolean
        Dim i, sn As Integer
        Dim SSn, SMx As Double, DSPj1, DSPj As Double
        Dim SSni, SMxi As Integer, SSnj, SMxj As Integer
        Dim DELi, DELj, Lt As Double
        Dim Redesigned As Boolean = False

        'DETERMINE CRITICAL SHEAR AND MOMENT
        Call Redesign_Wall_DetCritical(MyW, ST, SSn, SMx, DSPj1, DSPj, DELi, DELj, SMxj, SMxi, SSnj, SSni)

        'FIND LT:   LT IS THE MIN Lu BASED ON TRIBUTARY LENGTH TO EACH SUPPORT FROM SMxj
        DELi = Lu_Wall_At_I_wSupports(SSnj, MyW, SP, ST, MyW.EL(SMxj), Lt, Windex, True)
        ' As in the no-support case, DELi pairs SSnj with EL(SMxj) and DELj pairs SSni with
        ' EL(SMxi).
        DELj = Lu_Wall_At_I_wSupports(SSni, MyW, SP, ST, MyW.EL(SMxi), Lt, Windex, True)

        Select Case MyW.WallType
            Case 0  'SOLDIER PILES
                If MyW.UseReinforcement = False Then
                    Redesigned = Redesign_SoldierPileWall(MyW, SSnj, SMxj, SSni, SMxi, DELi, DELj, DS.MySteelCode, MyR, MyI.UnitSystem, MyI, DS.SizeStandard)
                Else
                    If MyW.UsePlainConcrete = False Then
                        'reinforced piles
                        Redesigned = Redesign_ReinforcedPileWall(MyW, ST, SSnj, SMxj, SSni, SMxi, DELi, DELj, DS.MySteelCode, MyR, MyI)
                    Else
                        'plain piles
                        Redesigned = Redesign_PlainConcreteWall(MyW, SSnj, SMxj, SSni, SMxi, ST, MyI.UnitSystem, MyI)
                    End If
                End If

            Case 1  'SHEET PILES
                Redesigned = Redesign_Wall_SheetPile(MyW, SSnj, SMxj, SSni, SMxi, DELi, DELj, DS.MySteelCode, MyR, MyI.UnitSystem)

            Case 2  'SECANT PILES
                If MyW.UseReinforcement = False Then
                    Redesigned = Redesign_SecantPileWall(MyW, SSnj, SMxj, SSni, SMxi, DELi, DELj, DS.MySteelCode, MyR, MyI.UnitSystem, MyI, DS.SizeStandard)
                Else
                    If MyW.UsePlainConcrete = False Then
                        'reinforced piles
                        Redesigned = Redesign_ReinforcedPileWall(MyW, ST, SSnj, SMxj, SSni, SMxi, DELi, DELj, DS.MySteelCode, MyR, MyI)
                    Else
                        'plain piles
                        Redesigned = Redesign_PlainConcreteWall(MyW, SSnj, SMxj, SSni, SMxi, ST, MyI.UnitSystem, MyI)
                    End If
                End If
            Case 3  'REDESIGN SOLDIER PILES WHEN ADDITIONAL PLATES/BEAMS BECOME UNDESIRABLE
                If MyW.UseReinforcement = False Then
                    Redesigned = Redesign_SecantPileWall(MyW, SSnj, SMxj, SSni, SMxi, DELi, DELj, DS.MySteelCode, MyR, MyI.UnitSystem, MyI, DS.SizeStandard)
                Else
                    If MyW.UsePlainConcrete = False Then
                        'reinforced piles
                        Redesigned = Redesign_ReinforcedPileWall(MyW, ST, SSnj, SMxj, SSni, SMxi, DELi, DELj, DS.MySteelCode, MyR, MyI)
                    Else
                        'plain piles
                        Redesigned = Redesign_PlainConcreteWall(MyW, SSnj, SMxj, SSni, SMxi, ST, MyI.UnitSystem, MyI)
                    End If
                End If
            Case 4  'DIAPHRAGM WALLS
                Redesigned = Redesign_DiaphragmWall(MyW, ST, SSnj, SMxj, SSni, SMxi, DELi, DELj, DS.MySteelCode, MyR, MyI)
            Case 5  'SECANT PILE
                Redesigned = Redesign_SecantPileWall(MyW, SSnj, SMxj, SSni, SMxi, DELi, DELj, DS.MySteelCode, MyR, MyI.UnitSystem, MyI, DS.SizeStandard)
            ' Unlisted wall types are not redesigned, but their capacities are still refreshed
            ' below.
            Case Else
        End Select
        'Update capacity
        Dim P() As Double
        Dim UserSoilCode1 As General_SoilCode
        ReDim P(MyW.Nd)
        Dim ValidFS As Boolean
        Dim FSValue As Double = 1
        ' The factor precedence matches the no-support case: the soil code's F_Wall wins over the
        ' stage's FS_STR_Wall when both flags are set.
        For sn = 0 To ST.GetUpperBound(0)
            ValidFS = False : FSValue = 1
            If ST(sn).UseWallFS Then
                ValidFS = True : FSValue = ST(sn).FS_STR_Wall
            End If

            Call Return_TempUserCode(sn, DS, UserSoilCodeIndex1, UserSoilCode1)

            If UserSoilCode1.S(0).UseWallFS Then
                ValidFS = True : FSValue = UserSoilCode1.S(0).F_Wall
            End If

            For i = 0 To MyW.Nd : P(i) = MyW.P(i, sn) : Next
            Call Update_WallCapacity_M(MyW, P, sn, MyI, Windex, ST(sn), DS, Concrete, RebarSteel, ValidFS, FSValue) 'Concrete and RebarSteel
        Next
        Return Redesigned
    End Function


#End Region
End Module
