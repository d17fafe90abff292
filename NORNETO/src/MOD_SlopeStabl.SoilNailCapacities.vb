' Computes per-stage soil nail capacities: geotechnical pullout from bond strength along the
' nail's nodes, structural tension reduced for corrosion loss, and a transverse shear capacity
' that is the minimum of several criteria. ResetSkinElementResults and ResetStageResults size the
' shared node-by-stage and per-stage arrays. SetNailSkinFrictionsAtEachNode then fills bond,
' stiffness, lateral pressure, transfer length and the cumulative friction SFu for one stage.
' CAP_SoilNail_Tension calls CAP_SoilNail_GEO, which locates where the nail crosses the sliding
' surface and reads capacity from SFu through ReturnNailCapTN. The shear functions reuse the node
' index found there, together with pu, Lo, PultSTR, PultSTRV and MultSRT, so they must run after
' the tension pass for the same stage.
Option Explicit On
Imports Microsoft.VisualBasic
Imports System
Imports ZedGraph
Imports Microsoft.Office.Interop.Word
Imports System.Drawing.Drawing2D
Imports System.Math
Partial Module MOD_SlopeStabl
    Partial Public Class SoilNail

        ''' <summary>
        ''' Sizes every node-by-stage result array to (nDIV1, nST); ReDim without Preserve discards
        ''' old values and zeroes every entry, which SetNailSkinFrictionsAtEachNode relies on for
        ''' the tip entry of SFu and the first two nodes of kS, pu and Lo.
        ''' </summary>
        Public Sub ResetSkinElementResults(ByRef nST As Integer, ByRef nDIV1 As Integer)
            ReDim Fi(nDIV1, nST), T(nDIV1, nST), M(nDIV1, nST), qU(nDIV1, nST)
            ReDim kS(nDIV1, nST), SFu(nDIV1, nST), SFdistribute(nDIV1, nST)
            ReDim SFdistributeMOB(nDIV1, nST), MOB_Factor(nDIV1, nST), FXmobilized(nDIV1, nST)
            ReDim Lo(nDIV1, nST), pu(nDIV1, nST)
        End Sub

        ''' <summary>
        ''' Sizes the per-stage result arrays to nST and zeroes them; these hold capacities, safety
        ''' factors, bending properties and plate checks, one entry per stage.
        ''' </summary>
        Public Sub ResetStageResults(ByRef nST As Integer)
            ReDim Fhead(nST), IxxCalc(nST), SxxCalc(nST)
            ReDim MultSRT(nST), XintShear(nST), ZintShear(nST), IintShear(nST), XintShearMAX(nST), ZintShearMAX(nST), IintShearMAX(nST), Tshear(nST), TshearMax(nST), DRside(nST)
            ReDim Pall(nST), PallGEO(nST), PallSTR(nST), Pult(nST)
            ReDim PultGEO(nST), PultSTR(nST), PultSTRV(nST), FS_GEO(nST), FS_STR(nST)
            ReDim Fx(nST), FxMAX(nST), StressCheck(nST), StressCheckGEO(nST), StressCheckSTRV(nST), StressCheckSTR(nST)
            ' Rows 1 to 4 of Tc receive the shear criteria TC2, TC3, TC4 and the optional
            ' limit-analysis value; row 0 is not written here.
            ReDim Tc(4, nST)
            ReDim PlateBearingStrengthGEO(nST), PlateBearingStrengthSTR(nST), PlateBendingM(nST), PlateBendingStrength(nST), PlateRATM(nST), PlateRATP(nST)
            ReDim PlatePunchingArea(nST), PlatePunchingDistance(nST), PlatePunchingPerimeter(nST)
        End Sub
        ''' <summary>
        ''' Fills the node arrays for stage MyN from the soil found at each node (Xi, Zi), then
        ''' integrates allowable skin friction from the tip back to the head so SFu(i, MyN) is the
        ''' friction between node i and the tip; SFu(0, MyN) becomes the allowable geotechnical
        ''' pullout.
        ''' </summary>
        Public Sub SetNailSkinFrictionsAtEachNode(ByRef MyN As Integer, ByRef DS As DesignSection, ByRef MyB As Boring, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, ByRef UseCustomLineMode As Boolean, ByRef UseSlopeCodeB As Boolean)
            Dim i As Integer
            Dim n As Integer
            Dim Ltrans As Double = 1000
            Dim RgeoSKIN As Double
            Dim tempSoil As Soil
            Dim Fallow As Double
            Dim CORRIDA As Double = 1.0
            ' RgeoSKIN is a unit factor for converting the perimeter times bond stress into force;
            ' unit system 1 uses a fixed factor, the others take ConvC, scaled by 10000 for unit
            ' system 5.
            If DS.ProjectInfo.UnitSystem = 1 Then
                Ltrans = 1 / DS.ProjectInfo.ConvC
                RgeoSKIN = 0.144  '=PI()*D/144/0.5
            Else
                Ltrans = 1 / DS.ProjectInfo.ConvC
                RgeoSKIN = DS.ProjectInfo.ConvC
                If DS.ProjectInfo.UnitSystem = 5 Then RgeoSKIN *= 10000
            End If
            '
            qU(0, MyN) = 0
            ' Nodes 0 and 1 carry no bond, so the first segment with friction runs from node 1 to
            ' node 2, contributing only half of node 2's bond.
            qU(1, MyN) = 0
            Emat = RebarSteel(Tiebacks(TiebackIndex).RebarMatIndex).E
            Fallow = RebarSteel(Tiebacks(TiebackIndex).RebarMatIndex).Fb
            Dim Tloss As Double = ReturnTloss(MyN, Tiebacks(TiebackIndex))
            ' In percentage-loss mode the thickness just derived from the percentage is stored
            ' back in Tcorroded, so later readers of Tcorroded see a thickness in either mode.
            If UsePercentageLoss And UseCapacityLoss(MyN) = True Then
                Tcorroded(MyN) = Tloss
            End If
            ' Bending stiffness and section modulus are reduced for the corroded thickness before
            ' they feed the transfer length and the moment capacity MultSRT.
            IxxCalc(MyN) = ReturnNailIxx(Tiebacks(TiebackIndex), Tloss)
            SxxCalc(MyN) = ReturnNailSxx(Tiebacks(TiebackIndex), Tloss)
            ' The bar's Fb, not its E, is passed as the strength, so MultSRT is a moment at that
            ' stress.
            MultSRT(MyN) = ReturnMcap(SxxCalc(MyN), Fallow, DS.ProjectInfo)
            Dim Dgrout As Double = Tiebacks(TiebackIndex).Dfix
            Dim E As Double = RebarSteel(Tiebacks(TiebackIndex).RebarMatIndex).E
            n = Xi.GetUpperBound(0)
            ' CORRIDA is the factor that divides ultimate bond into allowable bond. Later
            ' assignments override earlier ones: code default, then the test value, then the
            ' stage's user factor, then the slope's own code case and its test value.
            CORRIDA = tempUserCode.S(0).F_QskinNails
            If DS.SlopeSR(0).SoilNails_UseQskinTests = True Then CORRIDA = tempUserCode.S(0).F_QskinNailsTests
            If tempUserCode.S(0).AllowFSgeoUSER = True Then CORRIDA = DS.Stages(MyN).FS_TiebackGEO
            If UseSlopeCodeB = True Then
                CORRIDA = SoilCodes(DS.SlopeSR(0).SoilCode_Index).S(DS.SlopeSR(0).SoilCode_Case).F_QskinNails
                If DS.SlopeSR(0).SoilNails_UseQskinTests = True Then CORRIDA = SoilCodes(DS.SlopeSR(0).SoilCode_Index).S(DS.SlopeSR(0).SoilCode_Case).F_QskinNailsTests
            End If
            ' Starts at node 2, matching the zero bond set for nodes 0 and 1.
            For i = 2 To n
                tempSoil = SoilAt_XYZ(MyN, Xi(i), Zi(i), DS, MyB, MySoils, tempUserCode, False, UseCustomLineMode, UseSlopeCodeB, True)
                ' qU holds allowable bond (ultimate BondNails divided by CORRIDA); PultGEO
                ' recovers the ultimate by multiplying back.
                qU(i, MyN) = tempSoil.BondNails / CORRIDA
                kS(i, MyN) = tempSoil.Ks_Nails
                ' A negative limit pressure is clamped to zero before conversion, so pu is never
                ' negative.
                If tempSoil.PL < 0 Then tempSoil.PL = 0
                pu(i, MyN) = tempSoil.PL * DS.ProjectInfo.ConvEL * DS.ProjectInfo.ConvE
                If kS(i, MyN) > 0 Then
                    ' The transfer length needs a positive subgrade modulus; otherwise Lo is set
                    ' to zero, and the shear criteria that divide by Lo then see zero.
                    Lo(i, MyN) = CalcTransferLength(IxxCalc(MyN), kS(i, MyN), E, Dgrout, DS.ProjectInfo)
                Else
                    Lo(i, MyN) = 0
                End If
            Next i
            Dim DL As Double
            ' Cnail folds the 0.5 of the trapezoid rule into the perimeter term (Dfix times PI)
            ' times the unit factors, so each segment adds DL times the summed end bonds times
            ' Cnail.
            Dim Cnail As Double = 0.5 * Tiebacks(TiebackIndex).Dfix * PI * RgeoSKIN / DS.ProjectInfo.ConvLD  'converts area m^2 to units used in analysis
            ' Accumulates from the tip toward the head; SFu(n) is not assigned, so the sum starts
            ' from the value already there (zero after ResetSkinElementResults). Example: DL = 2
            ' with qU 10 and 20 at the ends adds 2 x 30 x Cnail, that is 2 x 15 x perimeter term.
            For i = n - 1 To 0 Step -1
                DL = Sqrt((Xi(i) - Xi(i + 1)) ^ 2 + (Zi(i) - (Zi(i + 1))) ^ 2)
                SFu(i, MyN) = SFu(i + 1, MyN) + DL * (qU(i + 1, MyN) + qU(i, MyN)) * Cnail
            Next i
            ' The allowable pullout is the full-length sum at the head node; the factor of safety
            ' stored is simply the CORRIDA chosen above.
            PallGEO(MyN) = SFu(0, MyN)
            PultGEO(MyN) = PallGEO(MyN) * CORRIDA
            FS_GEO(MyN) = CORRIDA
        End Sub


        ''' <summary>
        ''' Returns the lower of the geotechnical capacity beyond the sliding surface and the
        ''' structural ultimate PultSTR. It also sets the stage's structural allowable, ultimate and
        ''' shear values that the shear criteria read later. Example: geotechnical 80 and PultSTR
        ''' 120 give 80.
        ''' </summary>
        Public Function CAP_SoilNail_Tension(ByRef MyN As Integer, ByRef SP As SoilNail, ByRef S As SlidingSurface, ByRef MyB As Boring, ByRef TB() As Tieback, ByRef RgeoALL As Double, ByRef RgeoULT As Double, ByRef DR_Side As Integer, ByRef MyU As Integer, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, ByRef DS As DesignSection, ByRef Xint As Double, ByRef Yint As Double, ByRef iSliceInt As Integer, ByRef InterVertFaceB As Boolean, ByRef iIntNail As Integer) As Double
            'RgeoULT = SOILNAILS capacity at node
            'CapaidadSkinFriction  = GEOTECNICA DE BORDE (SOIL/ROCK FAILURE)
            'FxMAX(MyN) = RESITENCIA INTERNA A LA TENSION STRUCTURAL
            iIntNail = -1
            Dim CapaidadSkinFriction As Double = CAP_SoilNail_GEO(MyN, SP, S, MyB, TB, RgeoALL, RgeoULT, DR_Side, MyU, MySoils, tempUserCode, DS, Xint, Yint, iSliceInt, InterVertFaceB, iIntNail)
            ' Starts from the tieback's stored allowable and maximum forces; the later blocks may
            ' replace them in order.
            PallSTR(MyN) = TB(TiebackIndex).Fall
            PultSTR(MyN) = TB(TiebackIndex).Fmax
            ' A user stage factor replaces only the allowable structural force and leaves the
            ' ultimate as stored.
            If DS.Stages(MyN).Use_UserTiebackSTRFS = True Then
                PallSTR(MyN) = TiebackFmax(Tiebacks(TiebackIndex), DS.ProjectInfo, DS.Stages(MyN).FS_TiebackSTR)
            End If
            'outside loss is didsregaded for general cases
            If tempUserCode.S(0).UseFS_STR_Nails = True Then
                ' With the code's nail factor the reciprocal is passed, and the allowable is set
                ' equal to the resulting ultimate, so both carry the same value from here on.
                Dim FSstrF As Double = 1 / tempUserCode.S(0).FS_STR_NAILS
                PultSTR(MyN) = TiebackFmax(TB(TiebackIndex), DS.ProjectInfo, FSstrF)
                PallSTR(MyN) = PultSTR(MyN)
            End If
            ' Both forces are cut by the same loss percentage. Example: 20 percent loss turns 150
            ' into 120.
            If UseCapacityLoss(MyN) = True Then
                PultSTR(MyN) = CapacityWithLoss(MyN, TB(TiebackIndex), PultSTR(MyN))
                PallSTR(MyN) = CapacityWithLoss(MyN, TB(TiebackIndex), PallSTR(MyN))
            End If
            ' The structural shear capacity is taken as half the tension ultimate;
            ' CAP_SoilNail_GEO_Shear uses it as Rc in criterion C3.
            PultSTRV(MyN) = 0.5 * PultSTR(MyN)
            CAP_SoilNail_Tension = Min(CapaidadSkinFriction, PultSTR(MyN))
        End Function

        ''' <summary>
        ''' Finds where the nail segment crosses the sliding surface and returns the bond capacity
        ''' counted from that point, setting RgeoALL and RgeoULT to the full pullout when the nail
        ''' is treated as wholly embedded. Outputs Xint, Yint, iSliceInt, InterVertFaceB and
        ''' iIntNail describe the crossing for the shear check.
        ''' </summary>
        Public Function CAP_SoilNail_GEO(ByRef MyN As Integer, ByRef SP As SoilNail, ByRef S As SlidingSurface, ByRef MyB As Boring, ByRef TB() As Tieback, ByRef RgeoALL As Double, ByRef RgeoULT As Double, ByRef DR_Side As Integer, ByRef MyU As Integer, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, ByRef DS As DesignSection, ByRef Xint As Double, ByRef Yint As Double, ByRef iSliceInt As Integer, ByRef InterVertFaceB As Boolean, ByRef iIntNail As Integer) As Double
            Dim i As Integer
            Dim xi1 As Double, zi1 As Double, xi2 As Double, zi2 As Double, yyA As Double, yyb As Double
            Dim XintX As Double, YintZ As Double
            'RgeoULT = SOILNAILS capacity at node
            'instant shear resistance
            iSliceInt = -1
            InterVertFaceB = False
            'SEE SOILNAILS FOR DETAILS
            Dim alfa As Double = SP.Angle * PI / 180
            Dim lastI As Integer
            Dim FoundB As Boolean = False
            Dim AllEmbedB As Boolean = False
            xi1 = SP.X1
            zi1 = SP.Z1
            xi2 = SP.X2
            zi2 = SP.Z2
            ' Y_SlidingSurfaceBase reports whether a base level was found at the head x and at the
            ' tip x, returning it in yyA and yyb.
            Dim B1 As Boolean = S.Y_SlidingSurfaceBase(S, xi1, yyA)
            Dim B2 As Boolean = S.Y_SlidingSurfaceBase(S, xi2, yyb)
            ' Without a base level at the head x the nail is treated as fully embedded, and the
            ' search segment starts at SP.X, SP.Z instead of X1, Z1.
            If B1 = False Then
                'SLOPING DOWN OUTSIDE THE SLOPE.....FULLY EMBEDDED
                RgeoALL = SP.PallGEO(MyN)
                RgeoULT = SP.PultGEO(MyN)
                AllEmbedB = True
                xi1 = SP.X
                zi1 = SP.Z
            Else
                ' Both ends on the z >= base side give zero capacity at once; equality at both
                ' ends also lands here, before the fully embedded test below.
                If B1 = True And B2 = True Then
                    If zi1 >= yyA And zi2 >= yyb Then
                        '   IF IT STARTS BELOW WALL AND ENDS BELOW WALL THEN 0
                        CAP_SoilNail_GEO = 0
                        RgeoALL = 0
                        RgeoULT = 0
                        Exit Function
                    End If
                End If
                'SLOPING DOWN & TIP OUTSIDE THE LAYER ...FULLY EMBEDED
                If B1 = True And B2 = False Then
                    ' When the head is on the z <= base side and the tip is past the surface, the
                    ' whole bond length counts. RgeoALL and RgeoULT take the full capacity, and
                    ' AllEmbedB makes ReturnNailCapTN integrate the whole bonded length.
                    If zi1 <= yyA Then
                        RgeoALL = SP.PallGEO(MyN)
                        RgeoULT = SP.PultGEO(MyN)
                        AllEmbedB = True
                        xi1 = SP.X
                        zi1 = SP.Z
                        GoTo DONEchk1
                    End If
                End If
                ' Both ends on the z <= base side count as fully embedded; mixed sides keep
                ' AllEmbedB false and only the crossing length counts.
                If B1 = True And B2 = True Then
                    If zi1 <= yyA And zi2 <= yyb Then
                        'FULLY EMBEDED
                        RgeoALL = SP.PallGEO(MyN)
                        RgeoULT = SP.PultGEO(MyN)
                        AllEmbedB = True
                        xi1 = SP.X
                        zi1 = SP.Z
                    Else

                    End If
                Else
                End If
            End If
            'CONTINUE WITH ONLY INTERVERSECTION.....ENTIRELY EMBEDED ALREADY OR ELSE DO NOT ISSUE SECOND IF
DONEchk1:

            ' The search below looks for a crossing even when AllEmbedB is set; if none is found,
            ' the zero-capacity exit applies to the fully embedded case too.
            lastI = S.Slices.GetUpperBound(0)
            ' When the surface's DR_Side is -1 and the first slice's top lies above its base, the
            ' vertical face at Xs1 is tested before any slice base; a hit flags InterVertFaceB.
            If S.Slices(0).ZT1 > S.Slices(0).Zs1 And S.DR_Side = -1 Then
                'SEE IF LEADING EDGE INTERSECTS
                FoundB = Mod_Math.LineSegmentsIntesect(S.Slices(0).Xs1, S.Slices(0).Zs1, S.Slices(0).Xs1, S.Slices(0).ZT1, xi1, zi1, xi2, zi2, XintX, YintZ)
                If FoundB = True Then
                    Xint = XintX
                    Yint = YintZ
                    iSliceInt = 0
                    InterVertFaceB = True
                    GoTo DONE1
                End If
            End If
            ' Mirror test for DR_Side 1, using the last slice's right-hand vertical face at Xs2.
            If S.Slices(lastI).ZT2 > S.Slices(lastI).Zs2 And S.DR_Side = 1 Then
                'SEE IF LEADING EDGE INTERSECTS
                FoundB = Mod_Math.LineSegmentsIntesect(S.Slices(lastI).Xs2, S.Slices(lastI).Zs2, S.Slices(lastI).Xs2, S.Slices(lastI).ZT2, xi1, zi1, xi2, zi2, XintX, YintZ)
                If FoundB = True Then
                    Xint = XintX
                    Yint = YintZ
                    iSliceInt = lastI
                    InterVertFaceB = True
                    GoTo DONE1
                End If
            End If
            'BEGIN WITH LAYERS AND STRATACE
            '*************************************************************************
            Dim getI As Integer = 0, lastgetI As Integer = lastI, incI As Integer = 1
            ' For DR_Side 1 the bases are scanned from the last slice back to the first, so the
            ' first crossing found is the one nearest that side.
            If S.DR_Side = 1 Then
                getI = lastI
                lastgetI = 0
                incI = -1
            End If
            'GET THE INTERSECTION
            For i = getI To lastgetI Step incI
                ' The first slice base crossed by the nail segment stops the scan; later slices
                ' are not tested.
                FoundB = Mod_Math.LineSegmentsIntesect(S.Slices(i).Xs1, S.Slices(i).Zs1, S.Slices(i).Xs2, S.Slices(i).Zs2, xi1, zi1, xi2, zi2, XintX, YintZ)
                If FoundB = True Then
                    Xint = XintX
                    Yint = YintZ
                    iSliceInt = i
                    GoTo DONE1
                End If
            Next i
            ' No vertical face and no base crossed: zero capacity, and RgeoALL and RgeoULT are
            ' cleared as well.
            If FoundB = False Then
                'NEVER INTERSECTED THE BASE
                CAP_SoilNail_GEO = 0
                RgeoALL = 0
                RgeoULT = 0
                Exit Function
            End If
' Note the DR_Side passed on is this function's argument, while the slice search above used
' S.DR_Side.
DONE1:

            ' With AllEmbedB the whole bonded length is integrated, otherwise the length beyond the
            ' sliding surface counts.
            'GET THE LENGTH BEYOND THE SLIDING SURFACE.  ITS SECTION LENGTH DETERMINES SKIN FRICITONS
            CAP_SoilNail_GEO = ReturnNailCapTN(MyN, DR_Side, Xint, Yint, AllEmbedB, DS.MyInfo, iIntNail)
        End Function
        ''' <summary>
        ''' Returns bond capacity for stage MyN from the node arrays. In embedded mode it
        ''' re-integrates friction from node 2 to the tip. Otherwise it interpolates SFu at the
        ''' crossing x and keeps either the tip-side or the head-side share, or the smaller of the
        ''' two in internal analysis. A failed lookup leaves the result at zero.
        ''' </summary>
        Public Function ReturnNailCapTN(ByRef MyN As Integer, ByRef DR_Side As Integer, ByRef Xi1 As Double, ByRef Zi1 As Double, ByRef NoIntersectFixB As Boolean, ByRef MyI As ProjectInformation, ByRef iIntNail As Double) As Double
            Dim i As Integer, n As Integer
            Dim Length2embx As Double, NodeSharpX As Double
            Dim RgeoSKIN As Double
            Dim Ltrans As Double
            If MyI.UnitSystem = 1 Then
                Ltrans = 1 / MyI.ConvC
                RgeoSKIN = 0.144  '=PI()*D/144/0.5
            Else
                Ltrans = 1 / MyI.ConvC
                RgeoSKIN = MyI.ConvC
                If MyI.UnitSystem = 5 Then RgeoSKIN *= 10000
            End If
            'get the nail section geo-ult
            n = Xi.GetUpperBound(0)
            ' The loop covers segments from node 2 to node n with the same trapezoid and perimeter
            ' factor as SetNailSkinFrictionsAtEachNode, so it equals SFu(2, MyN) from that routine
            ' for unchanged nodes.
            If NoIntersectFixB = True Then
                'stratace matches the specified layer;
                For i = 3 To n
                    DL = Sqrt((Xi(i) - Xi(i - 1)) ^ 2 + (Zi(i) - Zi(i - 1)) ^ 2)
                    ReturnNailCapTN += 0.5 * DL * (qU(i - 1, MyN) + qU(i, MyN)) * (Tiebacks(TiebackIndex).Dfix * Pi * RgeoSKIN / MyI.ConvLD)
                Next i
            Else
                'THIS IS BECAUSE THE SLOPE GEOMETRY IS NON_LAYERED AND THE STRATCE MAY NOT FOLLOW SPECIFIED LAYER
                'stratace DOES NOT match the specified layer ASSUME A HEAD LAYER ONLY
                n = Xi.GetUpperBound(0)
                ' Find_VALatX gives NodeSharpX, the value of SFu at x = Xi1, and iIntNail, the
                ' node index used by the shear criteria; Zi1 plays no part in the lookup.
                If Mod_Math.Find_VALatX(Xi, SFu, MyN, Xi1, NodeSharpX, iIntNail) = False Then GoTo ExitPlease
                ' A negative node index also returns zero, and iIntNail stays negative, which
                ' CAP_SoilNail_GEO_Shear cannot use as an array index.
                If iIntNail < 0 Then GoTo ExitPlease
                ' Because SFu counts from the tip, NodeSharpX is the capacity between the crossing
                ' and the tip, and SFu(0) minus NodeSharpX is the capacity between head and
                ' crossing. Example: SFu(0) = 100 and NodeSharpX = 30 give 30 or 70 depending on
                ' the branch.
                If ExamineInternal = False Then
                    'using an egative average, only when the section is beyond the failure body will positive skin frictions be obtained.
                    If X >= X2 Then
                        'outside the main body
                        If DR_Side <= 0 Then
                            'positive dip;  sliding surface below the wall, neagtive sliding surface above the wall
                            ReturnNailCapTN = NodeSharpX
                        Else
                            'negtive dip; sliding surface below and above the wall
                            ReturnNailCapTN = SFu(0, MyN) - NodeSharpX
                        End If
                    Else
                        'inside the body
                        If DR_Side <= 0 Then
                            'positive dip;    sliding surface below the wall, neagtive sliding surface below the wall. That is sliding surface behind is negative.
                            ReturnNailCapTN = SFu(0, MyN) - NodeSharpX
                        Else
                            ' Which share is kept depends on whether X has reached X2 and on the
                            ' sign of DR_Side; the two sides swap between the outside and inside
                            ' cases.
                            ReturnNailCapTN = NodeSharpX
                        End If
                    End If
                Else
                    'use internal analysis ,  increase of strength due to facing strength
                    If ConnectToFacing = True Then Length2embx = PlateBearingStrengthSTR(MyN)
                    ' Internal analysis keeps the weaker side, with the head side strengthened by
                    ' the facing plate's bearing strength when connected (otherwise by zero).
                    ' Example: NodeSharpX = 80, SFu(0) = 100 and facing 50 give Min(80, 50 + 20) =
                    ' 70.
                    ReturnNailCapTN = Min(NodeSharpX, Length2embx + SFu(0, MyN) - NodeSharpX)
                End If
            End If
ExitPlease:
        End Function
        ''' <summary>
        ''' Returns the shear capacity at the crossing node iIntNail for stage MyN as the minimum of
        ''' criteria C2, C3 and C4, plus the limit-analysis value when requested, and records each
        ''' value in SP.Tc. iIntNail must be a valid node index, as set by ReturnNailCapTN.
        ''' </summary>
        Public Function CAP_SoilNail_GEO_Shear(ByRef MyN As Integer,
                                                  ByRef SP As SoilNail,
                                                  ByRef Tn As Double,
                                                  ByRef TB() As Tieback,
                                                  ByRef DR_Side As Integer,
                                                  ByRef MySoils() As Soil,
                                                  ByRef tempUserCode As General_SoilCode,
                                                  ByRef MyI As ProjectInformation,
                                                  ByRef Xint As Double,
                                                  ByRef Yint As Double,
                                                  ByRef iIntNail As Integer,
                                                  ByRef pLateral As Double,
                                                  ByRef OptionUseUltimateSoilLateralPu As Boolean,
                                                  ByRef OptionIncludeLimitAnalysisTC2 As Boolean) As Double

            '********************************************************************************************************************************************
            'Tn  = shear load acting on single nail in stage MyN ********************************************************************************************
            'the critical shear section is the shear plane considered in the GEOTECNCAL design set by SoilNail cap_Soilnail_geo 
            'pLateral = SOIL PRESSURE IF CURT......SHOW SOIL PRESSURE IF USER IGNORES THIS OPTION
            '********************************************************************************************************************************************


            Dim Mserv As Double = SP.PultSTR(MyN)
            Dim VdesmooSTR As Double = SP.PultSTRV(MyN)
            Dim TC2, TC3, TC4 As Double
            Dim dpht As Double = TB(SP.TiebackIndex).Dfix
            Dim Mydesaddl As Double = pLateral
            ' TC1 is the soil limit pressure at the crossing node; with
            ' OptionUseUltimateSoilLateralPu it also replaces the supplied lateral pressure, and
            ' the chosen pressure is stored in SP.Pult.
            Dim TC1 As Double = SP.pu(iIntNail, MyN)
            If OptionUseUltimateSoilLateralPu = True Then Mydesaddl = TC1
            SP.Pult(MyN) = Mydesaddl
            Dim Mclnor As Double = SP.MultSRT(MyN)
            ' Rn is the structural tension ultimate PultSTR, Rc is half of it (PultSTRV), and the
            ' plastic moment is MultSRT, all set earlier for this stage.
            Dim LncS As Double = SP.Lo(iIntNail, MyN)
            '
            TC2 = CriterionC2(dpht, LncS, TC1, MyI)
            ' C3 reduces the bar shear Rc for the axial load Tn. Example: Rc = 60, Tn = 80, Rn =
            ' 100 gives 60 x 0.6 = 36.
            TC3 = CriterionC3(Tn, Mserv, VdesmooSTR)
            TC4 = CriterionC4(TC1, Mydesaddl, Mclnor, dpht, LncS, Tn, Mserv, MyI)
            CAP_SoilNail_GEO_Shear = Min(TC2, TC3)
            CAP_SoilNail_GEO_Shear = Min(CAP_SoilNail_GEO_Shear, TC4)
            SP.Tc(1, MyN) = TC2
            SP.Tc(2, MyN) = TC3
            SP.Tc(3, MyN) = TC4
            ' Row 4 holds -1 when the limit-analysis criterion is not evaluated, so readers can
            ' tell it was skipped.
            SP.Tc(4, MyN) = -1
            Dim TC5 As Double
            If OptionIncludeLimitAnalysisTC2 = True Then
                TC5 = ReturnNailTc2limitAnalysis(TC1, Mclnor, dpht, Tn, Mserv, MyI)
                SP.Tc(4, MyN) = TC5
                CAP_SoilNail_GEO_Shear = Min(TC5, CAP_SoilNail_GEO_Shear)
            End If

        End Function
        ''' <summary>
        ''' Same calculation as the overload above, but writes the four criteria into column jCap of
        ''' TCCAP instead of SP.Tc; the nail's Tc entries are left unchanged.
        ''' </summary>
        Public Function CAP_SoilNail_GEO_Shear(ByRef MyN As Integer,
                                                 ByRef SP As SoilNail,
                                                 ByRef Tn As Double,
                                                 ByRef TB() As Tieback,
                                                 ByRef DR_Side As Integer,
                                                  ByRef MySoils() As Soil,
                                                 ByRef tempUserCode As General_SoilCode,
                                                 ByRef MyI As ProjectInformation,
                                                 ByRef Xint As Double,
                                                 ByRef Yint As Double,
                                                 ByRef iIntNail As Integer,
                                                 ByRef pLateral As Double,
                                                 ByRef OptionUseUltimateSoilLateralPu As Boolean,
                                                 ByRef OptionIncludeLimitAnalysisTC2 As Boolean, ByRef TCCAP(,) As Double, ByRef jCap As Integer) As Double

            '********************************************************************************************************************************************
            'Tn  = shear load acting on single nail in stage MyN ********************************************************************************************
            'the critical shear section is the shear plane considered in the GEOTECNCAL design set by SoilNail cap_Soilnail_geo 
            'pLateral = SOIL PRESSURE IF CURT......SHOW SOIL PRESSURE IF USER IGNORES THIS OPTION
            '********************************************************************************************************************************************
            '
            Dim Mserv As Double = SP.PultSTR(MyN)
            Dim VdesmooSTR As Double = SP.PultSTRV(MyN)
            Dim TC2, TC3, TC4 As Double
            Dim dpht As Double = TB(SP.TiebackIndex).Dfix
            Dim Mydesaddl As Double = pLateral
            Dim TC1 As Double = SP.pu(iIntNail, MyN)
            If OptionUseUltimateSoilLateralPu = True Then Mydesaddl = TC1
            SP.Pult(MyN) = Mydesaddl
            Dim Mclnor As Double = SP.MultSRT(MyN)
            Dim LncS As Double = SP.Lo(iIntNail, MyN)
            '
            TC2 = CriterionC2(dpht, LncS, TC1, MyI)
            TC3 = CriterionC3(Tn, Mserv, VdesmooSTR)
            TC4 = CriterionC4(TC1, Mydesaddl, Mclnor, dpht, LncS, Tn, Mserv, MyI)
            CAP_SoilNail_GEO_Shear = Min(TC2, TC3)
            CAP_SoilNail_GEO_Shear = Min(CAP_SoilNail_GEO_Shear, TC4)
            ' Rows 1 to 4 of TCCAP mirror Tc: C2, C3, C4, then the limit-analysis value or -1.
            TCCAP(1, jCap) = TC2
            TCCAP(2, jCap) = TC3
            TCCAP(3, jCap) = TC4
            TCCAP(4, jCap) = -1
            Dim TC5 As Double
            If OptionIncludeLimitAnalysisTC2 = True Then
                TC5 = ReturnNailTc2limitAnalysis(TC1, Mclnor, dpht, Tn, Mserv, MyI)
                TCCAP(4, jCap) = TC5
                CAP_SoilNail_GEO_Shear = Min(TC5, CAP_SoilNail_GEO_Shear)
            End If

        End Function
        ''' <summary>
        ''' Returns the shear from bending over the transfer length, 3.12 x Mo / Lo reduced by the
        ''' axial ratio squared; it becomes zero once the axial load reaches a positive Rn. Example:
        ''' Mo = 10, Lo = 2, Tn/Rn = 0.5 gives 3.12 x 5 x 0.75 = 11.7.
        ''' </summary>
        Public Function ReturnNailTco(ByRef Mo As Double, ByRef Lo As Double, ByRef Tn As Double, ByRef Rn As Double) As Double
            'needed for critera 4 equtions
            'Mo = Lateral pressure.....Not including seismic loading or excess lateral pressures....unfactored lateral
            'Tn = sgear load on single nail....only shear load.....factored axial load.....transverse.....see Soilnail.fx(mynode) formula for more info
            'rn = axial capacity not including shear...this is the fixed grout section capacity
            '**************************************************************************************************
            'DETERMINES THE ALLOWABLE SHEAR IN THE NAIL CROSS SECTION DUE TO TRANSFER LENGTH AND CAPACITY OF THE STEEL***
            '**************************************************************************************************************
            '*************************************************************************************************************
            If (Tn >= Rn) And (Rn > 0) Then
                ' Zero here also covers Tn greater than Rn, where the squared ratio would make the
                ' formula negative.
                ReturnNailTco = 0#
            Else
                ReturnNailTco = 3.12 * (Mo / Lo) * (1 - (Tn / Rn) ^ 2)
            End If
        End Function

        ''' <summary>
        ''' Inverts ReturnNailTc0max: the pressure that would give shear Tc0 over half the transfer
        ''' length, 2 x Tc0 / (diameter x Lo). A non-positive diameter or Lo returns zero.
        ''' </summary>
        Public Function ReturnNailPlastificationPressure_p0(ByRef Tc0 As Double, ByRef Dfix As Double, ByRef Lo As Double, ByRef MyI As ProjectInformation) As Double
            ReturnNailPlastificationPressure_p0 = 0#
            If (Dfix > 0) And (Lo > 0) Then
                ReturnNailPlastificationPressure_p0 = 2 * Tc0 / (Dfix * MyI.ConvDX * Lo)
            End If
        End Function

        ''' <summary>
        ''' Limit shear from soil pressure alone: pu times the converted diameter times half the
        ''' transfer length.
        ''' </summary>
        Public Function ReturnNailTc0max(ByRef MyPu As Double, ByRef Lo As Double, ByRef Dfix As Double, ByRef MyI As ProjectInformation) As Double
            ReturnNailTc0max = MyPu * Dfix * MyI.ConvDX * Lo / 2
        End Function

        ''' <summary>
        ''' Combines bending over the transfer length with a soil-pressure share; the axial
        ''' reduction is clamped at zero, so past Tn = Rn only the soil term remains. Example: Mo =
        ''' 10, Lo = 2, Tn/Rn = 0.5, pu x diameter = 4 gives 6.075 + 1.92 = 7.995.
        ''' </summary>
        Public Function ReturnNailTc4max(ByRef MyPu As Double, ByRef Mo As Double, ByRef Lo As Double, ByRef Tn As Double, ByRef Rn As Double, ByRef Dfix As Double, ByRef MyI As ProjectInformation) As Double
            ''Mo = Lateral pressure.....Not including seismic loading or excess lateral pressures....unfactored lateral
            ''Tn = sgear load on single nail....only shear load.....factored axial load.....transverse.....see Soilnail.fx(mynode) formula for more info
            ''rn = axial capacity not including shear...this is the fixed grout section capacity
            '    'DETERMINES THE COMBINED SHEAR PLASTIC RESITENCE DUE TO GROUND DISPLACEMENT AND SHEAR CAPACITY OF THE BAR (Mc)******
            '    '******************************************************************************************************************
            ReturnNailTc4max = 1.62 * (Mo / Lo) * Max(1 - (Tn / Rn) ^ 2, 0) + 0.24 * MyPu * Dfix * MyI.ConvDX * Lo
        End Function
        ''' <summary>
        ''' Limit-analysis shear sqrt(2 x pu x Mo x diameter) scaled by sqrt(1 - (Tn/Rn)^2), clamped
        ''' at zero; any exception returns zero. Example: pu x diameter = 4 and Mo = 8 give 8, then
        ''' 6.93 at Tn/Rn = 0.5.
        ''' </summary>
        Public Function ReturnNailTc2limitAnalysis(ByRef MyPu As Double, ByRef Mo As Double, ByRef Dfix As Double, ByRef Tn As Double, ByRef Rn As Double, ByRef MyI As ProjectInformation) As Double
            Try
                ReturnNailTc2limitAnalysis = Sqrt(2 * MyPu * Mo * Dfix * MyI.ConvDX) * Sqrt(Max(1 - (Tn / Rn) ^ 2, 0))
            Catch ex As Exception
                ReturnNailTc2limitAnalysis = 0
            End Try
        End Function
        ''' <summary>
        ''' C2 is the soil-only limit from ReturnNailTc0max; the arguments are reordered to match
        ''' that function.
        ''' </summary>
        Public Function CriterionC2(ByRef Dfix As Double, ByRef Lo As Double, ByRef MyPu As Double, ByRef MyI As ProjectInformation) As Double
            CriterionC2 = ReturnNailTc0max(MyPu, Lo, Dfix, MyI)
        End Function
        ''' <summary>
        ''' A negative Rn returns zero; otherwise the Max clamp gives zero once Tn exceeds Rn.
        ''' </summary>
        Public Function CriterionC3(ByRef Tn As Double, ByRef Rn As Double, ByRef Rc As Double) As Double
            CriterionC3 = 0
            If Rn >= 0 Then
                CriterionC3 = Rc * Sqrt(Max(1 - (Tn / Rn) ^ 2, 0))
            End If
        End Function
        ''' <summary>
        ''' C4 is the smaller of the bending-only shear and the combined bending-plus-soil shear.
        ''' </summary>
        Public Function CriterionC4(ByRef MyPu As Double, ByRef MyPo As Double, ByRef Mo As Double, ByRef Dfix As Double, ByRef Lo As Double, ByRef Tn As Double, ByRef Rn As Double, ByRef MyI As ProjectInformation) As Double
            Dim TC0 As Double = ReturnNailTco(Mo, Lo, Tn, Rn)
            CriterionC4 = ReturnNailTc4max(MyPu, Mo, Lo, Tn, Rn, Dfix, MyI)
            CriterionC4 = Min(TC0, CriterionC4)
        End Function
        ''' <summary>
        ''' Sets the internal or external analysis flag on every nail in the array; ReturnNailCapTN
        ''' reads it as ExamineInternal.
        ''' </summary>
        Public Sub ApplyExternalInternalAnalyis(ByRef SL() As SoilNail, ByVal UseInternalB As Boolean)
            Dim i As Integer
            For i = 0 To SL.GetUpperBound(0)
                SL(i).ExamineInternal = UseInternalB
            Next i
        End Sub
        ''' <summary>
        ''' Sets the shear-inclusion flag on every nail in the array.
        ''' </summary>
        Public Sub ApplyShearOption(ByRef SL() As SoilNail, ByVal UseShearB As Boolean)
            Dim i As Integer
            For i = 0 To SL.GetUpperBound(0)
                SL(i).IncludeShear = UseShearB
            Next i
        End Sub
        ''' <summary>
        ''' Marks every nail active or inactive for stage iST only; other stages keep their flags.
        ''' </summary>
        Public Sub ApplyActivate(ByRef SL() As SoilNail, ByVal iST As Integer, ByVal IsACtB As Boolean)
            Dim i As Integer
            For i = 0 To SL.GetUpperBound(0)
                SL(i).IsActive(iST) = IsACtB
            Next i
        End Sub
        ''' <summary>
        ''' Returns the bar moment of inertia, using the stored Ixx or, when it is zero, Nstrands
        ''' solid circles of diameter Dstrand; corrosion scales it by the fourth power of the
        ''' reduced diameter ratio.
        ''' </summary>
        Public Function ReturnNailIxx(ByRef TB As Tieback, ByRef tLoss As Double) As Double
            ReturnNailIxx = TB.Ixx
            Dim Dhere As Double = TB.Dstrand
            If TB.Ixx = 0 Then ReturnNailIxx = Pi * Dhere ^ 4 / 64 * TB.Nstrands
            ' Corrosion removes tLoss from each side, so the diameter drops by twice tLoss and is
            ' clamped at zero. Example: Dstrand = 25, tLoss = 2.5 gives 20 and a factor of 0.8^4 =
            ' 0.4096, applied even to a stored Ixx.
            If tLoss > 0 Then
                Dim Dnew As Double = Max(Dhere - 2 * tLoss, 0)
                Dim IxxNew As Double
                Dim Ixxorig As Double = (Pi * Dhere ^ 4 / 64 * TB.Nstrands)
                IxxNew = (Pi * Dnew ^ 4 / 64 * TB.Nstrands)
                ' With zero diameter or zero strands the base inertia is zero, and the result is
                ' set to zero instead of dividing.
                If Ixxorig > 0 Then
                    ReturnNailIxx = (ReturnNailIxx * IxxNew / Ixxorig)
                Else
                    ReturnNailIxx = 0
                End If
            End If
        End Function
        ''' <summary>
        ''' Section modulus with the same rules as ReturnNailIxx, scaled by the cube of the diameter
        ''' ratio. Example: 25 reduced to 20 gives 0.8^3 = 0.512.
        ''' </summary>
        Public Function ReturnNailSxx(ByRef TB As Tieback, ByRef tLoss As Double) As Double
            ReturnNailSxx = TB.Sxx
            Dim Dhere As Double = TB.Dstrand
            If TB.Sxx = 0 Then ReturnNailSxx = Pi * Dhere ^ 3 / 32 * TB.Nstrands
            If tLoss > 0 Then
                Dim Dnew As Double = Max(Dhere - 2 * tLoss, 0)
                Dim SxxNew As Double
                Dim Sxxorig As Double = Pi * Dhere ^ 3 / 32 * TB.Nstrands
                SxxNew = (Pi * Dnew ^ 3 / 32 * TB.Nstrands)
                If Sxxorig > 0 Then
                    ReturnNailSxx = ReturnNailSxx * SxxNew / Sxxorig
                Else
                    ReturnNailSxx = 0
                End If
            End If
        End Function
        Public Function CalcTransferLength(ByRef Ixx1 As Double, ByRef MyKs As Double, ByRef E1 As Double, ByRef D As Double, ByRef MyI As ProjectInformation) As Double
            Dim Asolid As Double = D * MyI.ConvDX
            Dim MyE As Double
            Dim MyIxx As Double
            MyE = E1 * MyI.ConvE
            MyIxx = Ixx1 * MyI.ConvDX ^ 4
            CalcTransferLength = ((4 * MyE * MyIxx) / (MyKs * Asolid)) ^ (0.25)
        End Function
        ''' <summary>
        ''' Moment capacity is section modulus times the given stress, with the section modulus
        ''' converted by ConvDX cubed and the stress by ConvE.
        ''' </summary>
        Public Function ReturnMcap(ByRef MySxx As Double, ByRef MyFy As Double, ByRef MyI As ProjectInformation) As Double
            'bar
            ReturnMcap = MySxx * MyFy * MyI.ConvDX ^ 3 * MyI.ConvE
        End Function

        ''' <summary>
        ''' Returns corroded thickness for stage MyN: zero when loss is off, converted from CapLoss
        ''' in percentage mode, or taken directly from Tcorroded otherwise.
        ''' </summary>
        Public Function ReturnTloss(ByRef MyN As Integer, ByRef TB As Tieback) As Double
            ReturnTloss = 0
            'THIS LOGIC SEPATES A MESSUARMENT FROM CURRENT TIME EVALUATION BASED ON CORROSION BY MEASURING STARTING FROM CURRENT TIME
            If UseCapacityLoss(MyN) = True Then
                If UsePercentageLoss = True Then
                    ReturnTloss = ReturnTlossFromPercentage(TB, CapLoss(MyN))
                Else
                    ReturnTloss = Tcorroded(MyN)
                End If
            End If
        End Function
        ''' <summary>
        ''' Reduces a force by the stage's loss percentage, converting a corroded thickness to a
        ''' percentage first when not in percentage mode. Example: 20 percent on 150 gives 120.
        ''' </summary>
        Public Function CapacityWithLoss(ByRef MyN As Integer, ByRef TB As Tieback, ByRef FULTstr As Double) As Double
            CapacityWithLoss = 0
            If UsePercentageLoss = False Then
                'MUST DO CONVERSION TO PERCENTRAGE
                CapacityWithLoss = CalculatePercentageLoss(TB, Tcorroded(MyN))
            Else
                CapacityWithLoss = CapLoss(MyN)
            End If
            CapacityWithLoss = FULTstr * (1 - CapacityWithLoss / 100)
        End Function
        ''' <summary>
        ''' Converts an area-loss percentage to a thickness by comparing equivalent circle diameters
        ''' of one strand's Afree share before and after loss. Example: 36 percent leaves 0.64 of
        ''' the area, so the diameter falls to 0.8 of it; from 25 the thickness is 0.5 x 5 = 2.5.
        ''' </summary>
        Public Function ReturnTlossFromPercentage(ByRef TB As Tieback, ByRef PercentageLoss1 As Double) As Double
            Dim A1, A2, X2, X1 As Double
            A1 = TB.Afree / TB.Nstrands
            X1 = Sqrt(4 * A1 / Pi)
            A2 = A1 * (1 - PercentageLoss1 / 100)
            ' Losses above 100 percent are clamped to zero remaining area, so the thickness never
            ' exceeds half the original diameter.
            A2 = Max(A2, 0)
            X2 = Sqrt(4 * A2 / Pi)
            ReturnTlossFromPercentage = 0.5 * (X1 - X2)

        End Function
        ''' <summary>
        ''' Inverse of ReturnTlossFromPercentage, but based on Dstrand rather than Afree; the two
        ''' round-trip only when Afree / Nstrands equals the circle area of Dstrand. Example:
        ''' Dstrand 25 and tLoss 2.5 give 20, area ratio 0.64, so 36 percent.
        ''' </summary>
        Public Function CalculatePercentageLoss(ByRef TB As Tieback, ByRef tLoss As Double) As Double
            Dim D1 As Double = TB.Dstrand
            Dim D2 As Double = D1 - 2 * tLoss
            Dim A2 As Double
            D2 = Max(0, D2)
            Dim A1 As Double = D1 ^ 2
            A2 = D2 ^ 2
            ' A zero diameter skips the division and returns the default of zero percent.
            If A1 = 0 Then
            Else
                CalculatePercentageLoss = A2 / A1
                CalculatePercentageLoss = (1 - CalculatePercentageLoss) * 100
            End If
        End Function
    End Class

End Module
