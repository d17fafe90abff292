' Computes the ultimate bond capacity of a tieback's fixed length, the per-node axial load a wall
' carries from its supports and loads, and the per-node left and right moment capacities of a wall
' for one stage. Tieback_CAPG walks nodes along the bond zone, looks up water, effective stress
' and soil at each node, and integrates skin resistance with the trapezoid rule, with TB_Adhesion
' supplying the clay adhesion factor. Calc_AxialWallLoad resets the axial array, fills it through
' Calc_AxialWallLoadSupports and stores it in the wall's P for the stage. Update_WallCapacity_M
' then picks a capacity routine by wall type and may pass the results through Mcap_DIVIDE.
' Mcapacity_PlainWall reads those P values, so the stage's axial load should be set first.
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Math
Imports ZedGraph

Partial Module ModMain
    ''' <summary>
    ''' Returns the bond capacity in one of three ways: a uniform user pressure over the bond
    ''' perimeter, an integration of friction and cohesion along the fixed length, or an integration
    ''' of each soil's Bond value when UseSoilBonds is True. When UseSoilBonds is False and
    ''' MyTB.Type is not 0, no branch assigns Cap, so zero is returned. Progress text is appended to
    ''' tempECHO.
    ''' </summary>
    Public Function Tieback_CAPG(ByVal MyN As Integer, ByRef MyTB As Support, ByRef MyST As Stage, ByRef GWT As MODwater.GroundWater, ByRef myW As ModMain.Wall, ByVal MyB As ModBorings.Boring, ByVal nF As Integer, ByRef MyU As Integer, ByRef MySoils As MODsoils.Soil(), ByRef tempUserCode As MOD_SoilCodes.General_SoilCode, ByRef DS As  MOD_DesignSections.DesignSection, ByRef UseSoilBonds As Boolean, ByRef TBsection As MOD_Tiebacks.Tieback, ByRef UseCustomLineMode As Boolean, ByRef UseSlopeCodeB As Boolean, ByRef tempECHO As String) As Double
        'the tieback capacity from the tieback integrated SVeffective is computed
        'This (capacity) is the part of the prestress that is not gone untill failure of the tieback is enforced
        'and it is to be used to compute the point where the active failure curve intersects the force at the soil nailing face    
        Dim i As Integer, zi As Integer
        ' Arrays are sized 0..nF, giving nF+1 nodes and nF segments along the fixed length.
        Dim MyX(nF) As Double, MyZ(nF) As Double, MyDX(nF) As Double, SV(nF) As Double, T(nF) As Double, Ko(nF) As Double, H(nF) As Double, F_Sneg(nF) As Double, Bonds(nF) As Double
        Dim WEL As Double, Wu As Double, Cap As Double, Dl As Double, MyS As MODsoils.Soil, BS As MODsoils.Soil, MYk As Integer
        ' Both unit branches below overwrite this default with 1/ConvC, so c / DIFk always equals
        ' c times ConvC in this function.
        Dim DIFk As Double = 1000
        Dim WRK As Double
        Dim Lstep As Double
        ' MyU = 1 uses the fixed factor 0.144 for WRK; every other unit system takes WRK from
        ' ConvC, scaled by 10000 when MyU is 5. WRK multiplies the user-pressure result and the
        ' soil-bond result, but not the friction-cohesion integral.
        If MyU = 1 Then
            DIFk = 1 / DS.ProjectInfo.ConvC 'converts to FEET  USES FEET t/sq feet for CLAY
            WRK = 0.144 'load required to displace soil  1FT^3*1 t/cu.ft=1 ton=1000 kg
        Else
            DIFk = 1 / DS.ProjectInfo.ConvC
            WRK = DS.ProjectInfo.ConvC 'this will convert to m or cm the dl distance between nodes
            If MyU = 5 Then
                WRK = WRK * 10000
            End If
        End If
        ' Angle in radians; nodes step along the anchor by -cos(b) in X and -sin(b) in Z, so for b
        ' = 15 degrees and Lfree = 10 the first node's X is 9.66 less and its Z 2.59 less than the
        ' head's.
        Dim b As Double = MyTB.Angle * PI / 180
        If UseSoilBonds = False Then
            If MyTB.Type = 0 And TBsection.IsPressured = True Then
                ' Perimeter times bond pressure times fixed length: with a diameter of 0.5 after
                ' dividing by ConvLD, Pressure 2 and Lfix 10, Cap = PI*0.5*2*10 = 31.4 before WRK.
                Cap = PI * (TBsection.Dfix / DS.ProjectInfo.ConvLD) * TBsection.Pressure * MyTB.Lfix * WRK
                tempECHO += "User pressure bond (tieback section): qU= " & TBsection.Pressure
            Else
                If MyTB.Type = 0 Then 'Ground Anchor is a Tieback
                    ' Node 0 starts the fixed length, Lfree back along the anchor from the head at
                    ' (X, Z).
                    MyX(0) = MyTB.X - MyTB.Lfree * Cos(b)  'first node at end of free length
                    MyZ(0) = MyTB.Z - MyTB.Lfree * Sin(b)
                    ' Water elevation and pore pressure at the node feed SVE, which returns the
                    ' effective vertical stress there.
                    WEL = Water_EL(MyN, GWT, MyX(0), myW.X)
                    Wu = Water_UatXYZ(MyN, GWT, myW, MyST, MyST, MyX(0), MyZ(0), 0, MyU, DS.ProjectInfo, DS)

                    ' In custom line mode the equivalent boring is regenerated at this X before
                    ' SVE and the soil and layer lookups receive MyB, so this call has to come
                    ' first at every node.
                    If UseCustomLineMode = True Then
                        DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, MyX(0), DS, MyB, MySoils)
                    End If
                    F_Sneg(0) = SVE(MyN, MyX(0), MyZ(0), WEL, Wu, MyST, MyB, myW, True, MyU, MySoils, DS, True, False, MOD_SoilCodes.SoilCodes(0), False)
                    H(0) = TBsection.Dfix / DS.ProjectInfo.ConvLD 'in feet dia
                    Lstep = MyTB.Lfix / nF 'step //
                    ' BS is the soil at node 0 from this first pass; only SV(0) uses it.
                    BS = SoilAt_XYZ(MyN, MyX(0), MyZ(0), MyST, MyB, myW, MySoils, tempUserCode, False, DS, False, UseSlopeCodeB, False)
                    zi = LayerAt_XYZ(MyN, MyX(0), MyZ(0), MyST, MyB, myW, DS, False)
                    ' A negative layer index means the point lies in no boring layer; Ko is then
                    ' zero and only the vertical term remains in Dl.
                    If zi >= 0 Then
                        Ko(0) = F_Sneg(0) * MyB.Ko(zi)
                    Else
                        Ko(0) = 0
                    End If
                    ' Normal stress on the bond surface averages the vertical stress projected by
                    ' cos(b) and the lateral stress Ko projected by sin(b), the lateral term
                    ' counted twice: with F_Sneg 2, Ko 1 and b 30 degrees, Dl = (1.732 + 0.5 +
                    ' 0.5) / 2 = 1.366.
                    Dl = (Abs(F_Sneg(0) * Cos(b)) + Abs(Ko(0) * Sin(b)) + Abs(Ko(0) * Sin(b))) / 2
                    SV(0) = Dl * Tan(BS.FR * PI / 180) + BS.c / DIFk
                    tempECHO += " Integral sv.eff at each node" & TBsection.Pressure
                    Dim mkval As Double 'here multiply any adhesion factors by mC and mFR
                    ' Cmult scales the cohesion term and DFRmult the friction term at every node;
                    ' each defaults to 1 when its flag is off, and only factors other than 1 are
                    ' echoed.
                    If TBsection.UseC_mult = True Then
                        mkval = TBsection.Cmult
                    Else
                        mkval = 1
                    End If
                    Dim mkvalT As Double
                    If TBsection.UseDFR_mult = True Then
                        mkvalT = TBsection.DFRmult
                    Else
                        mkvalT = 1
                    End If
                    If Not mkval = 1 Then
                        tempECHO += " x Cmult(" & Round(mkval, 3) & ")"
                    End If
                    If Not mkvalT = 1 Then
                        tempECHO += " x FRmult(" & Round(mkvalT, 3) & ")"
                    End If
                    If TBsection.UseAdhesionFactors = True Then
                        tempECHO += " x adhesion factors"
                    End If
                    ' Node 0 is evaluated again with tempUserCode and a True final SVE argument;
                    ' these values, not the first pass, start the trapezoid sum, and Ko(0) is
                    ' rebuilt from the new F_Sneg(0).
                    i = 0
                    WEL = Water_EL(MyN, GWT, MyX(i), myW.X)
                    Wu = Water_UatXYZ(MyN, GWT, myW, MyST, MyST, MyX(i), MyZ(i), 0, MyU, DS.ProjectInfo, DS)

                    If UseCustomLineMode = True Then
                        DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, MyX(i), DS, MyB, MySoils)
                    End If
                    F_Sneg(i) = SVE(MyN, MyX(i), MyZ(i), WEL, Wu, MyST, MyB, myW, True, MyU, MySoils, DS, True, False, tempUserCode, True)
                    H(i) = H(0)
                    MyS = SoilAt_XYZ(MyN, MyX(i), MyZ(i), MyST, MyB, myW, MySoils, tempUserCode, False, DS, False, UseSlopeCodeB, False)
                    zi = LayerAt_XYZ(MyN, MyX(i), MyZ(i), MyST, MyB, myW, DS, False)
                    If zi >= 0 Then
                        Ko(0) = F_Sneg(0) * MyB.Ko(zi)
                    Else
                        Ko(0) = 0
                    End If
                    ' The adhesion factor stays 1 for cohesionless soil or when adhesion factors
                    ' are off; otherwise it comes from TB_Adhesion using c in converted units.
                    Dim AFk As Double = 1 'adhesion factor
                    If MyS.c > 0 Then
                        If TBsection.UseAdhesionFactors = True Then
                            AFk = TB_Adhesion(TBsection, MyS.c / DIFk)
                        End If
                    End If
                    Dl = (Abs(F_Sneg(i) * Cos(b)) + Abs(Ko(0) * Sin(b)) + Abs(Ko(0) * Sin(b))) / 2
                    ' Friction resistance T and cohesion resistance Bonds are kept separately per
                    ' node and added together only in the integration step.
                    T(i) = mkvalT * Dl * Tan(MyS.FR * PI / 180)
                    Bonds(i) = AFk * mkval * MyS.c / DIFk
                    ' Each pass moves one Lstep further along the anchor, repeats the water,
                    ' stress, soil and layer lookups, and adds the segment from node i-1 to node
                    ' i.
                    For i = 1 To nF
                        ' Positions are computed from node 0 rather than accumulated, so node i is
                        ' exactly i*Lstep from the start and rounding does not build up.
                        MyX(i) = MyX(0) - Lstep * Cos(b) * i
                        MyZ(i) = MyZ(0) - Lstep * Sin(b) * i
                        WEL = Water_EL(MyN, GWT, MyX(i), myW.X)
                        Wu = Water_UatXYZ(MyN, GWT, myW, MyST, MyST, MyX(i), MyZ(i), 0, MyU, DS.ProjectInfo, DS)

                        If UseCustomLineMode = True Then
                            DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, MyX(i), DS, MyB, MySoils)
                        End If
                        F_Sneg(i) = SVE(MyN, MyX(i), MyZ(i), WEL, Wu, MyST, MyB, myW, True, MyU, MySoils, DS, True, False, MOD_SoilCodes.SoilCodes(0), False)
                        H(i) = H(0)
                        MyS = SoilAt_XYZ(MyN, MyX(i), MyZ(i), MyST, MyB, myW, MySoils, tempUserCode, False, DS, False, UseSlopeCodeB, False)
                        zi = LayerAt_XYZ(MyN, MyX(i), MyZ(i), MyST, MyB, myW, DS, False)
                        If zi >= 0 Then
                            Ko(i) = F_Sneg(i) * MyB.Ko(zi)
                        Else
                            Ko(i) = 0
                        End If
                        AFk = 1 'adhesion factor
                        If MyS.c > 0 Then
                            If TBsection.UseAdhesionFactors = True Then
                                AFk = TB_Adhesion(TBsection, MyS.c / DIFk)
                            End If
                        End If
                        Dl = (Abs(F_Sneg(i) * Cos(b)) + Abs(Ko(i) * Sin(b)) + Abs(Ko(i) * Sin(b))) / 2
                        T(i) = mkvalT * Dl * Tan(MyS.FR * PI / 180) 'dl is what is available from last node to this one
                        Bonds(i) = AFk * mkval * MyS.c / DIFk
                        ' Trapezoid rule over the segment with perimeter PI*H: with Lstep 5, H
                        ' 0.5, and T+Bonds of 1.0 then 1.4, the increment is PI*5*(0.5 + 0.7)/2 =
                        ' 9.42. With nF = 0 the loop never runs and Cap stays zero.
                        Cap += PI * Lstep * ((T(i - 1) + Bonds(i - 1)) * H(i - 1) + (T(i) + Bonds(i)) * H(i)) / 2
                    Next i
                End If
            End If
        Else
            ' Soil-bond mode uses only each soil's Bond value as the skin resistance; no stress,
            ' water or adhesion terms enter.
            If UseSoilBonds = True Then
                tempECHO += " From qSkin.ultimate each soil type"
                MyX(0) = MyTB.X - MyTB.Lfree * Cos(b)  'first node at end of free length
                MyZ(0) = MyTB.Z - MyTB.Lfree * Sin(b)
                H(0) = TBsection.Dfix / DS.ProjectInfo.ConvLD 'in feet dia
                Lstep = MyTB.Lfix / nF 'step //
                If UseCustomLineMode = True Then
                    DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, MyX(0), DS, MyB, MySoils)
                End If
                BS = SoilAt_XYZ(MyN, MyX(0), MyZ(0), MyST, MyB, myW, MySoils, tempUserCode, False, DS, False, UseSlopeCodeB, False)
                zi = LayerAt_XYZ(MyN, MyX(0), MyZ(0), MyST, MyB, myW, DS, False)
                ' Nodes outside any layer get zero Bond, so a segment ending at such a node
                ' carries half the resistance of its other end.
                If zi >= 0 Then
                    T(0) = BS.Bond
                Else
                    T(0) = 0
                End If
                ' Node 0 is looked up again, and this second lookup overwrites T(0) before the
                ' loop reads it.
                i = 0
                H(i) = H(0)

                If UseCustomLineMode = True Then
                    DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, MyX(i), DS, MyB, MySoils)
                End If
                MyS = SoilAt_XYZ(MyN, MyX(i), MyZ(i), MyST, MyB, myW, MySoils, tempUserCode, False, DS, False, UseSlopeCodeB, False)
                zi = LayerAt_XYZ(MyN, MyX(i), MyZ(i), MyST, MyB, myW, DS, False)
                If zi >= 0 Then
                    T(i) = MyS.Bond
                Else
                    T(i) = 0
                End If
                For i = 1 To nF
                    MyX(i) = MyX(0) - Lstep * Cos(b) * i
                    MyZ(i) = MyZ(0) - Lstep * Sin(b) * i
                    H(i) = H(0)

                    If UseCustomLineMode = True Then
                        DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, MyX(i), DS, MyB, MySoils)
                    End If
                    MyS = SoilAt_XYZ(MyN, MyX(i), MyZ(i), MyST, MyB, myW, MySoils, tempUserCode, False, DS, False, UseSlopeCodeB, False)
                    zi = LayerAt_XYZ(MyN, MyX(i), MyZ(i), MyST, MyB, myW, DS, False)
                    If zi >= 0 Then
                        T(i) = MyS.Bond
                    Else
                        T(i) = 0
                    End If
                    Cap += PI * Lstep * (T(i - 1) * H(i - 1) + T(i) * H(i)) / 2 'incremental capacity of nodes((avg t of i-1 and i)*avg H
                Next i
                ' WRK is applied once to the summed result, which scales every segment equally.
                Cap *= WRK
            End If
        End If
        Return Cap
    End Function
    ''' <summary>
    ''' Piecewise-linear adhesion factor over cohesion c: aC1 up to Clim1, aC2 above Clim2, and a
    ''' straight line between. With Clim1 1, Clim2 3, aC1 1.0, aC2 0.5 and c 2, the factor is 1.0 +
    ''' 1*(0.5 - 1.0)/2 = 0.75. If Clim2 equals Clim1 the middle range is empty, so that division is
    ''' never reached. The factor is 1 when adhesion factors are off.
    ''' </summary>
    Function TB_Adhesion(ByRef TB As MOD_Tiebacks.Tieback, ByVal c As Double) As Double 'arbituary values
        'c here must be in t/ft^2
        If TB.UseAdhesionFactors = True Then
            If c <= TB.Clim1 Then
                TB_Adhesion = TB.aC1
            End If
            If c > TB.Clim1 And c <= TB.Clim2 Then
                TB_Adhesion = TB.aC1 + (c - TB.Clim1) * (TB.aC2 - TB.aC1) / (TB.Clim2 - TB.Clim1)
            End If
            If c > TB.Clim2 Then
                TB_Adhesion = TB.aC2
            End If
        Else
            TB_Adhesion = 1
        End If
    End Function
    ''' <summary>
    ''' Builds the per-node axial load for stage MyN into MyP and into the wall's P column; when the
    ''' stage ignores wall axial load, P for the stage is set to zero and MyP stays all zeros after
    ''' the ReDim.
    ''' </summary>
    Sub Calc_AxialWallLoad(ByVal MyN As Integer, ByRef DS As  MOD_DesignSections.DesignSection, ByRef Windex As Integer, ByRef MyP() As Double) 'not checked
        'Calculates the axial load on the wall at MyW for each element wall section
        'LL surcharge, water weight, etc,.
        'this is Force/length of wall
        'this is called by progto GET the total AXIAL load on this wall section in unitweight-ton/ft
        'global forces (all added
        ReDim MyP(DS.MyWall(Windex).Nd)
        Dim i As Integer
        ' The ReDim above leaves MyP with Nd+1 zeros, which Calc_AxialWallLoadSupports needs
        ' because it only adds to each entry.
        If DS.Stages(MyN).UseWallAxial = True Then
            ' Each load source is in its own Try with an empty Catch, so an exception in one step
            ' is dropped and the following steps still run.
            Try
                'checked setback offset from wall
                Calc_AxialWallLoadSupports(MyN, DS.MyWall(Windex), MyP, DS.Supports, Windex)
                'converts to element force and moment
                For i = 0 To DS.MyWall(Windex).Nd
                    ' Assignment replaces any P value held for this stage with the support sum
                    ' before the surcharge and line-load steps run.
                    DS.MyWall(Windex).P(i, MyN) = MyP(i)
                Next i
            Catch EX As Exception
            End Try
            Try
                'checked setback offset from wall entered from user to get adjusted y
                PAXIAL_VerticalSurcharge(DS.Surcharges, MyN, DS.MyWall(Windex), Windex)
            Catch EX As Exception
            End Try
            Try
                'checked setback offset from wall entered from user to get adjusted y
                PAXIAL_VerticalLineLoads(DS.LineLoads, DS.MyWall(Windex), Windex, MyN)
            Catch EX As Exception
            End Try
            'BEGIN moves each element moment to the base node of the element
            Try
                'not checked?
                DS.WallElements(0).DistributeBaseWallMomentsToElements(DS.MyWall(Windex), Windex, DS.WallElements, WallSections, MyN, DS.ProjectInfo, False, True)
            Catch EX As Exception
            End Try
            'END moves each element moment to the base node of the element
        Else
            For i = 0 To DS.MyWall(Windex).Nd
                DS.MyWall(Windex).P(i, MyN) = 0
            Next i
        End If
    End Sub
    ''' <summary>
    ''' Accumulates into P the vertical component of each active support attached to wall Windex at
    ''' either end index, onto every node at or below the support's Z. Inclined struts and tiebacks
    ''' add Fx times the sine of their inclination; concrete slabs add SlabSupportVerticalReaction
    ''' computed with DesignSections(0).ProjectInfo; the remaining types add nothing. Each
    ''' contribution is scaled by wall spacing over support spacing: Fx 50 at 30 degrees gives 25,
    ''' and with wall S 2 and support S 8 each qualifying node gains 6.25.
    ''' </summary>
    Sub Calc_AxialWallLoadSupports(ByVal MyN As Integer, ByRef MyW As ModMain.Wall, ByRef P() As Double,
                                   ByRef MySP() As Support, ByRef Windex As Integer)
        'All these factors are in TON/FT
        Dim i As Integer, k As Integer
        Dim ub As Integer = MySP.GetUpperBound(0)
        Dim Pr As Double, A As Double
        For i = 0 To MyW.Nd
            For k = 0 To ub
                If MySP(k).IsActive(MyN) Then
                    If Windex = MySP(k).WallIndex Or Windex = MySP(k).WallIndexEnd Then
                        ' Only nodes whose elevation is at or below the support receive its load;
                        ' nodes above it are unaffected.
                        If MyW.EL(i) <= MySP(k).Z Then
                            Select Case MySP(k).Type
                                Case MOD_SupportTypes.HorizontalStrut
                                Case MOD_SupportTypes.InclinedStrut
                                    A = MySP(k).Angle * PI / 180
                                    Pr = MySP(k).Fx(MyN) * Sin(A)
                                    P(i) += (Pr * MyW.S / MySP(k).S)
                                Case MOD_SupportTypes.TemporaryCable
                                Case MOD_SupportTypes.ConcreteSlab
                                    Pr = (SlabSupportVerticalReaction(MySP(k), MyN, 1, 1, DesignSections(0).ProjectInfo))
                                    P(i) += (Pr * MyW.S / MySP(k).S)
                                Case MOD_SupportTypes.Beam
                                Case MOD_SupportTypes.Tieback
                                    A = MySP(k).Angle * PI / 180
                                    Pr = MySP(k).Fx(MyN) * Sin(A)
                                    P(i) += (Pr * MyW.S / MySP(k).S)
                                Case MOD_SupportTypes.WaleAnchor
                            End Select
                        End If
                    End If
                End If
            Next k
        Next i
        'this is the (vertical) load from each support (end at this "HD2 @ depth element
    End Sub
    ''' <summary>
    ''' Fills MultL and MultR for stage MyN by wall type and, when UseWallFS is True, divides them
    ''' by FS_STR_Wall through Mcap_DIVIDE. For steel sections the division applies only under
    ''' AISC_LRFD99, AISC_LRFD2010 and MNL_27_WSD; the other steel codes leave the capacity
    ''' undivided. Reinforced or plain concrete, slurry and retaining walls are divided whenever
    ''' UseWallFS is True. Cellular cofferdam, treated wood and fiber reinforced concrete compute
    ''' nothing here.
    ''' </summary>
    Sub Update_WallCapacity_M(ByRef MyW As Wall, ByRef MyP() As Double, ByVal MyN As Integer, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef Windex As Integer, ByRef ST As Stage, ByRef DS As MOD_DesignSections.DesignSection, ByRef MCONC() As MOD_Materials.StructuralMaterial, ByRef MREB() As MOD_Materials.StructuralMaterial, ByRef UseWallFS As Boolean, ByRef FS_STR_Wall As Double)
        'Maybe this is path 2 APACIT
        'this sub caculates the wall capacity for fibers times Fy (that is where (t/in sect moduln) comes from
        Select Case MyW.WallType 'Note CHECKED.......this is for performing analysis not the pressures load for wall deisgn which just needs 1 input
            Case MOD_PileShapes.HSsingle
                ' Without reinforcement the steel section capacity is used; with it the wall is
                ' treated as a concrete column section, or as plain concrete when UsePlainConcrete
                ' is set.
                If MyW.UseReinforcement = False Then
                    SPWALL_Mcapacity(MyN, MyW, ST, DS.Supports, MyP, MyI.UnitSystem, Windex, DS)
                    If UseWallFS = True Then ' this moment is PRIOR to dividing by any FS
                        Select Case DS.MySteelCode
                            Case DesignCodesHS.AISC_WSD89
                            Case DesignCodesHS.AISC_LRFD99
                                Mcap_DIVIDE(MyN, MyW, FS_STR_Wall)
                            Case DesignCodesHS.AISC_LRFD2010
                                Mcap_DIVIDE(MyN, MyW, FS_STR_Wall)
                            Case DesignCodesHS.BSI_5950_98_2KCL
                            Case DesignCodesHS.MNL_27_WSD
                                Mcap_DIVIDE(MyN, MyW, FS_STR_Wall)
                            Case DesignCodesHS.AS4600
                        End Select
                    End If
                Else
                    If MyW.UsePlainConcrete = False Then
                        CONCCOLWALL_Mcapacity(MyN, MyW, ST, DS.Supports, MyP,
                       MyI.UnitSystem, Windex, MCONC, MREB, DS.ProjectInfo)
                    Else
                        ' The plain-wall routine reads the wall's own P values for this stage
                        ' rather than MyP.
                        Mcapacity_PlainWall(MyN, MyW, MyI.UnitSystem, MyI)
                    End If
                    If UseWallFS = True Then ' this moment is PRIOR to dividing by any FS
                        Mcap_DIVIDE(MyN, MyW, FS_STR_Wall)
                    End If
                End If
            Case MOD_PileShapes.HSsheet_pile
                SHEETWALL_Mcapacity(MyN, MyW, ST, DS.Supports, MyP, MyI.UnitSystem, Windex, DS)
                If UseWallFS = True Then ' this moment is PRIOR to dividing by any FS
                    Select Case DS.MySteelCode
                        Case DesignCodesHS.AISC_WSD89
                        Case DesignCodesHS.AISC_LRFD99
                            Mcap_DIVIDE(MyN, MyW, FS_STR_Wall)
                        Case DesignCodesHS.AISC_LRFD2010
                            Mcap_DIVIDE(MyN, MyW, FS_STR_Wall)
                        Case DesignCodesHS.BSI_5950_98_2KCL
                        Case DesignCodesHS.MNL_27_WSD
                            Mcap_DIVIDE(MyN, MyW, FS_STR_Wall)
                        Case DesignCodesHS.AS4600
                    End Select
                End If
            Case MOD_PileShapes.HSdbl_ibeam
                If MyW.UseReinforcement = False Then
                    SPTC_WALL_Mcapacity(MyN, MyW, ST, DS.Supports, MyP, MyI.UnitSystem, Windex, DS)
                    If UseWallFS = True Then ' this moment is PRIOR to dividing by any FS
                        Select Case DS.MySteelCode
                            Case DesignCodesHS.AISC_WSD89
                            Case DesignCodesHS.AISC_LRFD99
                                Mcap_DIVIDE(MyN, MyW, FS_STR_Wall)
                            Case DesignCodesHS.AISC_LRFD2010
                                Mcap_DIVIDE(MyN, MyW, FS_STR_Wall)
                            Case DesignCodesHS.BSI_5950_98_2KCL
                            Case DesignCodesHS.MNL_27_WSD
                                Mcap_DIVIDE(MyN, MyW, FS_STR_Wall)
                            Case DesignCodesHS.AS4600
                        End Select
                    End If
                Else
                    If MyW.UsePlainConcrete = False Then
                        CONCCOLWALL_Mcapacity(MyN, MyW, ST, DS.Supports, MyP, MyI.UnitSystem, Windex, MCONC, MREB, MyI)
                    Else
                        Mcapacity_PlainWall(MyN, MyW, MyI.UnitSystem, MyI)
                    End If
                    If UseWallFS = True Then ' this moment is PRIOR to dividing by any FS
                        Mcap_DIVIDE(MyN, MyW, FS_STR_Wall)
                    End If
                End If
            Case MOD_PileShapes.HSdbl_channel
                If MyW.UseReinforcement = False Then
                    SPTC_WALL_Mcapacity(MyN, MyW, ST, DS.Supports, MyP, MyI.UnitSystem, Windex, DS)
                    If UseWallFS = True Then ' this moment is PRIOR to dividing by any FS
                        Select Case DS.MySteelCode
                            Case DesignCodesHS.AISC_WSD89
                            Case DesignCodesHS.AISC_LRFD99
                                Mcap_DIVIDE(MyN, MyW, FS_STR_Wall)
                            Case DesignCodesHS.AISC_LRFD2010
                                Mcap_DIVIDE(MyN, MyW, FS_STR_Wall)
                            Case DesignCodesHS.BSI_5950_98_2KCL
                            Case DesignCodesHS.MNL_27_WSD
                                Mcap_DIVIDE(MyN, MyW, FS_STR_Wall)
                            Case DesignCodesHS.AS4600
                        End Select
                    End If
                Else
                    If MyW.UsePlainConcrete = False Then ' if it uses CONC Flect it treats it as CONC
                        CONCCOLWALL_Mcapacity(MyN, MyW, ST, DS.Supports, MyP, MyI.UnitSystem, Windex, MCONC, MREB, DS.ProjectInfo)
                    Else
                        Mcapacity_PlainWall(MyN, MyW, MyI.UnitSystem, MyI)
                    End If
                    If UseWallFS = True Then ' this moment is PRIOR to dividing by any FS
                        Mcap_DIVIDE(MyN, MyW, FS_STR_Wall)
                    End If
                End If
            Case MOD_PileShapes.CIP_slurry
                Mcapacity_SlurryWall(MyW, MyP, MyN, MyI.UnitSystem, DS)
                If UseWallFS = True Then ' this moment is PRIOR to dividing by any FS
                    Mcap_DIVIDE(MyN, MyW, FS_STR_Wall)
                End If
            Case MOD_PileShapes.permanent_pipe
                SPTC_WALL_Mcapacity(MyN, MyW, ST, DS.Supports, MyP, MyI.UnitSystem, Windex, DS)
                If UseWallFS = True Then ' this moment is PRIOR to dividing by any FS
                    Select Case DS.MySteelCode
                        Case DesignCodesHS.AISC_WSD89
                        Case DesignCodesHS.AISC_LRFD99
                            Mcap_DIVIDE(MyN, MyW, FS_STR_Wall)
                        Case DesignCodesHS.AISC_LRFD2010
                            Mcap_DIVIDE(MyN, MyW, FS_STR_Wall)
                        Case DesignCodesHS.BSI_5950_98_2KCL
                        Case DesignCodesHS.MNL_27_WSD
                            Mcap_DIVIDE(MyN, MyW, FS_STR_Wall)
                        Case DesignCodesHS.AS4600
                    End Select
                End If
            Case MOD_PileShapes.cellular_cofferdam
            Case MOD_PileShapes.wood_treated
            Case MOD_PileShapes.fiber_reinforced_concrete
            Case MOD_PileShapes.retaining_wall
                MOD_RT_WALL.Mcapacity_RetainingWall(MyW, MyP, MyN, MyI.UnitSystem, DS, DS.RT_Wal(Windex))
                If UseWallFS = True Then ' this moment is PRIOR to dividing by any FS
                    Mcap_DIVIDE(MyN, MyW, FS_STR_Wall)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' For each node whose diaphragm section, chosen through SlabIndex, is rectangular, sets MultR
    ''' and MultL for the stage; other nodes keep the values they already held. Without wall axial
    ''' load Mn_Conc_Rect is used with False for the right side and True for the left; with it
    ''' Mu_RectConc takes True for right and False for left. The two If blocks are mutually
    ''' exclusive, so each node is written once per side.
    ''' </summary>
    Sub Mcapacity_SlurryWall(ByRef MyW As Wall, ByRef MyP() As Double, ByVal MyN As Integer, ByRef MyU As Integer, ByRef DS As MOD_DesignSections.DesignSection)
        'This introduces P-ult
        Dim i As Integer, ub As Integer
        If DS.Stages(MyN).UseWallAxial = False Then
            For i = 0 To MyW.Nd ' no axial-- save time by not calculating
                If MyW.Diaphragm(MyW.SlabIndex(i)).IsRect Then MyW.MultR(i, MyN) = Mn_Conc_Rect(MyP(i), MyW.Diaphragm(MyW.SlabIndex(i)),
                                                                           False, Codes(0), MyU)
            Next i
            For i = 0 To MyW.Nd
                If MyW.Diaphragm(MyW.SlabIndex(i)).IsRect Then MyW.MultL(i, MyN) = Mn_Conc_Rect(MyP(i), MyW.Diaphragm(MyW.SlabIndex(i)),
                                                                         True, Codes(0), MyU)
            Next
        End If
        If DS.Stages(MyN).UseWallAxial = True Then
            For i = 0 To MyW.Nd
                If MyW.Diaphragm(MyW.SlabIndex(i)).IsRect Then MyW.MultR(i, MyN) = Mu_RectConc(MyW.Diaphragm(MyW.SlabIndex(i)),
                                                                         MyP(i), True, MyU)
            Next
            For i = 0 To MyW.Nd
                If MyW.Diaphragm(MyW.SlabIndex(i)).IsRect Then MyW.MultL(i, MyN) = Mu_RectConc(MyW.Diaphragm(MyW.SlabIndex(i)),
                                                                         MyP(i), False, MyU)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Divides both capacities at every node for the stage by FS, in place: a capacity of 120 with
    ''' FS 1.5 becomes 80. Calling it twice for a stage divides twice, and an FS of zero yields
    ''' infinite or NaN values rather than an exception.
    ''' </summary>
    Sub Mcap_DIVIDE(ByVal MyN As Integer, ByRef MyW As ModMain.Wall, ByVal FS As Double)
        'all data in struct units
        Dim i As Integer
        'this subroutine divides the wall capacity for safety(AISC) such that UP numbers are dividing
        For i = 0 To MyW.Nd
            MyW.MultL(i, MyN) = MyW.MultL(i, MyN) / FS
            MyW.MultR(i, MyN) = MyW.MultR(i, MyN) / FS
        Next
    End Sub
    ''' <summary>
    ''' Uses the section of Diaphragm(0) for every node: Sa is Ixx over half the depth, AS1 the
    ''' area, Mlimit the full Fc and Fc the FcTP percentage of it, so Fc 4000 with FcTP 10 gives
    ''' 400. Each node's capacity uses its axial load from P for the stage, and the same value goes
    ''' to both sides. The loop bound comes from MultL's first dimension, and an exception leaves
    ''' the remaining nodes unchanged.
    ''' </summary>
    Sub Mcapacity_PlainWall(ByRef MyN As Integer, ByRef MyW As ModMain.Wall, ByRef MyU As Integer, ByRef MyI As MODprojectInfo.ProjectInformation) 'checked
        '  MyW.MultL(i) is UCASE type calc here the capacity
        Dim i As Integer, ub As Integer
        Try
            Dim Sa, AS1, Mlimit As Double
            Sa = MyW.Diaphragm(0).Ixx / (MyW.Diaphragm(0).D * 0.5)
            AS1 = MyW.Diaphragm(0).A
            Dim Fc As Double
            Mlimit = MyW.Fc
            Fc = MyW.FcTP * MyW.Fc / 100
            Dim a As Double
            For i = 0 To MyW.MultL.GetUpperBound(0)
                a = PlainConcrete_Mcap(Sa, AS1, MyW.P(i, MyN), Fc, Mlimit, MyU, MyI)
                MyW.MultL(i, MyN) = a
                MyW.MultR(i, MyN) = a
            Next
        Catch EX As Exception
        End Try
    End Sub
End Module
