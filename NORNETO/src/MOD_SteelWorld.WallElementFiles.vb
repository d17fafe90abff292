Imports NORNETO.MOD_SteelCodes
Imports NORNETO.MOD_Materials
Imports NORNETO.MOD_SoilLayers
Imports NORNETO.MOD_DesignSections
Imports NORNETO.MODprojectInfo

Partial Module MOD_SteelWorld
    Partial Public Class SteelWorld
        ''' <summary>
        ''' Describes wall as an element with 2 position nodes on each Elevation
        ''' </summary>
        ''' <param name="Wdesignation">Name of wall, used in the element name</param>
        ''' <remarks>All interface loads are entered as independent concentrated loads for each position
        ''' node.</remarks>
        Public Function PassWallActionStageToOneElement(ByRef Wdesignation As String, ByRef iST As Integer, ByRef W As Wall, ByRef UseMultiplierB As Boolean, ByRef Multiplier As Double) As String
            Dim StageLength, MySt, N, NMAX, i As Integer
            Dim P(), V(), M(), D(), Vel(), Mel(), El() As Double
            Dim Eofset As Object = 0.001 'Force each IJ pair to be within tolerance of Active each referring to same elevation 
            Dim TempS As String
            Dim ActionS As String
            Dim MultiplierT As Double

            ' The node count comes from the first dimension of W.M, so P, VI, VJ and EL must have
            ' at least as many nodes.
            NMAX = W.M.GetUpperBound(0) 'Highest index
            StageLength = NMAX * 2 + 1
            MySt = 0
            ReDim Preserve P(StageLength)
            ReDim Preserve V(StageLength)
            ReDim Preserve M(StageLength)
            ReDim Preserve D(StageLength)
            ReDim Preserve Vel(StageLength)
            ReDim Preserve Mel(StageLength)
            ReDim Preserve El(StageLength)

            MultiplierT = 1
            ' The multiplier scales P, M and V alike. The header line records it only when it is
            ' applied.
            If UseMultiplierB = True Then MultiplierT = Multiplier

            MySt = iST
            TempS = TempS & "****************************************" & vbCrLf

            If UseMultiplierB = True Then
                TempS = TempS & "* USER IS MULTIPLYING RESULTS BY M= " & Multiplier & vbCrLf
            End If

            TempS = TempS & "* STAGE " & iST & " WALL LOADS, Wall:" & Wdesignation & vbCrLf
            TempS = TempS & "* TWO POSITION NODES ADDED PER NODE ELEVATION, ON I & J NODES" & vbCrLf
            For N = 0 To NMAX - 1
                P(N * 2) = W.P(N, iST) * MultiplierT
                M(N * 2) = W.M(N, iST) * MultiplierT
                ' VI and VJ differ so that a shear jump at a node is carried by the two close
                ' positions. P and M are the same on both sides.
                V(N * 2) = W.VI(N, iST) * MultiplierT
                El(N * 2) = Math.Max(Math.Round(W.EL(0) - W.EL(N), 3) - Eofset, 0)
                ' A moment that rounds to zero is written as 0.001. The last node, below, keeps
                ' its value unchanged.
                If Math.Round(M(N * 2), 3) = 0 Then M(N * 2) = 0.001
                P(N * 2 + 1) = W.P(N, iST) * MultiplierT
                M(N * 2 + 1) = W.M(N, iST) * MultiplierT
                V(N * 2 + 1) = W.VJ(N, iST) * MultiplierT
                El(N * 2 + 1) = Math.Round(W.EL(0) - W.EL(N), 3) + Eofset
                If Math.Round(M(N * 2 + 1), 3) = 0 Then M(N * 2 + 1) = 0.001
            Next N
            N = NMAX

            P(N * 2) = W.P(N, iST) * MultiplierT
            M(N * 2) = W.M(N, iST) * MultiplierT
            V(N * 2) = W.VI(N, iST) * MultiplierT
            El(N * 2) = Math.Round(W.EL(0) - W.EL(N), 3) - Eofset

            P(N * 2 + 1) = W.P(N, iST) * MultiplierT
            M(N * 2 + 1) = W.M(N, iST) * MultiplierT
            V(N * 2 + 1) = W.VJ(N, iST) * MultiplierT
            El(N * 2 + 1) = Math.Round(W.EL(0) - W.EL(N), 3)

            ' The element name is the designation plus the stage, so wall A at stage 3 gives A_3.
            Dim MyEle As String = Wdesignation & "_" & CStr(iST)
            ActionS = SetElementAction(MyEle, 1, 1, P, V, D, Vel, M, Mel, El)
            TempS = TempS & ActionS

            TempS = TempS & "******* END STAGE " & CStr(iST) & " for Wall " & Wdesignation & vbCrLf
            TempS = TempS & "******************************************" & vbCrLf & vbCrLf

            Return TempS
        End Function

        Public Function SetOneWallOneElementSteelWorldFile(ByRef DS As DesignSection, ByRef DS_Index As Integer,
                                              ByRef iW As Integer, ByRef tempFile As String,
                                              ByVal WallBasicDes As String, ByVal MatS As String(),
                                              ByRef MSTL() As StructuralMaterial, ByVal SteelCodeIndex As String,
                                              ByVal Jobname As String) As String

            'Each Wall at any stage described as single generic element

            Dim Intro1 As String = "*** STEEL MEMBER ANALYSIS FOR WALL " & iW _
                              & " OF DESIGN SECTION No:" & DS_Index & ", Name:" & DS.Name & vbCrLf
            Intro1 = Intro1 & "DEFAULT TRACTION=1" & vbCrLf      'ensure tension +
            Intro1 = Intro1 & "FILE ACTIONS=" & Jobname & ".ACT" & vbCrLf
            ' The order is: material, section and support blocks for every stage, then INCLUDE of
            ' all stages, the optional gamma override, and finally CHECK, which refers to the
            ' ALL_STAGES group.
            Dim ATT As String = PassWallToSteelWorldOneElement(DS, iW, WallBasicDes, MatS, MSTL, SteelCodes(SteelCodeIndex))
            Intro1 = Intro1 & ATT

            'Include all load combinations
            ATT = SetINCLUDE("ALL_STAGES", 1, 1, 1, 0, 0, 0)
            Intro1 = Intro1 & ATT

            ' Custom partial factors are written only when the steel code requests them.
            If SteelCodes(SteelCodeIndex).UseCustomGammaForSTLW = True Then
                Intro1 = Intro1 & vbCrLf
                Intro1 = Intro1 & "* Specify custom GammaM0, GammaM1, GammaM2 for consistency with  " _
                                   & SteelCodes(SteelCodeIndex).Name & vbCrLf
                Intro1 = Intro1 & "  EC3 gammaM0=" & SteelCodes(SteelCodeIndex).GammaM0 & " gammaM1=" _
                & SteelCodes(SteelCodeIndex).GammaM1 & " gammaM2=" & SteelCodes(SteelCodeIndex).GammaM2 _
                & vbCrLf
                Intro1 = Intro1 & vbCrLf
            End If

            'CHECK STEEL MEMBER FOR EACH LOAD COMBINATION
            Dim SteelCodeString As String
            Dim bCheckService As Boolean
            Dim bSheetPile As Boolean = False
            ' WallType 1 is treated as a sheet pile and selects the sheet-pile code string.
            If DS.MyWall(iW).WallType = 1 Then bSheetPile = True
            SteelCodeString = SetSteelCodeString(DS.MySteelCode, bCheckService, bSheetPile)
            ATT = SetCHECK(Jobname, SteelCodeString, "ALL_STAGES")
            Intro1 = Intro1 & ATT

            Return Intro1

        End Function

        ' EXPORTS ACT file for one element, one stage for ONE Wall (Wall %W) for All Stages for Specified Allstages design SectionI
        ' Does not capture Active multiplier
        Public Function PassWallToSteelWorldOneElement(ByRef DS As DesignSection, ByRef iW As Integer, ByRef DES As String,
ByRef matS() As String, ByRef MSTL() As StructuralMaterial, ByRef MyC As Steel_Code) As String

            Dim iWall As Integer 'Index of wall
            Dim NMAXW As Integer
            NMAXW = DS.MyWall.GetUpperBound(0)
            iWall = iW
            Dim i, N As Integer      'Nodes address along wall (from top =0)
            Dim TS As String
            Dim v As Boolean   'Wall uses steel, U length
            Dim PercentOfLength As Double
            Dim B As String
            Dim Wn(NMAXW) As String

            If DS.ProjectInfo.UnitSystem = 1 Then
                ' Unit system 1 always writes kip as the force unit, ignoring UnitF.
                TS = TS & "UNITS l=" & DS.ProjectInfo.UnitL & " F= kip" & vbCrLf
            Else
                TS = TS & "UNITS l=" & DS.ProjectInfo.UnitL & " F=" & DS.ProjectInfo.UnitF & vbCrLf
            End If
            TS = TS & vbCrLf

            TS = TS & "****** SET STRUCTURAL STEEL MATERIALS **** " & vbCrLf
            B = SetSteelMaterials(MSTL, matS, DS.ProjectInfo, True)
            TS = TS & B & vbCrLf & vbCrLf

            TS = TS & "***************************************" & vbCrLf
            TS = TS & "**** SET WALL SHAPE" & vbCrLf

            v = WallUsesSteel(DS.MyWall(iWall), PercentOfLength, B)

            If v = True Then
                ' WallType 1 is labelled a sheet pile and any other type a steel beam.
                If DS.MyWall(iWall).WallType <> 1 Then
                    TS = TS & "* WALL & " & iWall & ", DESIGNATION, STEEL BEAM " & DS.MyWall(iWall).Beam.DES & vbCrLf
                Else
                    TS = TS & "* WALL & " & iWall & ", DESIGNATION, SHEET PILE " & DS.MyWall(iWall).Sheet.Designation & vbCrLf
                End If

                'Set cross section
                Wn(iWall) = "WLSEC" & iWall
                B = SetWallSection(Wn(iWall), DS.MyWall(iWall), DS.ProjectInfo)
                TS = TS & B
            End If  'Wall uses steel

            TS = TS & "****** END WALL SHAPE ***** " & vbCrLf & vbCrLf

            If v = True Then 'If Wall uses steel, then proceed
                TS = TS & " * DESIGN SECTION " & DS.Name & ", Wall " & iWall & " Data" & vbCrLf

                ' Stage blocks are written only for walls that use steel. Otherwise a single
                ' comment line is the whole output.
                For i = 0 To DS.Stages.GetUpperBound(0)
                    TS = TS & "******************************************************" & vbCrLf
                    TS = TS & "*** START STAGE: " & i & vbCrLf
                    ' The material is picked by the wall's SteelMatIndex, so matS must have an
                    ' entry at that index.
                    B = PassWallToSteelWorldOneElementOneStage(DS, iWall, i, DES, Wn(iWall),
                                                          matS(DS.MyWall(iWall).SteelMatIndex), MyC)

                    TS = TS & B
                    TS = TS & "**** END STAGE " & i & "****************************" & vbCrLf
                    TS = TS & "******************************************************" & vbCrLf & vbCrLf
                Next i
            Else
                TS = TS & " * DESIGN SECTION " & DS.Name & ", Wall " & iWall & " does not use a steel member." & vbCrLf
            End If 'If Wall uses steel, then proceed

            Return TS


        End Function

        'EXPORTS Element and Supports for a wall
        ' EXPORTS ACT file for one element, one stage for ONE Wall (Wall %W) for Stage MyN for Specified design Section
        'Does not handle Active multiplier
        Public Function PassWallToSteelWorldOneElementOneStage(ByRef DS As DesignSection, ByRef iW As Integer, ByRef MyN As Integer,
ByRef DES As String, ByRef SHAPENAME As String, ByRef MAT As String, ByRef MyC As Steel_Code) As String

            Dim TS, MyEL As String
            Dim i, NMAXW As Integer      'Nodes address along wall (from top =0)
            Dim v As Boolean   'Wall uses steel, U length
            Dim PercentOfLength As Double
            Dim B As String = "H"
            Dim SN As String
            Dim LmaxUnbraced As Double 'Max possible unbraced length of an element

            'STILL IN BETA

            v = False
            Dim bCheckService As Boolean = False
            Dim S As String = SHAPENAME
            Dim UnbraceFactor As Double = 1 'This factor (between 0 and 1) determines how much
            'of the full unsupporte doma length shall be used in limiting the seepage of the 
            'wall element.  Generally conservative to take UnbraceFactor=1 but less conservative
            'to use smaller value (such as 0.5) to model the local yielding=lateral buckling of an element

            'Determine if Wall Uses steel
            v = WallUsesSteel(DS.MyWall(iW), PercentOfLength, B)

            Dim ELsup() As Double 'Elevation of each actual or virtual support
            Dim PosSup() As Double 'Position of each support measured down from top of element
            Dim SupType() As Integer 'Support type: actual support index, or -1, -2, -3 for excavation, wall bottom, wall top
            Dim ELTO() As Double 'Elevation above which to add support
            Dim ELBO() As Double 'Elevation below which to add support
            Dim WidthI() As Double 'Width of wall element at each support
            Dim BetaX() As Double
            Dim BCODEX() As String
            Dim BcodeDescription() As String

            If v = False Then
            Else
                Dim BetaY(NMAXW) As Double
                Dim BetaT(NMAXW) As Double

                'Expecting un-braced length, etc
                'Historically may have set to zero in expectation all information referring to present stage. 
                'Not yet tested here.
                If iW = 0 Then
                    ' Wall 0 reads stage geometry from Stages and wall 1 from StagesR. ELsup,
                    ' PosSup, SupType, BCODEX, BetaX and BcodeDescription are filled only through
                    ' these calls.
                    WallUnbracedLengths(MyN, DS.MyWall(iW), DS.Stages(MyN), DS.Supports, ELTO, ELBO, WidthI, PercentOfLength,
                                       UnbraceFactor, iW, ELsup, PosSup, SupType, BCODEX, BetaX,
                                       BetaY, BetaT, BcodeDescription)
                ElseIf iW = 1 Then
                    WallUnbracedLengths(MyN, DS.MyWall(iW), DS.StagesR(MyN), DS.Supports, ELTO, ELBO, WidthI, PercentOfLength,
                                       UnbraceFactor, iW, ELsup, PosSup, SupType, BCODEX, BetaX,
                                       BetaY, BetaT, BcodeDescription)
                End If

                ' From here on, NMAXW is the last support index, not a wall count.
                NMAXW = ELsup.GetUpperBound(0)

                Dim ELEV(NMAXW) As Double
                ''Check betas  and format them
                For i = 0 To NMAXW
                    ' Betas are rounded to three decimals before the minimum check, so the check
                    ' sees the values that are written.
                    BetaX(i) = Math.Round(BetaX(i), 3)
                    BetaY(i) = Math.Round(BetaY(i), 3)
                    BetaT(i) = Math.Round(BetaT(i), 3)
                Next i
                Call CheckMinSteelCodeBeta(MyC, BetaX, BetaY, BetaT, BcodeDescription)

                SN = SN & "* DEFINE STEEL WALL ELEMENTS FOR: " & vbCrLf
                SN = SN & "* DESIGN SECTION: " & DS.Name & ", STAGE: " & MyN & ", WALL: " & iW _
                         & "= " & DS.MyWall(iW).Name & vbCrLf
                SN = SN & "*    initial unbraced lengths for Y and T are set to value beneath excavation LbSubgrade=" _
                          & UnbraceFactor & " (" & DS.ProjectInfo.UnitL & ")" & vbCrLf
                MyEL = DES & iW & "_" & MyN
                TS = TS & SN

                'Add steel for all elevations all the way to pile base
                TS = TS & SetElement(MyEL, S, MAT, False, DS.MyWall(iW).EL(0) - DS.MyWall(iW).EL(DS.MyWall(iW).EL.GetUpperBound(0)), 1, BetaX(0),
                                     UnbraceFactor, UnbraceFactor, NMAXW + 1, NMAXW + 1, NMAXW + 1)

                TS = TS & "***** END ELEMENT DEFINITION" & vbCrLf & vbCrLf
                TS = TS & "************************************************************" & vbCrLf
                TS = TS & "******* ADD ACTUAL & VIRTUAL SUPPORTS FOR WALL ELEMENT, X DIRECTION (MOMENT ABOUT STRONG AXIS), STAGE " & MyN & vbCrLf
                TS = TS & "*Note: First describe calculations for unbraced Lx, Ly, Lt and BetaX, BetaY, BetaT " & vbCrLf


                ''Place each virtual and actual support in steelworld model of element
                For i = 0 To NMAXW
                    'Describe bracing for one virtual or actual support
                    SN = GetVirtualSupportString(SupType(i), ELsup(i), DS.ProjectInfo)
                    'Add line describing each virtual or actual support
                    TS = TS & SN

                    TS = TS & BcodeDescription(i)

                    ' Support numbers are 1-based and positions are rounded to five decimals. Only
                    ' the X direction uses the per-support code and prints the bracing
                    ' description. Y and T use SUPP.
                    SN = SetSupportCommand(MyEL, i + 1, "X", Math.Round(PosSup(i), 5), False, BCODEX(i), BetaX(i))

                    TS = TS & SN & vbCrLf

                Next i


                TS = TS & "*******END ACTUAL & VIRTUAL SUPPORTS FOR WALL ELEMENT, X DIRECTION (y for EC3) (MOMENT ABOUT STRONG AXIS), STAGE " & MyN & vbCrLf + vbCrLf

                TS = TS & "************************************************************" & vbCrLf
                TS = TS & "******* ADD ACTUAL & VIRTUAL SUPPORTS FOR WALL ELEMENT, Y DIRECTION (z for EC3) (MOMENT ABOUT WEAK AXIS -OUT-OF-PLANE), STAGE " & MyN & vbCrLf

                'Place each virtual and actual support in steelworld model of element


                For i = 0 To NMAXW
                    'Describe bracing for one virtual or actual support
                    SN = GetVirtualSupportString(SupType(i), ELsup(i), DS.ProjectInfo)

                    'Add line describing each virtual or actual support
                    TS = TS & SN

                    SN = SetSupportCommand(MyEL, i + 1, "Y", Math.Round(PosSup(i), 5), False, "SUPP", BetaY(i))
                    TS = TS & SN & vbCrLf
                Next i

                'Do not do special Y thing here, just include everything with Y =-out

                TS = TS & "*******END ACTUAL & VIRTUAL SUPPORTS FOR WALL ELEMENT, Y DIRECTION (MOMENT ABOUT WEAK AXIS), STAGE " & MyN & vbCrLf + vbCrLf

                TS = TS & "************************************************************" & vbCrLf
                TS = TS & "******* ADD ACTUAL & VIRTUAL SUPPORTS FOR WALL ELEMENT, FOR TORSION, STAGE " & MyN & vbCrLf

                'Place each virtual and actual support in steelworld model of element
                For i = 0 To NMAXW
                    'Describe bracing for one virtual or actual support
                    SN = GetVirtualSupportString(SupType(i), ELsup(i), DS.ProjectInfo)

                    'Add line describing each virtual or actual support
                    TS = TS & SN

                    SN = SetSupportCommand(MyEL, i + 1, "T", Math.Round(PosSup(i), 5), False, "SUPP", BetaT(i))
                    TS = TS & SN & vbCrLf
                    SN = ""
                Next i
                TS = TS & "*WARNING: BUCKLING BELOW EXCAVATION IS NOT CONSIDERED" & vbCrLf


                TS = TS & "*******END ACTUAL & VIRTUAL SUPPORTS FOR WALL ELEMENT, TORSION, STAGE " & MyN & vbCrLf + vbCrLf
            End If

            Return TS
        End Function

        ''' <summary>
        ''' Returns string for WallElement Support Command
        ''' </summary>
        ''' <param name="ELEM">Element name</param>
        ''' <param name="No">Support Number</param>
        ''' <param name="DIR">Support direction: X, Y or T</param>
        ''' <param name="POS">Elevation measured Down from Top of Element</param>
        ''' <param name="PERCENTAGE">Y if support is a percent of length</param>
        Public Function SetSupportCommand(ByRef ELEM As String, ByVal No As Integer, ByVal DIR As String, ByVal POS As Double,
                            ByVal PERCENTAGE As Boolean, ByVal BCODE As String, ByVal BETA As Double)
            Dim S As String
            Dim PERC As String

            PERC = "N"
            If PERCENTAGE = True Then PERC = "Y"
            ' Every field ends with a comma except BETA, which must stay last.
            S = "SUPPORT ELEM = " & ELEM & "," & vbCrLf
            S = S & vbTab & "NUMBER = " & No & "," & vbCrLf
            S = S & vbTab & "DIRECTION = " & DIR & "," & vbCrLf
            S = S & vbTab & "POSITION = " & POS & "," & vbCrLf
            S = S & vbTab & "PERCENTAGE = " & PERC & "," & vbCrLf
            S = S & vbTab & "BCODE = " & BCODE & "," & vbCrLf
            S = S & "            BETA = " & BETA & vbCrLf
            Return S
        End Function

        Public Function GetVirtualSupportString(ByRef VspType1 As Integer, ByVal ELsp As Double, ByRef MyI As ProjectInformation) As String
            Dim VspS As String

            ' Non-negative values are actual support indices. -1, -2 and -3 mark the excavation
            ' bottom, the wall bottom and the wall top. Any other negative value returns Nothing,
            ' which adds no text when concatenated.
            If VspType1 >= 0 Then
                Try
                    VspS = "*Actual support (anchor, strut, etc) " & VspType1 & ", at Elevation " & Math.Round(ELsp, 3) & "(" & MyI.UnitL & ")" & vbCrLf
                Catch ex As Exception

                End Try
            Else
                Select Case VspType1
                    Case -1
                        VspS = "*Bottom of excavation, at Elevation " & Math.Round(ELsp, 3) & "(" & MyI.UnitL & ")" & vbCrLf
                    Case -2
                        VspS = "*Bottom of wall, at Elevation " & Math.Round(ELsp, 3) & "(" & MyI.UnitL & ")" & vbCrLf
                    Case -3
                        VspS = "*Top of wall, at Elevation " & Math.Round(ELsp, 3) & "(" & MyI.UnitL & ")" & vbCrLf
                        ' Only the note is written here. The unbraced length itself comes from the
                        ' position and beta given to SetSupportCommand.
                        VspS = VspS & "* Unbraced length in X direction set to length x 2" & vbCrLf
                End Select
            End If
            Return VspS
        End Function

        ''' <summary>
        ''' Reads the bottom portion of a file containing One element, all stage results (from steelworld)
        ''' </summary>
        Public Sub ReadRatioResults_WallOneElementAllStages(ByRef MyW As Wall, ByRef TS() As String, ByRef MyU As Integer, ByRef ST() As Stage,
                                           ByRef OptionDoNotAllowZeroCapM As Boolean)

            Dim ZoneRatioV As Double 'Shear ratio of a zone (beams only)

            'Needed for General Converted results from SteelCode to ModMain units (l, f or m, kN)
            Dim ToModMain As UnitConversion
            ToModMain.M = 1
            ToModMain.L = 1
            ToModMain.F = 1

            'If MyU is steelworld units, determine if result unit converter to modmain units
            If MyU <> 2 Then ToModMain = DetermineUnitConvertor(UnitConvert(1), UnitConvert(MyU - 1))

            Dim iST As Integer  'Current line of TS()
            Dim NMAXS As Integer      ' Max index of TS()
            NMAXS = TS.GetUpperBound(0)
            Dim i_TS As Integer
            Dim iElem As Integer
            Dim i_EndCheck As Integer 'i_TS of ENDCHECK line
            Dim N1 As Integer
            Dim iSpace As Integer 'Position of first space in a line
            Dim ZoneStart, ZoneEnd As Double 'Zone limits measured from top of wall
            Dim M1Low, M1Mid, M1Up, P1Low, P1Mid, P1Up As Double
            Dim W1, BasePlaneM As Double
            Dim M2Low, M2Mid, M2Up, P2Low, P2Mid, P2Up As Double
            Dim W2, BasePlaneV As Double
            Dim RATIO, RATIO2, RATIO3, RATIO4 As Double
            Dim Eltext As Double
            Dim MultX As Double
            Dim TS_NumB As String  'Text string number buffer
            Dim Son1 As Integer 'SONPERS index
            Dim ZoneRatio, BasePlaneYFace As Double
            Dim Skip_Rec As Integer

            'Calculate what is necessary for each stage of analysis
            Skip_Rec = 3
            ' This is the line count of one zone record in the tail. Beams have a shear-ratio line
            ' after each RATIO2 line and sheet piles do not.
            If MyW.WallType = 1 Then Skip_Rec = 2
            Son1 = -1 'SONPERS index
            Dim PrevMult As Double 'Last non-zero capacity moment
            ' Each HEAD line starts a stage block. Lines between blocks are skipped.
            For iST = 0 To NMAXS
                If TS(iST) = "HEAD" Then
                    Son1 = Son1 + 1

                    PrevMult = 0
                    ' Five header lines follow HEAD. Son1 counts HEAD blocks, so the block order
                    ' in the file must match the stage order of the MyW arrays.
                    iST = iST + 5

                    i_TS = iST        'track TS()
                    For iElem = 0 To MyW.Nd             'element addressing
                        BasePlaneM = 0
                        BasePlaneV = 0

                        'First record of element
                        i_TS = i_TS + 1
                        ' Each element has two records of five lines: the data line, the
                        ' base-plane line two below it, then the moment and shear ratio lines.
                        ' Data lines must be at least 80 characters, since Substring throws on a
                        ' shorter line. A zero in columns 16 to 23 skips the stress values, but
                        ' the five-line step is still taken, so later elements stay aligned.
                        TS_NumB = TS(i_TS).Substring(16, 8)
                        Eltext = CDbl(TS_NumB)
                        If Eltext = 0 Then
                            W1 = 0
                            BasePlaneM = 0
                        Else
                            TS_NumB = TS(i_TS).Substring(32, 8)
                            M1Low = CDbl(TS_NumB) 'Moment at lower node
                            TS_NumB = TS(i_TS).Substring(40, 8)
                            M1Mid = CDbl(TS_NumB) 'Moment at middle node
                            TS_NumB = TS(i_TS).Substring(48, 8)
                            M1Up = CDbl(TS_NumB) 'Moment at upper node
                            TS_NumB = TS(i_TS).Substring(56, 8)
                            P1Low = CDbl(TS_NumB) 'Lower Axial
                            TS_NumB = TS(i_TS).Substring(64, 8)
                            P1Mid = CDbl(TS_NumB) 'Middle Axial
                            TS_NumB = TS(i_TS).Substring(72, 8)
                            P1Up = CDbl(TS_NumB)
                            W1 = M1Low + M1Mid + M1Up
                            TS_NumB = TS(i_TS + 2).Substring(24, 8)
                            BasePlaneM = CDbl(TS_NumB)
                            TS_NumB = TS(i_TS + 2).Substring(40, 8)
                            ' This replaces the sum of the three moments above. The stored stress
                            ' check comes from column 40 of the line two below the data line.
                            W1 = CDbl(TS_NumB)
                        End If
                        i_TS = i_TS + 3
                        TS_NumB = TS(i_TS).Substring(28, 20)
                        RATIO = CDbl(TS_NumB)
                        ' Moment ratios are integers scaled by 1,000,000 and shear ratios by
                        ' 1,000. For example, 2500000 gives 2.5 and 1500 gives 1.5.
                        RATIO = RATIO / 1000000
                        i_TS = i_TS + 1
                        TS_NumB = TS(i_TS).Substring(28, 20)
                        RATIO2 = CDbl(TS_NumB)
                        RATIO2 = RATIO2 / 1000

                        'Second record of element
                        i_TS = i_TS + 1
                        TS_NumB = TS(i_TS).Substring(16, 8)
                        Eltext = CDbl(TS_NumB)
                        If Eltext = 0 Then
                            W2 = 0
                            BasePlaneV = 0
                        Else
                            TS_NumB = TS(i_TS).Substring(32, 8)
                            M2Low = CDbl(TS_NumB) 'Moment at lower node
                            TS_NumB = TS(i_TS).Substring(40, 8)
                            M2Mid = CDbl(TS_NumB) 'Moment at middle node
                            TS_NumB = TS(i_TS).Substring(48, 8)
                            M2Up = CDbl(TS_NumB) 'Moment at upper node
                            TS_NumB = TS(i_TS).Substring(56, 8)
                            P2Low = CDbl(TS_NumB) 'Lower Axial
                            TS_NumB = TS(i_TS).Substring(64, 8)
                            P2Mid = CDbl(TS_NumB) 'Middle Axial
                            TS_NumB = TS(i_TS).Substring(72, 8)
                            P2Up = CDbl(TS_NumB)
                            W2 = M2Low + M2Mid + M2Up
                            TS_NumB = TS(i_TS + 2).Substring(24, 8)
                            BasePlaneV = CDbl(TS_NumB)
                            TS_NumB = TS(i_TS + 2).Substring(40, 8)
                            W2 = CDbl(TS_NumB)
                        End If
                        i_TS = i_TS + 3
                        TS_NumB = TS(i_TS).Substring(28, 20)
                        RATIO3 = CDbl(TS_NumB)
                        RATIO3 = RATIO3 / 1000000
                        i_TS = i_TS + 1
                        TS_NumB = TS(i_TS).Substring(28, 20)
                        RATIO4 = CDbl(TS_NumB)
                        RATIO4 = RATIO4 / 1000

                        ' Inactive stages are still parsed so the line pointer moves past their
                        ' records, but nothing is stored for them.
                        If MyW.IsActive(Son1) = True Then 'Save all activated
                            ' The governing value is the smaller of the element's two records.
                            ' Left and right are kept identical.
                            MyW.MultL(iElem, Son1) = Math.Min(RATIO, RATIO3)
                            MyW.MultR(iElem, Son1) = MyW.MultL(iElem, Son1)
                            'Prevent weird results for theoretical max where Axial = 0 
                            'for sections with infinite capacity  due to lack of steel
                            If OptionDoNotAllowZeroCapM = True Then
                                'CAPM=0 then SET TO PREVIOUS NON-ZERO VALUE
                                If MyW.MultL(iElem, Son1) > 0 Then PrevMult = MyW.MultL(iElem, Son1)
                                ' PrevMult is updated before this test, so a zero takes the last
                                ' positive value from an earlier element in the same stage.
                                ' Leading zeros stay zero because PrevMult is reset at each HEAD.
                                If MyW.MultL(iElem, Son1) = 0 Then
                                    MyW.MultL(iElem, Son1) = PrevMult
                                    MyW.MultR(iElem, Son1) = PrevMult
                                End If
                            End If

                            'Shear 
                            MyW.VultL(iElem, Son1) = Math.Min(RATIO2, RATIO4)
                            MyW.VultR(iElem, Son1) = MyW.VultL(iElem, Son1)

                            MyW.StressCheck(iElem, Son1) = Math.Round(Math.Max(W1, W2), 3)

                            ' Negative base-plane values are stored as zero.
                            If (BasePlaneM > 0 Or BasePlaneV > 0) Then
                                MyW.StressCheckV(iElem, Son1) = Math.Max(BasePlaneM, BasePlaneV)
                            Else
                                MyW.StressCheckV(iElem, Son1) = 0
                            End If

                        End If 'Use result if part of current SONPERS

                    Next iElem

                    'FIND EACH ALLOWABLE RATIO (one or two, depending on beam or sheet pile) and STRESS
                    'and controlling position
                    iST = i_TS
                    For i_TS = iST + 1 To NMAXS
                        iSpace = TS(i_TS).IndexOf(" ")

                        If iSpace > 0 Then
                            TS_NumB = TS(i_TS).Substring(0, iSpace)
                            If TS_NumB.ToUpper = "ENDCHECK" Then
                                i_EndCheck = i_TS
                                Exit For
                            End If
                        End If
                    Next
                    ' Without ENDCHECK the routine returns here. The unit conversion and S scaling
                    ' below are then not applied to anything stored so far.
                    If i_TS > NMAXS Then Exit Sub 'ENDCHECK not found

                    ' This is the lower of the two ground surfaces at the wall: the last point of
                    ' the left surface and the first point of the right surface.
                    BasePlaneYFace = Math.Min(ST(Son1).SurfaceL(ST(Son1).SurfaceL.GetUpperBound(0)).Y, ST(Son1).SurfaceR(0).Y)

                    ' Zone records are read backwards from ENDCHECK in steps of Skip_Rec lines
                    ' until a line does not start with RATIO2.
                    For i_TS = i_EndCheck - Skip_Rec To Skip_Rec Step -Skip_Rec
                        iSpace = TS(i_TS).IndexOf(" ")
                        TS_NumB = TS(i_TS).Substring(0, iSpace)

                        If TS_NumB.ToUpper <> "RATIO2" Then
                            iST = iST + 1
                            Exit For
                        End If

                        TS_NumB = TS(i_TS).Substring(6, 10)
                        ZoneStart = CDbl(TS_NumB)
                        ' Zone limits are depths from the wall top, scaled by 1000 in the file, so
                        ' 2500 becomes 2.5 before unit conversion.
                        ZoneStart = ZoneStart / 1000
                        ZoneStart = ZoneStart * ToModMain.L
                        TS_NumB = TS(i_TS).Substring(16, 8)
                        ZoneEnd = CDbl(TS_NumB)
                        ZoneEnd = ZoneEnd / 1000
                        ZoneEnd = ZoneEnd * ToModMain.L
                        TS_NumB = TS(i_TS).Substring(24, 8)
                        ZoneRatio = CDbl(TS_NumB)

                        If MyW.WallType <> 1 Then
                            TS_NumB = TS(i_TS + 1).Substring(24, 8)
                            ZoneRatioV = CDbl(TS_NumB)
                        End If
                        If MyW.IsActive(Son1) = True Then 'Save all activated
                            For iElem = 0 To MyW.StressCheck.GetUpperBound(0)
                                ' A node is in the zone when its elevation lies in [Top - ZoneEnd,
                                ' Top - ZoneStart). With Top 10 and a zone from 2 to 4, that is
                                ' elevations from 6 up to but not including 8. Zone ratios can
                                ' only raise the stress check.
                                If MyW.EL(iElem) < MyW.Top - ZoneStart And MyW.EL(iElem) >= MyW.Top - ZoneEnd Then
                                    MyW.StressCheck(iElem, Son1) = Math.Max(MyW.StressCheck(iElem, Son1), ZoneRatio)
                                    ' For beams, nodes at or above the lower ground surface also
                                    ' take the zone shear ratio.
                                    If (MyW.EL(iElem) >= BasePlaneYFace) And MyW.WallType <> 1 Then
                                        MyW.StressCheck(iElem, Son1) = Math.Max(MyW.StressCheck(iElem, Son1), ZoneRatioV)
                                    End If
                                End If
                            Next iElem

                        End If
                    Next i_TS
                End If

                ' Reading stops once the last stage column of M is reached, so extra HEAD blocks
                ' are ignored.
                If Son1 = MyW.M.GetUpperBound(1) Then
                    Exit For
                End If

            Next iST 'On to next STAGE

            Try
                If MyU <> 2 Then
                    For Son1 = 0 To MyW.M.GetUpperBound(1)
                        If MyW.IsActive(Son1) = True Then

                            For N1 = 0 To MyW.Nd
                                ' Only active stages are converted, matching the stages filled
                                ' above. Moments take the M factor and shears the F factor.
                                MyW.MultL(N1, Son1) *= ToModMain.M 'Convert units if needed
                                MyW.MultR(N1, Son1) *= ToModMain.M 'Convert units if needed
                                MyW.VultL(N1, Son1) *= ToModMain.F 'Convert units if needed
                                MyW.VultR(N1, Son1) *= ToModMain.F 'Convert units if needed
                            Next N1
                        End If

                    Next Son1
                End If
                ' This runs after unit conversion. Shear values are multiplied by S as well as
                ' moments.
                If MyW.WallType = 1 And MyW.S <> 1 Then
                    'Convert from Linear to partition to linear wall presentation

                    MultX = MyW.S 'Multiply all moment by S (NOTE S IS CHANGED HERE NOT DIVIDED)
                    For Son1 = 0 To MyW.M.GetUpperBound(1)
                        If MyW.IsActive(Son1) = True Then

                            For N1 = 0 To MyW.Nd
                                MyW.MultL(N1, Son1) *= MultX
                                MyW.MultR(N1, Son1) *= MultX
                                MyW.VultL(N1, Son1) *= MultX
                                MyW.VultR(N1, Son1) *= MultX
                            Next N1
                        End If

                    Next Son1
                End If

            Catch ex As Exception

            End Try

        End Sub

    End Class 'Steelworld
End Module
