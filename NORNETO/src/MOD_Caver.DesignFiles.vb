Partial Module MOD_Caver
    Partial Public Class CaverConcrete

        ''' <summary>
        ''' Control file (.CIN) of the concrete section checker for the slab of support iSP: the
        ''' files block (Jobname.act / .ces / .rat), the slab section named SectionDes (SI units,
        ''' like the SIK action file written by PassSupportResultsToActFileOneStage), the
        ''' calculation command, one struttura entry for the load combination elements 1 to n of
        ''' that action file, and the code block. Shear reinforcement is included when the slab
        ''' has stirrups (Rv.Ast, Sh and Sv all positive), the case in which the ratio file is read
        ''' with shear records.
        ''' </summary>
        Public Function SetOneSupportCaverFile(ByRef DS As MOD_DesignSections.DesignSection, ByRef iSP As Integer, ByRef tempFile As String, ByRef SectionDes As String, ByRef CC As MOD_Concrete.ConcreteCode, ByRef Jobname As String, ByRef MySlabs() As MOD_Slabs.Slab, ByRef MCONC() As MOD_Materials.StructuralMaterial, ByRef MREB() As MOD_Materials.StructuralMaterial, ByVal IsCircularB As Boolean) As String
            ' The slab is found through the support's Index into MySlabs, and the section, stirrup
            ' data and material indexes all come from it. MyI supplies ConvDX for the shear area.
            Dim SL As MOD_Slabs.Slab = MySlabs(DS.Supports(iSP).Index)
            Dim MyI As MODprojectInfo.ProjectInformation = DS.ProjectInfo
            Dim IsRectB As Boolean = Not IsCircularB
            Dim Ashear As Double = 0.0
            Dim IsTiedB As Boolean = False
            Dim Line As String
            Dim temp As String

            ' The action, print and ratio files are named from Jobname alone, with no directory.
            ' Relative names like these resolve against the checker's working folder, so the files
            ' must be there.
            Line = "*----------------------------------------------------------------" & vbCrLf
            Line = Line & "*** REINFORCED CONCRETE MEMBER ANALYSIS FOR SUPPORT " & iSP & ", at Elevation: " & Math.Round(DS.Supports(iSP).Z, 3) & " OF DESIGN SECTION " & DS.Name & vbCrLf
            Line = Line & "*** Slab " & SL.Name & ", basic designation " & SectionDes & vbCrLf
            Line = Line & "* select the ACTION file" & vbCrLf
            Line = Line & "files" & vbCrLf
            Line = Line & "* call the .ACT file name" & vbCrLf
            Line = Line & "acti " & Jobname & ".act" & vbCrLf
            Line = Line & "* selection of extended print file" & vbCrLf
            Line = Line & "este " & Jobname & ".ces" & vbCrLf
            Line = Line & "* selection of RATIO file" & vbCrLf
            Line = Line & "ratio " & Jobname & ".rat" & vbCrLf
            Line = Line & "* end data set" & vbCrLf
            Line = Line & "fine" & vbCrLf
            Line = Line & "*----------------------------------------------------------------" & vbCrLf
            Line = Line & vbCrLf

            ' shear reinforcement area per unit length, as for the slab sections of OptimizeSlab
            If SL.Rv.Ast > 0 And SL.Sh > 0 And SL.Sv > 0 Then
                Try
                    If IsCircularB Then
                        ' Circular section, two legs per stirrup over spacing Sv. For example, Ast
                        ' = 0.3, Sv = 0.15 and ConvDX = 1 give 4.
                        Ashear = 2 * SL.Rv.Ast / (SL.Sv * MyI.ConvDX)
                    Else
                        ' Rectangular section, Bf / Sh bars across the width. For example, Bf = 2,
                        ' Sh = 0.5, Ast = 0.2, Sv = 0.1 and ConvDX = 1 give (4 × 0.2) / 0.1 = 8.
                        Ashear = ((SL.Bf / SL.Sh) * SL.Rv.Ast) / (SL.Sv * MyI.ConvDX)
                    End If
                Catch ex As Exception
                    Ashear = 0.0
                End Try
            End If
            ' Unlike SetOneSlabCaverFile, a circular section without stirrups is not raised to a
            ' minimal area here. It is tied only when Ashear is positive.
            If Ashear > 0 Then IsTiedB = True

            temp = GenerateSectionFromSlabSI(SectionDes, SL, IsRectB, MREB(SL.RebarMatIndex).E, MCONC(SL.ConcMatIndex).E, MyI, CC, IsTiedB, Ashear)
            Line = Line & temp & vbCrLf

            Line = Line & "  " & CC.CaverDominiumDES & vbCrLf
            Line = Line & "  nuovo" & vbCrLf
            Line = Line & "  calcola " & SectionDes & " X" & vbCrLf
            Line = Line & "fine" & vbCrLf
            Line = Line & "* CHECKING open data set for checking operations" & vbCrLf
            Line = Line & "struttura" & vbCrLf & vbCrLf

            ' one action element per load combination of the support (numbered from 1)
            Dim PT(), MT(), VLT(), VRT(), MLT(), MRT() As Double
            Dim nComb As Integer = 0
            Try
                ' PT receives one entry per combination, so its upper bound is the last
                ' combination index. If the call throws, or PT is left unset so GetUpperBound
                ' throws, nComb stays 0.
                DetermineSlabSupportCombinations(DS.Supports(iSP), 0, PT, MT, VLT, VRT, MLT, MRT, 1.0, 1.0)
                nComb = PT.GetUpperBound(0)
            Catch ex As Exception
                nComb = 0
            End Try
            ' The action elements are numbered from 1, so the upper index is nComb + 1. For
            ' example, PT indexed 0 to 5 gives "includi [1-6]", and a failed call gives "includi
            ' [1-1]".
            Line = Line & "includi [1-" & (nComb + 1) & "]" & vbCrLf
            Line = Line & "sezioni 1 2" & vbCrLf
            Line = Line & "arma " & SectionDes & vbCrLf & vbCrLf
            Line = Line & "fine" & vbCrLf
            Line = Line & "casi 1" & vbCrLf

            ' The code block follows "casi 1" and is closed by the final "fine".
            temp = GenerateCode(CC)
            Line = Line & temp & vbCrLf
            Line = Line & "fine" & vbCrLf
            Return Line
        End Function

        ''' <summary>
        ''' Combined axial / moment check of a concrete wall from the N-M interaction envelope of
        ''' its section, for every node and active stage (the wall counterpart of
        ''' WallElement_CombinedSTRChecks): the largest of the axial ratio, the moment ratio and
        ''' the radial ratio, with the capacities divided by MyFS(stage). With ResetChecksB the
        ''' result replaces StressCheck, otherwise the larger value is kept. With
        ''' UseSlabIndexB each node is checked with its own section Diaphragm(SlabIndex(node)),
        ''' otherwise with Diaphragm(0). STRmax receives the largest check.
        ''' </summary>
        Public Sub Wall_CombinedSTRChecks(ByRef MyW As Wall, ByRef MyFS() As Double, ByVal ResetChecksB As Boolean, Optional ByVal UseSlabIndexB As Boolean = False)
            Dim i, j, IX As Integer
            ' Columns j of P, M and StressCheck are stages, and rows i are nodes. MyFS must cover
            ' every stage, and StressCheck must be at least as large as M.
            Dim NumX As Integer = MyW.IsActive.GetUpperBound(0)
            Dim NumL As Integer = MyW.M.GetUpperBound(0)
            Dim NSEC As Integer = MyW.Diaphragm.GetUpperBound(0)

            ' capacities of each section at zero load
            Dim TempN(NSEC) As Double
            Dim TempM(NSEC) As Double
            Dim TempNegN(NSEC) As Double
            Dim TempPosN(NSEC) As Double
            ' The zero-load capacities are computed once per section, not per node. A call that
            ' throws leaves its entries at the Double default of 0.
            For IX = 0 To NSEC
                Try
                    MOD_Slabs.DetermineAllowableAxialLoadFromEnvelope(MyW.Diaphragm(IX), TempNegN(IX), TempPosN(IX), 0.0#, False)
                Catch ex As Exception
                End Try
                Try
                    MOD_Slabs.DetermineAllowableMomentsFromEnvelope(MyW.Diaphragm(IX), TempM(IX), TempN(IX), 0.0, True)
                Catch ex As Exception
                End Try
            Next IX

            Dim MuNegTop, MuPosTop, NuNegTop, NuPosTop As Double
            Dim MuNegTopNSF, MuPosTopNSF, NuNegTopNSF, NuPosTopNSF As Double
            Dim Nu, Mu, STR As Double
            Dim MuStr1, MuStr2, NuStr1, VuStr1 As Double
            Dim MnSTR1, MnSTR2 As Double
            Dim STR1, STR2, STR3 As Double
            Dim Factor As Double

            ' An exception that is not caught inside, such as an index beyond MyFS or StressCheck,
            ' silently ends all remaining stages and nodes.
            Try
                For j = 0 To NumX
                    ' Inactive stages are skipped, so their StressCheck entries and their share of
                    ' STRmax stay unchanged.
                    If Not MyW.IsActive(j) Then Continue For
                    For i = 0 To NumL
                        ' IX is reset for every node. A missing SlabIndex entry or an index
                        ' outside 0 to NSEC falls back to section 0.
                        IX = 0
                        If UseSlabIndexB Then
                            Try
                                IX = MyW.SlabIndex(i)
                            Catch ex As Exception
                                IX = 0
                            End Try
                            If IX < 0 Or IX > NSEC Then IX = 0
                        End If

                        Nu = MyW.P(i, j)
                        Mu = -MyW.M(i, j)
                        STR = 0

                        ' These start from the zero-load capacities of the chosen section. They
                        ' are replaced only when both Nu and Mu are nonzero.
                        MuNegTop = TempN(IX)
                        MuPosTop = TempM(IX)
                        NuNegTop = TempNegN(IX)
                        NuPosTop = TempPosN(IX)

                        MuNegTopNSF = TempM(IX)
                        NuPosTopNSF = TempN(IX)
                        MuPosTopNSF = TempNegN(IX)
                        NuNegTopNSF = TempPosN(IX)

                        ' If the moment or axial call throws, its pair is set to 0 rather than
                        ' kept at the zero-load values.
                        If Nu <> 0.0 And Mu <> 0.0 Then
                            Try
                                MOD_Slabs.DetermineAllowableMomentsFromEnvelope(MyW.Diaphragm(IX), MuPosTop, MuNegTop, Nu, False)
                            Catch ex As Exception
                                MuPosTop = 0.0
                                MuNegTop = 0.0
                            End Try
                            Try
                                MOD_Slabs.DetermineAllowableAxialLoadFromEnvelope(MyW.Diaphragm(IX), NuNegTop, NuPosTop, Mu, False)
                            Catch ex As Exception
                                NuNegTop = 0.0
                                NuPosTop = 0.0
                            End Try
                            Try
                                ' The NSF values go in holding the zero-load capacities. If this
                                ' call throws, they keep those values.
                                MOD_Slabs.DetermineAllowableAxialAndMomentsFromEnvelopeAndLoadVector(MyW.Diaphragm(IX), MuPosTopNSF, MuNegTopNSF, NuNegTopNSF, NuPosTopNSF, Mu, Nu, False)
                            Catch ex As Exception
                            End Try
                        End If

                        ' VuStr1 and NuStr1 carry the capacity pair from the load-vector call and
                        ' are used only in STR3.
                        MnSTR1 = NuNegTop
                        MnSTR2 = NuPosTop
                        MuStr2 = MuPosTop
                        MuStr1 = MuNegTop
                        VuStr1 = MuPosTopNSF
                        NuStr1 = MuNegTopNSF

                        ' With no axial load, STR3 uses the moment capacity on the side of the
                        ' moment sign. For example, Mu = -120 and MuNegTop = -400 give NuStr1 =
                        ' 400 and STR3 = 0.3.
                        If Nu = 0.0 Then
                            VuStr1 = 0.0
                            If Mu >= 0.0 Then
                                NuStr1 = Math.Abs(MuPosTop)
                            Else
                                NuStr1 = Math.Abs(MuNegTop)
                            End If
                        End If

                        ' For example, MyFS = 2 turns a capacity of 500 into 250, which doubles
                        ' every ratio built from the scaled values.
                        If MyFS(j) <> 1 Then
                            Factor = 1 / MyFS(j)
                            MnSTR1 = MnSTR1 * Factor
                            MnSTR2 = MnSTR2 * Factor
                            MuStr2 = MuStr2 * Factor
                            MuStr1 = MuStr1 * Factor
                            VuStr1 = VuStr1 * Factor
                            NuStr1 = NuStr1 * Factor
                        End If

                        Try
                            If Nu >= 0 Then
                                ' MuPosTopNSF is not scaled in the block above, so the factor of
                                ' safety is applied here instead. For example, Nu = 200,
                                ' MuPosTopNSF = 800 and MyFS = 2 give 200 / 400 = 0.5.
                                STR1 = Nu / (MuPosTopNSF / MyFS(j))
                            Else
                                ' Compression is compared with the scaled axial capacity. A load
                                ' and a capacity of the same sign give a positive ratio.
                                STR1 = Nu / MnSTR2
                            End If
                        Catch ex As Exception
                            STR1 = 100.0
                        End Try
                        STR = Math.Max(STR, STR1)

                        Try
                            If Mu >= 0 Then
                                STR2 = Mu / MuStr2
                            Else
                                STR2 = Mu / MuStr1
                            End If
                        Catch ex As Exception
                            STR2 = 100.0
                        End Try
                        STR = Math.Max(STR, STR2)

                        Try
                            ' For example, Nu = 600 and Mu = 800 give a load length of 1000. A
                            ' capacity pair of 1500 and 2000 has length 2500, so STR3 = 0.4.
                            STR3 = Math.Sqrt(Nu ^ 2 + Mu ^ 2) / Math.Sqrt(VuStr1 ^ 2 + NuStr1 ^ 2)
                        Catch ex As Exception
                            STR3 = 100.0
                        End Try
                        STR = Math.Max(STR, STR3)

                        ' With ResetChecksB the result of this call replaces StressCheck.
                        ' Otherwise StressCheck keeps the largest value over repeated calls.
                        If ResetChecksB Then
                            MyW.StressCheck(i, j) = STR
                        Else
                            MyW.StressCheck(i, j) = Math.Max(STR, MyW.StressCheck(i, j))
                        End If
                        ' STRmax is only ever raised here. Even when ResetChecksB replaces
                        ' StressCheck, STRmax keeps any larger value it held before.
                        MyW.STRmax = Math.Max(MyW.STRmax, MyW.StressCheck(i, j))
                    Next i
                Next j
            Catch ex As Exception
            End Try
        End Sub

    End Class
End Module
