' Builds a table of nine design-code entries, then uses the chosen entry to derive design
' strengths, shear-link spacing limits, minimum link size, longitudinal bar spacing and minimum
' steel area for slabs and walls. SubSetDefaultCodes fills an array in which each entry's Index
' equals its position. Every later method passes that Index as the code selector, so the Select
' Case branches match only because of that numbering. The wall and slab checks call
' ReturnMaxSpacing and ExamineMinShearRsize, compare the section's spacing Sv and link diameter
' Rv.D against the limits, and write the flags back onto the wall, wall element or check object.
' Length constants are scaled by a ratio of UnitConvert entries, the lower entry being picked by
' the project unit system minus one.
Option Explicit On

Imports System.Windows
Imports NORNETO.ModMain
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System
Imports System.Math

Imports DevExpress.XtraPrinting
Imports DevExpress.XtraRichEdit
Imports System.Drawing.Printing

Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPivotGrid
Imports Microsoft.Office.Interop

Partial Module MOD_Concrete

    Partial Public Class ConcreteCode

        'PROPERTY THAT HAVE GLOBAL MULTIPLICATION FACTORS


        'bond factors for cracking


        Public Sub SubSetDefaultCodes(ByRef CC() As ConcreteCode)
            ' ReDim without Preserve throws away any entries already in CC and leaves nine empty
            ' slots, 0 to 8. Each slot is filled below, first with shared defaults and then with
            ' per-code overrides.
            ReDim CC(8)

            Dim i As Integer
            ' Gives every entry the common defaults, including the cracking constants and
            ' allowable crack widths. It also sets Index to the array position, which the spacing
            ' and size methods later use as their CodeIndex. Entries that don't override a field
            ' keep these values; for example, entry 4 never sets EnableCrackingParameters, so it
            ' stays False.
            For i = 0 To CC.GetUpperBound(0)
                CC(i) = New ConcreteCode
                CC(i).HasRelevantOppositeCode = False
                CC(i).RelevantCodeIndex = -1
                CC(i).Mcubic = 0.83
                CC(i).Index = i
                CC(i).EnableCrackingParameters = False
                CC(i).HasCrackingCheck = False
                CC(i).Crack_K1 = 0.8
                CC(i).Crack_K2 = 0.5
                CC(i).Crack_K3 = 3.4
                CC(i).Crack_K4 = 0.425
                CC(i).Crack_KTL = 0.4
                CC(i).Crack_KTS = 0.6
                CC(i).FIS_Allow = 0.8
                CC(i).Crack_AllowWidth_ShortTerm = 0.3
                CC(i).Crack_AllowWidth_LongTerm = 0.2
                CC(i).UseDeepShearCodes = False

            Next

            ' Entries 0 and 1 are identical except for CaverDominiumDES. They don't use gamma
            ' factors, so ReturnDesignFyFc multiplies by Fa and Ft instead. gSteel and gConc are
            ' still stored as reciprocals: 1/0.9 ≈ 1.111 and 1/0.85 ≈ 1.176. Neither entry has an
            ' opposite code, so RelevantCodeIndex stays -1.
            i = 0
            CC(i).Name = "ACI 318-08"
            CC(i).Edition = "2008"
            CC(i).IsAllowable = False
            CC(i).Fb = 0.9
            CC(i).Fv = 0.75
            CC(i).Fa = 0.85
            CC(i).Ft = 0.85
            CC(i).UsesGamma = False
            CC(i).gSteel = 1 / 0.9
            CC(i).gConc = 1 / 0.85
            CC(i).UseCaver = True
            CC(i).CaverDes = "ACI ULTIMO M2 EST RATIO NOTR"
            CC(i).CaverDominiumDES = "archivio domini ACI"
            CC(i).UseDeepShearCodes = True
            CC(i).FS_Dead = 1.2
            CC(i).FS_Live = 1.6

            i = 1
            CC(i).Name = "ACI 318-08"
            CC(i).Edition = "2008"
            CC(i).IsAllowable = False
            CC(i).Fb = 0.9
            CC(i).Fv = 0.75
            CC(i).Fa = 0.85
            CC(i).Ft = 0.85
            CC(i).UsesGamma = False
            CC(i).gSteel = 1 / 0.9
            CC(i).gConc = 1 / 0.85
            CC(i).UseCaver = True
            CC(i).CaverDes = "ACI ULTIMO M2 EST RATIO NOTR"
            CC(i).CaverDominiumDES = "archivio domini ITA"
            CC(i).UseDeepShearCodes = True
            CC(i).FS_Dead = 1.2
            CC(i).FS_Live = 1.6

            ' The opposite-code links are symmetric pairs: 2↔7, 4↔5 and 6↔8. Each ultimate entry
            ' points to its IsAllowable partner and back, so changing an index here means changing
            ' the partner's index as well.
            i = 2
            CC(i).Name = "EC2-2004"
            CC(i).Edition = "2004"
            CC(i).IsAllowable = False
            CC(i).Fb = 1.0
            CC(i).Fv = 1.0
            CC(i).Fa = 1.0
            CC(i).Ft = 1.0
            CC(i).UsesGamma = True
            CC(i).gSteel = 1.15
            CC(i).gConc = 1.5
            CC(i).UseCaver = True
            CC(i).CaverDes = "EC2 ULTIMO M2 EST RATIO NOTR"
            CC(i).CaverDominiumDES = "archivio domini EC2"
            CC(i).HasRelevantOppositeCode = True
            CC(i).RelevantCodeIndex = 7
            CC(i).EnableCrackingParameters = True
            CC(i).HasCrackingCheck = False
            CC(i).FS_Dead = 1.35
            CC(i).FS_Live = 1.5

            ' Entry 3 has no opposite code. It keeps the loop's -1 index and False flag, as
            ' entries 0 and 1 do.
            i = 3
            CC(i).Name = "EC2-93"
            CC(i).Edition = "1993"
            CC(i).IsAllowable = False
            CC(i).Fb = 1.0
            CC(i).Fv = 1.0
            CC(i).Fa = 1.0
            CC(i).Ft = 1.0
            CC(i).UsesGamma = True
            CC(i).gSteel = 1.15
            CC(i).gConc = 1.15
            CC(i).UseCaver = True
            CC(i).CaverDes = "ITA ULTIMO M2 EST RATIO NOTR"
            CC(i).CaverDominiumDES = "archivio domini EC2"
            CC(i).EnableCrackingParameters = False
            CC(i).HasCrackingCheck = False
            CC(i).FS_Dead = 1.35
            CC(i).FS_Live = 1.5

            i = 4
            CC(i).Name = "ITA:DM1996-ULS"
            CC(i).Edition = "1996"
            CC(i).IsAllowable = False
            CC(i).Fb = 1.0
            CC(i).Fv = 1.0
            CC(i).Fa = 1.0
            CC(i).Ft = 1.0
            CC(i).UsesGamma = True
            CC(i).gSteel = 1.15
            CC(i).gConc = 1.6
            CC(i).UseCaver = True
            CC(i).CaverDes = "ITA ULTIMO M2 EST RATIO NOTR"
            CC(i).CaverDominiumDES = "archivio domini ITA"
            CC(i).HasRelevantOppositeCode = True
            CC(i).RelevantCodeIndex = 5
            CC(i).HasCrackingCheck = False
            CC(i).FS_Dead = 1.3
            CC(i).FS_Live = 1.5

            ' With both gamma factors at 1.0, ReturnDesignFyFc returns fcd = fck and fyd = fyk
            ' unchanged for this entry.
            i = 5
            CC(i).Name = "ITA:DM1996-SLS"
            CC(i).Edition = "1996"
            CC(i).IsAllowable = True
            CC(i).Fb = 1.0
            CC(i).Fv = 1.0
            CC(i).Fa = 1.0
            CC(i).Ft = 1.0
            CC(i).UsesGamma = True
            CC(i).gSteel = 1.0
            CC(i).gConc = 1.0
            CC(i).UseCaver = True
            CC(i).CaverDes = "ITA ESERCIZIO GENERALE EST+ RATIO"
            CC(i).CaverDominiumDES = "archivio domini ITA"
            CC(i).HasRelevantOppositeCode = True
            CC(i).RelevantCodeIndex = 4
            CC(i).HasCrackingCheck = False
            CC(i).FS_Dead = 1.3
            CC(i).FS_Live = 1.5

            i = 6
            CC(i).Name = "NTC 2008"
            CC(i).Edition = "2008"
            CC(i).IsAllowable = False
            CC(i).Fb = 1.0
            CC(i).Fv = 1.0
            CC(i).Fa = 1.0
            CC(i).Ft = 1.0
            CC(i).UsesGamma = True
            CC(i).gSteel = 1.15
            CC(i).gConc = 1.5
            CC(i).UseCaver = True
            CC(i).CaverDes = "NTC ULTIMO M2 EST RATIO NOTR"
            CC(i).CaverDominiumDES = "archivio domini NTC"
            CC(i).HasRelevantOppositeCode = True
            CC(i).RelevantCodeIndex = 8
            CC(i).EnableCrackingParameters = True
            CC(i).HasCrackingCheck = False
            CC(i).FS_Dead = 1.3
            CC(i).FS_Live = 1.5

            ' Only entries 7 and 8 set HasCrackingCheck True. Entries 2 and 6 enable the cracking
            ' parameters but leave the check itself off.
            i = 7
            CC(i).Name = "EC2-2004-SLS"
            CC(i).Edition = "2004"
            CC(i).IsAllowable = True
            CC(i).Fb = 1.0
            CC(i).Fv = 1.0
            CC(i).Fa = 1.0
            CC(i).Ft = 1.0
            CC(i).UsesGamma = True
            CC(i).gSteel = 1.15
            CC(i).gConc = 1.5
            CC(i).UseCaver = True
            CC(i).CaverDes = "EC2 RARE M2 EST RATIO NOTR"
            CC(i).CaverDominiumDES = "archivio domini EC2"
            CC(i).HasRelevantOppositeCode = True
            CC(i).RelevantCodeIndex = 2
            CC(i).EnableCrackingParameters = True
            CC(i).HasCrackingCheck = True
            CC(i).FS_Dead = 1.3
            CC(i).FS_Live = 1.5

            i = 8
            CC(i).Name = "NTC-2008-SLS"
            CC(i).Edition = "2008"
            CC(i).IsAllowable = True
            CC(i).Fb = 1.0
            CC(i).Fv = 1.0
            CC(i).Fa = 1.0
            CC(i).Ft = 1.0
            CC(i).UsesGamma = True
            CC(i).gSteel = 1.15
            CC(i).gConc = 1.5
            CC(i).UseCaver = True
            CC(i).CaverDes = "NTC RARE M2 EST RATIO NOTR"
            CC(i).CaverDominiumDES = "archivio domini NTC"
            CC(i).HasRelevantOppositeCode = True
            CC(i).RelevantCodeIndex = 6
            CC(i).EnableCrackingParameters = True
            CC(i).HasCrackingCheck = True
            CC(i).FS_Dead = 1.3
            CC(i).FS_Live = 1.5

        End Sub

        ''' <summary>
        ''' fck and fyk are read and never changed; fcd and fyd are overwritten. For entry 2 (gamma
        ''' path), fck 30 and fyk 460 give fcd 20 and fyd 400. For entry 0 (factor path), fck 30 and
        ''' fyk 420 give fcd 25.5 and fyd 357. With DoRound set and roundDig 1, the results are then
        ''' rounded to one decimal.
        ''' </summary>
        Public Sub ReturnDesignFyFc(ByRef fck As Double, ByRef fcd As Double, ByRef fyk As Double, ByRef fyd As Double, ByRef DoRound As Boolean, ByRef roundDig As Integer)
            If UsesGamma = False Then
                fcd = fck * Fa
                fyd = fyk * Ft
            Else
                fcd = fck / gConc
                fyd = fyk / gSteel
            End If

            ' Rounding happens after either branch, so both design values are rounded the same way
            ' whichever path produced them.
            If DoRound = True Then
                fcd = Math.Round(fcd, roundDig)
                fyd = Math.Round(fyd, roundDig)
            End If
        End Sub

        ''' <summary>
        ''' Returns the largest allowed shear-link spacing for the section. The function has no
        ''' return type, so callers receive an Object holding the Double. Codes 3, 4 and 5 match no
        ''' Case, so the result is 0. Each branch starts from a fraction of d and lowers it with
        ''' Math.Min against further limits, so a later limit can only tighten the result, never
        ''' relax it.
        ''' </summary>
        Public Function ReturnMaxSpacing(ByRef CodeIndex As Integer, ByRef SL As MOD_Slabs.Slab, ByRef ExamineSeismicB As Boolean, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef IsCircular As Boolean)
            Dim ReturnValue As Double

            Dim d As Double
            ' d is the smaller of the two effective depths. For D 50, Cbot(0) 4 and Ctop(0) 5,
            ' this gives min(46, 45) = 45.
            d = SL.D - SL.Cbot(0) 'assume same cover on top as bottom
            d = Math.Min(d, SL.D - SL.Ctop(0))
            Dim hctot As Double = SL.D
            Dim hcrust As Double


            Select Case CodeIndex
                Case 0, 1 '   En.8.5.4
                    ReturnValue = d / 2.0
                    Dim dummy As Double
                    dummy = 24.0 ' cm 
                    ' These branches scale their fixed lengths from UnitConvert(0), while the EC2
                    ' and NTC branches use UnitConvert(1). When MyI.UnitSystem is 1, the ratio
                    ' here is 1 and the constant is used as written.
                    dummy *= UnitConvert(0).Dx / UnitConvert(MyI.UnitSystem - 1).Dx
                    ReturnValue = Math.Min(dummy, ReturnValue)

                Case 2, 7 'EC2-2004
                    Dim dummy As Double
                    dummy = 60.0 'cm
                    dummy *= UnitConvert(1).Dx / UnitConvert(MyI.UnitSystem - 1).Dx
                    ReturnValue = 0.75 * d
                    ReturnValue = Math.Min(dummy, ReturnValue)

                    Dim sh As Double

                    'spaziatura massime della sola staffatura a taglio
                    Dim Ast As Double
                    Dim fck, fyk As Double
                    ' The strengths are converted with the reverse ratio from the length
                    ' constants, so fck and fyk are expressed relative to UnitConvert(1).
                    fck = SL.Fc * UnitConvert(MyI.UnitSystem - 1).Dx / UnitConvert(1).Dx
                    fyk = SL.Fy * UnitConvert(MyI.UnitSystem - 1).Dx / UnitConvert(1).Dx


                    ' EC2 2004 espressione 8.5
                    Try
                        ' Ast here is a minimum reinforcement ratio, not an area. sh is the
                        ' spacing at which the provided links would just meet that ratio. For
                        ' example, Rv.Ast 1, Bf 30 and Sh 15 give A = 2. With a ratio of 0.001, sh
                        ' = 2 / (0.001 × 30) ≈ 66.7.
                        Ast = 0.08 * Math.Sqrt(fck) / fyk
                        Dim A As Double
                        'eny sect dist of reinf
                        If IsCircular = False Then
                            ' For circular sections, A is taken as twice the link area and does
                            ' not depend on Sh.
                            A = SL.Rv.Ast * SL.Bf / SL.Sh
                        Else
                            'a cerchio
                            A = 2 * SL.Rv.Ast
                        End If
                        sh = A / (Ast * SL.Bf)
                    Catch ex As Exception
                        ' Any exception in the block, such as a missing Rv, sets sh to 0, which
                        ' then drives the returned spacing to 0. Floating division by a zero Sh
                        ' does not throw; it makes A infinite, so that limit then has no effect.
                        sh = 0
                    End Try


                    'end azione trasversale




                    dummy = sh
                    ReturnValue = Math.Min(dummy, ReturnValue)

                    ' The seismic limits apply only when the caller asks for them. Each one can
                    ' only lower the value. For example, top and bottom bar diameters of 1.6 and
                    ' 2.0 give 8 × 1.6 = 12.8. A link diameter of 0.8, which is larger than the
                    ' scaled 0.6 floor, gives 24 × 0.8 = 19.2.
                    If ExamineSeismicB = True Then 'EC 2: 5.4.2.2
                        dummy = 0.25 * hctot 'prendo i minimi delle criticita
                        ReturnValue = Math.Min(ReturnValue, dummy)

                        dummy = 22.5 'per tutti gli acciai
                        dummy *= UnitConvert(1).Dx / UnitConvert(MyI.UnitSystem - 1).Dx
                        ReturnValue = Math.Min(ReturnValue, dummy)

                        dummy = 8 * Math.Min(SL.RTop(0).D, SL.RBot(0).D)
                        ReturnValue = Math.Min(ReturnValue, dummy)

                        ' hcrust is reused as the link diameter used for the 24-times limit. It is
                        ' floored at 0.6 scaled, the same value ExamineMinShearRsize returns as
                        ' the seismic minimum link size.
                        hcrust = 0.6 'cm minimum
                        hcrust *= UnitConvert(1).Dx / UnitConvert(MyI.UnitSystem - 1).Dx
                        'devo prendere rif Sh sia bigger di 6 mm o di phismaxi
                        hcrust = Math.Max(hcrust, SL.Rv.D)

                        dummy = 24 * hcrust 'CM
                        ReturnValue = Math.Min(ReturnValue, dummy)
                    End If

                Case 6, 8  'NTC
                    Dim dummy As Double
                    dummy = 100 / 3 'cm
                    dummy *= UnitConvert(1).Dx / UnitConvert(MyI.UnitSystem - 1).Dx
                    ReturnValue = 0.8 * d
                    ReturnValue = Math.Min(dummy, ReturnValue)

                    ' The NTC seismic branch follows the EC2 one, except that it uses 0.25 × d
                    ' instead of 0.25 × hctot, and 12.5 instead of 22.5.
                    If ExamineSeismicB = True Then 'NTC 7.4.6.3.1 DECIDO
                        dummy = 0.25 * d 'prendo i minimi delle criticita
                        ReturnValue = Math.Min(ReturnValue, dummy)

                        dummy = 12.5 'per tutti gli acciai
                        dummy *= UnitConvert(1).Dx / UnitConvert(MyI.UnitSystem - 1).Dx
                        ReturnValue = Math.Min(ReturnValue, dummy)

                        dummy = 8 * Math.Min(SL.RTop(0).D, SL.RBot(0).D)
                        ReturnValue = Math.Min(ReturnValue, dummy)

                        hcrust = 0.6 'cm minimum
                        hcrust *= UnitConvert(1).Dx / UnitConvert(MyI.UnitSystem - 1).Dx
                        'devo prendere rif Sh sia bigger di 6 mm o di phismaxi
                        hcrust = Math.Max(hcrust, SL.Rv.D)

                        dummy = 24 * hcrust 'CM
                        ReturnValue = Math.Min(ReturnValue, dummy)
                    End If
            End Select

            Return ReturnValue

        End Function

        'wall version
        Public Sub ExamineWallShearSpacing(ByRef W As Wall, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef ExamineSeismicB As Boolean)


            ' Checks only the first diaphragm. The minimum spacing is four link diameters, so Rv.D
            ' 0.8 gives 3.2. Index is this entry's own position in the code table, which selects
            ' the branch in ReturnMaxSpacing.
            Dim Shear_MinSpaceV As Double = W.Diaphragm(0).Rv.D * 4
            Dim Shear_MaxSpaceV As Double
            Dim IsCircular As Boolean = False
            If W.WallType = enumWallType.CircleColumn Or W.WallType = enumWallType.CirclePier Then
                IsCircular = True
            End If
            Shear_MaxSpaceV = ReturnMaxSpacing(Index, W.Diaphragm(0), ExamineSeismicB, MyI, IsCircular)

            'store output
            W.Shear_MaxSpaceV = Shear_MaxSpaceV
            W.Shear_MinSpaceV = Shear_MinSpaceV

            ' Both ends of the range are inclusive. A spacing equal to either limit passes.
            If W.Diaphragm(0).Sv <= Shear_MaxSpaceV And W.Diaphragm(0).Sv >= Shear_MinSpaceV Then
                W.Shear_MeetsSpacing = True
            Else
                W.Shear_MeetsSpacing = False
            End If

            ' This overload always marks the wall as checked, even when the spacing or size test
            ' fails.
            W.Shear_ReinforcementIsChecked = True

            W.Shear_MinSize = ExamineMinShearRsize(Index, W.Diaphragm(0), ExamineSeismicB, MyI)
            If W.Diaphragm(0).Rv.D >= W.Shear_MinSize Then
                W.Shear_MeetsMinSize = True
            Else
                W.Shear_MeetsMinSize = False
            End If


        End Sub


        'fib version

        ''' <summary>
        ''' Sub to examine shear reinforcement spacing
        ''' </summary>
        ''' <param name="W">wall in question</param>
        ''' <param name="MyI">project info</param>
        ''' <param name="ExamineSeismicB">boolean if to examine seismic features</param>
        Public Sub ExamineWallShearSpacing(ByRef W As Wall, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef ExamineSeismicB As Boolean,
                ByRef iSLB As Integer,
                ByRef Shear_MaxSpaceV As Double,
                ByRef Shear_MinSpaceV As Double,
                ByRef Shear_MeetsSpacing As Boolean,
                ByRef Shear_ReinforcementIsChecked As Boolean,
                ByRef Shear_MinSize As Double,
                ByRef Shear_MeetsMinSize As Double)


            ' Does the same work as the single-diaphragm overload, but for diaphragm iSLB. Results
            ' go into the ByRef arguments instead of the wall, which lets
            ' ExamineWallShearSpacingMultipleSlabs collect one value per diaphragm before
            ' combining them.
            Dim _Shear_MinSpaceV As Double = W.Diaphragm(iSLB).Rv.D * 4
            Dim _Shear_MaxSpaceV As Double
            Dim IsCircular As Boolean = False
            If W.WallType = enumWallType.CircleColumn Or W.WallType = enumWallType.CirclePier Then
                IsCircular = True
            End If
            _Shear_MaxSpaceV = ReturnMaxSpacing(Index, W.Diaphragm(iSLB), ExamineSeismicB, MyI, IsCircular)

            'store output
            Shear_MaxSpaceV = _Shear_MaxSpaceV
            Shear_MinSpaceV = _Shear_MinSpaceV

            If W.Diaphragm(iSLB).Sv <= _Shear_MaxSpaceV And W.Diaphragm(iSLB).Sv >= _Shear_MinSpaceV Then
                Shear_MeetsSpacing = True
            Else
                Shear_MeetsSpacing = False
            End If

            Shear_ReinforcementIsChecked = True

            Shear_MinSize = ExamineMinShearRsize(Index, W.Diaphragm(iSLB), ExamineSeismicB, MyI)
            ' Shear_MeetsMinSize is a Double, so True is stored as -1 and False as 0. The later
            ' comparison with False still tells them apart.
            If W.Diaphragm(iSLB).Rv.D >= Shear_MinSize Then
                Shear_MeetsMinSize = True
            Else
                Shear_MeetsMinSize = False
            End If


        End Sub

        ''' <summary>
        ''' Examine shear spacing for fib
        ''' </summary>
        ''' <param name="W">wall element</param>
        ''' <param name="MyI">projectinfo</param>
        ''' <param name="ExamineSeismicB">boolean</param>
        ''' <param name="UsesConcreteB">boolean informs if used in examination or sect is not in attack (the stored sections may be the last one, even if not in grid)</param>
        ''' <param name="WSEC">wall section, already stored</param>
        ''' <param name="WallHasShearRB">vector: wall has shear reinforcement in order to store it</param>
        Public Sub ExamineWallShearSpacing(ByRef W As WallElement, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef ExamineSeismicB As Boolean,
                ByRef UsesConcreteB() As Boolean,
                ByRef WSEC() As Wall,
                ByRef WallHasShearRB() As Boolean)
            ' Works element by element. For each active position i, WallProperty(i) picks the
            ' stored wall section ii. UsesConcreteB and WallHasShearRB are indexed by i and must
            ' be at least as long as IsActive. Positions that are skipped keep their earlier
            ' spacing and size outputs; only their checked flag is reset.
            Dim Shear_MinSpaceV As Double
            Dim Shear_MaxSpaceV As Double
            Dim IsCircular As Boolean = True
            Dim i As Integer

            For i = 0 To W.IsActive.GetUpperBound(0)
                ' Resetting first means inactive positions, and those without shear reinforcement,
                ' always report not checked, even if an earlier call marked them.
                W.Shear_ReinforcementIsChecked(i) = False 'initialize to false always
                If W.IsActive(i) Then
                    If UsesConcreteB(i) And WallHasShearRB(i) Then
                        'trace shear:

                        Dim ii As Integer
                        ii = W.WallProperty(i)

                        Shear_MinSpaceV = WSEC(ii).Diaphragm(0).Rv.D * 4

                        ' IsCircular is recomputed for every position, so a circular section does
                        ' not carry over to the next element.
                        IsCircular = False
                        If WSEC(ii).WallType = enumWallType.CircleColumn Or WSEC(ii).WallType = enumWallType.CirclePier Then
                            IsCircular = True
                        End If
                        Shear_MaxSpaceV = ReturnMaxSpacing(Index, WSEC(ii).Diaphragm(0), ExamineSeismicB, MyI, IsCircular)

                        W.Shear_MaxSpaceV(i) = Shear_MaxSpaceV
                        W.Shear_MinSpaceV(i) = Shear_MinSpaceV

                        If WSEC(ii).Diaphragm(0).Sv <= Shear_MaxSpaceV And WSEC(ii).Diaphragm(0).Sv >= Shear_MinSpaceV Then
                            W.Shear_MeetsSpacing(i) = True
                        Else
                            W.Shear_MeetsSpacing(i) = False
                        End If

                        W.Shear_ReinforcementIsChecked(i) = True

                        W.Shear_MinSize(i) = ExamineMinShearRsize(Index, WSEC(ii).Diaphragm(0), ExamineSeismicB, MyI)
                        If WSEC(ii).Diaphragm(0).Rv.D >= W.Shear_MinSize(i) Then
                            W.Shear_MeetsMinSize(i) = True
                        Else
                            W.Shear_MeetsMinSize(i) = False
                        End If
                    End If
                End If
            Next

        End Sub

        Public Sub ExamineWallShearSpacingMultipleSlabs(ByRef MyW As Wall, ByRef MyI As MODprojectInfo.ProjectInformation,
                ByRef ExamineSeismicB As Boolean)
            ' Arrays are sized to the diaphragm upper bound, so N = 2 gives three slots, 0 to 2.
            Dim N As Integer = MyW.Diaphragm.GetUpperBound(0)
            Dim Local_Shear_MaxSpaceV(N) As Double
            Dim Local_Shear_MinSpaceV(N) As Double
            Dim Local_Shear_MeetsSpacing(N) As Boolean
            Dim Local_Shear_ReinforcementIsChecked(N) As Boolean
            Dim Local_Shear_MinSize(N) As Double
            Dim Local_Shear_MeetsMinSize(N) As Double
            Dim Local_ToBeExamined(N) As Boolean
            Dim i As Integer

            For i = 0 To N
                Local_ToBeExamined(i) = True
                ' Diaphragms with no link area, or with a zero Sh or Sv, are skipped. This avoids
                ' the infinite spacing that a zero Sh would produce in ReturnMaxSpacing. Skipped
                ' slots keep their default zeros and are ignored when the results are combined.
                If MyW.Diaphragm(i).Rv.Ast <= 0 Then Local_ToBeExamined(i) = False
                If MyW.Diaphragm(i).Sh = 0 Or MyW.Diaphragm(i).Sv = 0 Then Local_ToBeExamined(i) = False
                If Local_ToBeExamined(i) Then
                    ExamineWallShearSpacing(MyW, MyI, ExamineSeismicB, i,
                            Local_Shear_MaxSpaceV(i),
                            Local_Shear_MinSpaceV(i),
                            Local_Shear_MeetsSpacing(i),
                            Local_Shear_ReinforcementIsChecked(i),
                            Local_Shear_MinSize(i),
                            Local_Shear_MeetsMinSize(i))
                End If



            Next


            'assign output:
            MyW.Shear_MeetsMinSize = True
            ' The starting values are the identity values for the combine loop: True for the
            ' flags, a large number for the Min of maximum spacing, and 0 for the Max of minimum
            ' spacing and size. If no diaphragm is examined, these values stay and the checked
            ' flag remains False.
            MyW.Shear_MeetsSpacing = True
            MyW.Shear_MaxSpaceV = 1000000 'very big number
            MyW.Shear_MinSpaceV = 0 'very small number
            MyW.Shear_MinSize = 0
            MyW.Shear_ReinforcementIsChecked = False

            ' Combines the diaphragm results into the strictest overall limits. For example,
            ' maximum spacings 20 and 15 give 15, and minimum spacings 3.2 and 4 give 4. Any
            ' single failing diaphragm clears a flag.
            For i = 0 To N
                If Local_ToBeExamined(i) Then
                    If Local_Shear_MeetsMinSize(i) = False Then MyW.Shear_MeetsMinSize = False
                    MyW.Shear_MinSize = Math.Max(MyW.Shear_MinSize, Local_Shear_MinSize(i))
                    If Local_Shear_MeetsSpacing(i) = False Then MyW.Shear_MeetsSpacing = False
                    MyW.Shear_MaxSpaceV = Math.Min(MyW.Shear_MaxSpaceV, Local_Shear_MaxSpaceV(i))
                    MyW.Shear_MinSpaceV = Math.Max(MyW.Shear_MinSpaceV, Local_Shear_MinSpaceV(i))
                    MyW.Shear_ReinforcementIsChecked = True
                End If
            Next


        End Sub

        'version for Slab
        Public Sub ExamineSlabShearSpacing(ByRef W As Slab, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef ExamineSeismicB As Boolean, ByRef IsRectB As Boolean, ByRef MyBM As Concrete_Check)

            ' The slab version writes into the Concrete_Check object and never sets a checked
            ' flag. IsRectB is simply inverted to give the circular argument.
            Dim Shear_MinSpaceV As Double = W.Rv.D * 4
            Dim Shear_MaxSpaceV As Double
            Dim IsCiricular As Boolean = True
            If IsRectB = True Then
                IsCiricular = False
            End If
            Shear_MaxSpaceV = ReturnMaxSpacing(Index, W, ExamineSeismicB, MyI, IsCiricular)

            'store output
            MyBM.Shear_MaxSpaceV = Shear_MaxSpaceV
            MyBM.Shear_MinSpacev = Shear_MinSpaceV

            If W.Sv <= Shear_MaxSpaceV And W.Sv >= Shear_MinSpaceV Then
                MyBM.Shear_MeetsSpacing = True
            Else
                MyBM.Shear_MeetsSpacing = False
            End If

            MyBM.Shear_MinSize = ExamineMinShearRsize(Index, W, ExamineSeismicB, MyI)
            If W.Rv.D >= MyBM.Shear_MinSize Then
                MyBM.Shear_MeetsMinSize = True
            Else
                MyBM.Shear_MeetsMinSize = False
            End If


        End Sub

        'it returns true for ultimate status with seismic conditions
        'read LOCAL Stage seismic parameters
        Public Function ExamineIfHighSeismicApplies(ByRef DS As DesignSection) As Boolean
            ' Returns True only when the section requires high-seismic checks and at least one of
            ' its stages uses earthquake loading with a nonzero EQ_ax. Any exception, for example
            ' Stages being Nothing, is swallowed and the result stays False.
            Dim i, j As Integer
            ExamineIfHighSeismicApplies = False
            Try 'generic sect exam
                If DS.ExamineHighSeismicReinfRequire = True Then
                    For j = 0 To DS.Stages.GetUpperBound(0)
                        If DS.Stages(j).EQ_Use = True And DS.Stages(j).EQ_ax <> 0 Then
                            ExamineIfHighSeismicApplies = True
                            Exit Function
                        End If
                    Next
                End If
            Catch ex As Exception

            End Try

        End Function

        'read LOCAL Stage seismic parameters
        Public Function ExamineIfHighSeismicApplies(ByRef DS As DesignSection, ByRef ST As Stage) As Boolean

            ' Tests a single given stage, not the section's stage list, using the same two
            ' conditions as the overload above.
            ExamineIfHighSeismicApplies = False
            Try 'specific stage version
                If DS.ExamineHighSeismicReinfRequire = True Then
                    If ST.EQ_Use = True And ST.EQ_ax <> 0 Then
                        ExamineIfHighSeismicApplies = True
                        Exit Function
                    End If
                End If
            Catch ex As Exception

            End Try

        End Function


        ''' <summary>
        ''' Gives the minimum link diameter. For entries 0 and 1 it is 0. For EC2 and NTC it is 0.6
        ''' scaled when seismic, otherwise 0. The function has no return type, so it returns an
        ''' Object holding the Double. Codes 3, 4 and 5 also get 0.
        ''' </summary>
        Public Function ExamineMinShearRsize(ByRef CodeIndex As Integer, ByRef SL As Slab, ByRef ExamineSeismicB As Boolean, ByRef MyI As MODprojectInfo.ProjectInformation)
            Dim ReturnValue As Double

            Select Case CodeIndex
                Case 0, 1 '   En.8.5.4
                    ReturnValue = 0

                Case 2, 7 'EC2-2004

                    If ExamineSeismicB = True Then
                        ReturnValue = 0.6
                        ReturnValue *= UnitConvert(1).Dx / UnitConvert(MyI.UnitSystem - 1).Dx
                    End If


                Case 6, 8  'NTC
                    If ExamineSeismicB = True Then
                        ReturnValue = 0.6
                        ReturnValue *= UnitConvert(1).Dx / UnitConvert(MyI.UnitSystem - 1).Dx
                    End If

            End Select


            Return ReturnValue
        End Function

        ''' <summary>
        ''' This function returns minimum and maximum spacing of longitudinal reinforcement
        ''' NOTE that Top and Bottom spacing is the same on each section according to all codes.
        ''' Therefore Top and Bottom spacings have same value
        ''' </summary>
        ''' <param name="CodeIndex">index code</param>
        ''' <param name="SL">slab to look at</param>
        ''' <param name="MyI">project information</param>
        ''' <param name="ExamineSeismicB">boolean if seismic</param>
        ''' <param name="IsCircular">boolean if cicular section: necessary for longitudinal spacings EC2</param>
        ''' <param name="MinSpaceT">minimum spacig top</param>
        ''' <param name="MinSpaceB">minimum spacing bottom</param>
        ''' <returns>maximum spacing of longitudinal reinforcement</returns>
        ''' <remarks></remarks>
        Public Function ReturnMaxSpacingLongitudinalReinforcement(ByRef CodeIndex As Integer, ByRef SL As Slab, ByRef ExamineSeismicB As Boolean, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef IsCircular As Boolean, ByRef MinSpaceT As Double, ByRef MinSpaceB As Double)
            ' The local minima stay 0 unless codes 0 or 1 set them. Because they are copied out
            ' unconditionally at the end, callers receive 0 minimum spacing for every other code.
            Dim LocalMinSpaceT As Double
            Dim LocalMinSpaceB As Double

            Dim d As Double
            d = SL.D - SL.Cbot(0) 'assume same cover on top as bottom
            d = Min(d, SL.D - SL.Ctop(0))
            Dim Hctot As Double = SL.D

            Dim ReturnValue As Double

            Select Case CodeIndex
                Case 0, 1 '
                    ' The minimum spacing is 2.5 bar diameters for each face. A top bar of 1.6
                    ' gives 4.0.
                    LocalMinSpaceT = 2.5 * SL.RTop(0).D
                    LocalMinSpaceB = 2.5 * SL.RBot(0).D
                    ' Fyk is scaled by 1000 after unit conversion. KRif is the length ratio from
                    ' UnitConvert(0) to the project system, the same ratio used on the 18
                    ' constant.
                    Dim Fyk As Double = SL.Fy * UnitConvert(MyI.UnitSystem - 1).Dx / UnitConvert(0).Dx
                    Fyk *= 1000
                    Dim KRif As Double = UnitConvert(0).Dx / UnitConvert(MyI.UnitSystem - 1).Dx


                    If IsCircular = False Then
                        ReturnValue = Hctot * 3

                        'EN 8.7 prescrizione a piu barre
                        Dim dummy As Double
                        dummy = 18
                        dummy *= UnitConvert(0).Dx / UnitConvert(MyI.UnitSystem - 1).Dx

                        ReturnValue = Math.Min(dummy, ReturnValue)

                        'EN 8.7 prescrizione a piu strati
                        Dim dummy1 As Double
                        Dim dummy2 As Double
                        ' The stress-dependent term is 15 × 40000 / (2Fyk/3) × KRif, from which
                        ' 2.5 times the clear cover to the bar surface is subtracted. With Fyk
                        ' 60000, 2Fyk/3 is 40000, so the term becomes 15 × KRif. A face with Ctop
                        ' 5 and bar diameter 2 then loses 2.5 × 4 = 10.
                        dummy1 = 15 * (40000 / (2 * Fyk / 3)) * KRif - 2.5 * (SL.Ctop(0) - SL.RTop(0).D / 2) 'arm only
                        dummy2 = 15 * (40000 / (2 * Fyk / 3)) * KRif - 2.5 * (SL.Cbot(0) - SL.RBot(0).D / 2) 'arm only

                        ReturnValue = Math.Min(ReturnValue, dummy1)
                        ReturnValue = Math.Min(ReturnValue, dummy2)
                    Else

                        ' For circular sections, the spacing starts from πd/6 and is capped at the
                        ' scaled 18. For example, d 45 gives about 23.56.
                        ReturnValue = Math.PI * d / 6.0 'generally a 2h neutralisation

                        Dim dummy As Double
                        dummy = 18
                        dummy *= UnitConvert(0).Dx / UnitConvert(MyI.UnitSystem - 1).Dx

                        ReturnValue = Math.Min(ReturnValue, dummy)
                    End If

                ' For EC2 entries, the result is the lesser of 0.75d and 50 scaled. With d 45 and
                ' a unit ratio of 1, that is 33.75.
                Case 2, 7 'EC2-2004
                    Dim dummy As Double
                    dummy = 50 'cm
                    dummy *= UnitConvert(1).Dx / UnitConvert(MyI.UnitSystem - 1).Dx
                    ReturnValue = 0.75 * d
                    ReturnValue = Math.Min(dummy, ReturnValue)

                    Dim Ast As Double
                    Dim fck, fyk As Double
                    fck = SL.Fc * UnitConvert(MyI.UnitSystem - 1).Dx / UnitConvert(1).Dx
                    fyk = SL.Fy * UnitConvert(MyI.UnitSystem - 1).Dx / UnitConvert(1).Dx

                ' For NTC entries, the result is the lesser of 0.8d and 100/3 scaled. With d 45
                ' and a unit ratio of 1, 36 is reduced to about 33.33.
                Case 6, 8  'NTC
                    Dim dummy As Double
                    dummy = 100 / 3 'cm
                    dummy *= UnitConvert(1).Dx / UnitConvert(MyI.UnitSystem - 1).Dx
                    ReturnValue = 0.8 * d
                    ReturnValue = Math.Min(dummy, ReturnValue)

            End Select


            'Output
            MinSpaceB = LocalMinSpaceB
            MinSpaceT = LocalMinSpaceT

            Return ReturnValue
        End Function

        ''' <summary>
        ''' Only codes 0 and 1 compute anything here. The other Case branches only convert strengths
        ''' or are empty.
        ''' </summary>
        Public Function ReturnMinMaxLongReinforcementArea(ByRef CodeIndex As Integer, ByRef SL As Slab, ByRef ExamineSeismicB As Boolean, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef IsCircular As Boolean)
            Dim d As Double
            d = SL.D - SL.Cbot(0) 'assume same cover on top as bottom
            d = Min(d, SL.D - SL.Ctop(0))
            Dim Hctot As Double = SL.D

            Dim MinSpaceT As Double
            Dim MinSpaceB As Double
            Dim Fck As Double
            Dim Fyk As Double
            Dim KRif As Double
            Dim Ac As Double
            Dim AsMin As Double
            Dim AsMin2 As Double
            Dim KFactor As Double

            Select Case CodeIndex
                Case 0, 1
                    MinSpaceT = 2.5 * SL.RTop(0).D
                    MinSpaceB = 2.5 * SL.RBot(0).D
                    Fyk = SL.Fy * UnitConvert(MyI.UnitSystem - 1).Dx / UnitConvert(0).Dx
                    Fyk *= 1000
                    Fck = SL.Fc * UnitConvert(MyI.UnitSystem - 1).Dx / UnitConvert(0).Dx
                    Fck *= 1000
                    KRif = UnitConvert(0).Dx / UnitConvert(MyI.UnitSystem - 1).Dx
                    ' The second assignment replaces the length ratio with the area ratio from
                    ' UnitConvert(0).A.
                    KRif = UnitConvert(0).A / UnitConvert(MyI.UnitSystem - 1).A

                    If IsCircular = False Then
                        ' For rectangular sections, Ac is the larger effective depth times the web
                        ' width Bw. For circular sections, it is the area of a circle whose
                        ' diameter is D minus the top cover.
                        Ac = Math.Max(SL.D - SL.Cbot(0), SL.D - SL.Ctop(0)) * SL.Bw
                    Else
                        Ac = Math.PI / 4 * (SL.D - SL.Ctop(0)) ^ 2
                    End If

                    ' Both minimum-area expressions scale with Ac / Fyk, and the larger one is
                    ' kept. The 200 term governs while 3√Fck is below 200, that is, for Fck under
                    ' about 4444. At Fck 4000, 3√Fck ≈ 189.7.
                    AsMin = 3 * Math.Sqrt(Fck) / Fyk * Ac
                    AsMin2 = 200 / Fyk * Ac
                    AsMin = Math.Max(AsMin, AsMin2)
                    AsMin *= KFactor

                Case 2, 7 'EC2-2004
                    ' These convert the EC2 strengths with the same ratio that ReturnMaxSpacing
                    ' uses.
                    Fck = SL.Fc * UnitConvert(MyI.UnitSystem - 1).Dx / UnitConvert(1).Dx
                    Fyk = SL.Fy * UnitConvert(MyI.UnitSystem - 1).Dx / UnitConvert(1).Dx

                Case 6  'NTC

                Case 8

            End Select

        End Function

    End Class

End Module
