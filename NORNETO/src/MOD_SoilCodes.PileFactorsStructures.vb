' Checks whether a design section's chosen structural codes, crack widths and wall safety factors
' match the current general code mode. It also holds the default tables of pile resistance partial
' factors and the structures that group soil code cases with those tables.
' ExamineDSconsistentWithCodeMode compares fields of a DesignSection with this mode's code indices
' and with the concrete code entry picked by the support index. For each group of checks that
' finds a mismatch, it appends one English or Italian line to text owned by the caller.
' PileResistanceFactors keeps parallel arrays of factors with one slot per resistance row, and its
' two default routines fill a three-entry array of them.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Module MOD_SoilCodes

    Partial Public Class GeneralCodeMode

        ''' <summary>
        ''' Returns True if any check differs. tempECHO is only appended to, so the caller must
        ''' clear it between sections. LangNumber = 1 selects the Italian text and any other value
        ''' keeps the English text.
        ''' </summary>
        Public Function ExamineDSconsistentWithCodeMode(ByRef DS As DesignSection, ByRef tempECHO As String) As Boolean
            Dim msg As Object
            Dim ECHO_INCONGRUITIES As Boolean = False
            ' The wall steel index is compared through two separate DesignSection fields. Both
            ' write the same msg, so at most one line is appended for this pair.
            If DS.SteelCodeIndex <> Me.CodeIndex_Wall_STEEL Then
                msg = "General structural steel code for wall must be changed to " & SteelCodes(Me.CodeIndex_Wall_STEEL).Name & vbCrLf
                If LangNumber = 1 Then msg = "La normativa per la verifica delle sezioni in acciaio deve essere modificata in " & SteelCodes(Me.CodeIndex_Wall_STEEL).Name & vbCrLf
                ECHO_INCONGRUITIES = True
            End If
            If DS.MySteelCode <> Me.CodeIndex_Wall_STEEL Then
                msg = "General structural steel code for wall must be changed to " & SteelCodes(Me.CodeIndex_Wall_STEEL).Name & vbCrLf
                If LangNumber = 1 Then msg = "La normativa per le verifiche  delle sezioni in acciao deve essere modificata in " & SteelCodes(Me.CodeIndex_Wall_STEEL).Name & vbCrLf
                ECHO_INCONGRUITIES = True
            End If
            ' msg is reset after each group is appended, so a message from one group is never
            ' repeated by a later group.
            If msg <> "" Then tempECHO = tempECHO & msg
            msg = ""
            If DS.ConcCodeIndex <> Me.CodeIndex_Wall_CONC Then
                msg = "Concrete structural code for wall must be changed to " & ConcreteCodes(Me.CodeIndex_Wall_CONC).Name & vbCrLf
                If LangNumber = 1 Then msg = "La normativa per le verifiche  delle sezioni in cls deve essere modificata in  " & ConcreteCodes(Me.CodeIndex_Wall_CONC).Name & vbCrLf
                ECHO_INCONGRUITIES = True
            End If
            If msg <> "" Then tempECHO = tempECHO & msg
            msg = ""
            If DS.MySupportConcCodeALL <> Me.CodeIndex_SupportALL_CONC Then
                msg = "Concrete structural code for supports must be changed to " & ConcreteCodes(Me.CodeIndex_SupportALL_CONC).Name & vbCrLf
                If LangNumber = 1 Then msg = "La normativa per le verifiche  dei supporti in cls deve essere modificata in " & ConcreteCodes(Me.CodeIndex_SupportALL_CONC).Name & vbCrLf
                ECHO_INCONGRUITIES = True
            End If
            ' This check overwrites the msg left by the ALL check. If both support concrete
            ' indices differ, only the text built here reaches tempECHO, although the returned
            ' flag still records both mismatches.
            If DS.MySupportConcCodeULT <> Me.CodeIndex_SupportULT_CONC Then
                msg = "Concrete structural code for supports must be changed to " & ConcreteCodes(Me.CodeIndex_SupportULT_CONC).Name & vbCrLf
                If LangNumber = 1 Then msg = "La normativa per le verifiche  dei supporti in cls deve essere modificata in " & ConcreteCodes(Me.CodeIndex_SupportULT_CONC).Name & vbCrLf
                ECHO_INCONGRUITIES = True
            End If
            If msg <> "" Then tempECHO = tempECHO & msg

            msg = ""
            If DS.MySupportSteelCodeALL <> Me.CodeIndex_SupportALL_STEEL Then
                msg = "Design capacity structural steel code for supports must be changed to " & SteelCodes(Me.CodeIndex_SupportALL_STEEL).Name & vbCrLf
                If LangNumber = 1 Then msg = "La normativa per le verifiche  dei supporti in acciaio deve essere modificata in " & SteelCodes(Me.CodeIndex_SupportALL_STEEL).Name & vbCrLf
                ECHO_INCONGRUITIES = True
            End If
            ' As with the concrete pair, a mismatch here replaces the ALL message. Only the
            ' ultimate-capacity wording is appended when both steel support indices differ.
            If DS.MySupportSteelCodeULT <> Me.CodeIndex_SupportULT_STEEL Then
                msg = "Ultimate capacity structural steel code for supports must be changed to " & SteelCodes(Me.CodeIndex_SupportULT_STEEL).Name & vbCrLf
                If LangNumber = 1 Then msg = "La normativa per le verifiche  dei supporti in acciaio deve essere modificata in " & SteelCodes(Me.CodeIndex_SupportULT_STEEL).Name & vbCrLf
                ECHO_INCONGRUITIES = True
            End If
            If msg <> "" Then tempECHO = tempECHO & msg

            msg = ""
            ' Both operands are Booleans, so any difference in either direction is reported with
            ' the same cracking message.
            If DS.UseServiceConcreteCodeIfApplicable <> Me.ApplyConcreteServiceCodeB Then
                msg = "Design code for concrete requires that serviceability limits (cracking) are evaluated." & vbCrLf
                If LangNumber = 1 Then msg = "La normativa prevede la verifica a fessurazione degli elementi in cls." & vbCrLf
                ECHO_INCONGRUITIES = True
            End If
            If msg <> "" Then tempECHO = tempECHO & msg
            Dim S As Integer, N As Integer
            Dim CheckedDIffFs As Boolean = False
            Dim i As Integer, j As Integer
            ' Any exception inside this block, for example when DS.Stages has not been allocated,
            ' ends the remaining checks without a message. The function then returns whatever the
            ' earlier checks found.
            Try
                N = DS.Stages.GetUpperBound(0)
                msg = ""
                ' Crack widths are compared with the concrete code selected by the supports ALL
                ' index, not the wall concrete index. The comparison is exact equality of Doubles.
                If DS.Crack_AllowWidth_LongTerm <> ConcreteCodes(CodeIndex_SupportALL_CONC).Crack_AllowWidth_LongTerm Then
                    msg = "Design code for concrete has different allowable long term crack width." & vbCrLf
                    If LangNumber = 1 Then msg = "La normativa per le verifiche a fessurazione prevede parametri a lungo termine non congruenti con la normativa corrente." & vbCrLf
                    ECHO_INCONGRUITIES = True
                End If
                If msg <> "" Then tempECHO = tempECHO & msg
                msg = ""
                If DS.Crack_AllowWidth_ShortTerm <> ConcreteCodes(CodeIndex_SupportALL_CONC).Crack_AllowWidth_ShortTerm Then
                    msg = "Design code for concrete has different allowable short term crack width." & vbCrLf
                    If LangNumber = 1 Then msg = "La normativa per le verifiche a fessurazione prevede parametri a breve termine non congruenti con la normativa corrente." & vbCrLf
                    ECHO_INCONGRUITIES = True
                End If
                If msg <> "" Then tempECHO = tempECHO & msg
                ' Every stage is visited, but CheckedDIffFs lets only the first mismatching stage
                ' build a message. For example, if stages 1 and 2 both differ from FS_ULTservice,
                ' the line is built at S = 1 and is not repeated at S = 2.
                For S = 0 To DS.Stages.GetUpperBound(0)
                    msg = ""
                    If DS.Stages(S).FS_STR_Wall <> FS_ULTservice And Not CheckedDIffFs Then
                        msg = "This design standard requires a different wall safety factor for ultimate capacities = " & FS_ULTservice & vbCrLf
                        If LangNumber = 1 Then
                            msg = "La normativa per le verifiche richiede un diverso fattore di sicurezza relativo alla paratia = " & FS_ULTservice & vbCrLf
                        End If
                        CheckedDIffFs = True
                        ECHO_INCONGRUITIES = True
                    End If
                    If msg <> "" Then tempECHO = tempECHO & msg
                Next S
            Catch ex As Exception

            End Try
            ' The flag is True if any check above set it, even when its message was overwritten by
            ' a later check in the same group.
            ExamineDSconsistentWithCodeMode = ECHO_INCONGRUITIES
        End Function

    End Class


    ''' <summary>
    ''' One named set of resistance partial factors. Row j is described by NameR(j), GammaB(j),
    ''' GammaS(j), GammaT(j) and GammaST(j), which must keep the same upper bound.
    ''' </summary>
    Public Class PileResistanceFactors
        Public Name As String
        Public NameR() As String
        Public GammaB() As Double
        Public GammaS() As Double
        Public GammaT() As Double
        Public GammaST() As Double
        ''' <summary>
        ''' The values used in this file are -1, 0 and 1. The default tables give 1 to the
        ''' bored-pile entry and 0 to the driven and CFA entries.
        ''' </summary>
        Public PileType As Integer

        ''' <summary>
        ''' Allocates n + 1 rows, indexes 0 to n, all with factor 1. Rows are named R1 upward, so n
        ''' = 3 gives R1 to R4. ReDim Preserve on the still-unallocated arrays behaves as a plain
        ''' allocation.
        ''' </summary>
        Sub New(ByVal n As Integer)
            ReDim Preserve Me.NameR(n)
            ReDim Preserve Me.GammaB(n)
            ReDim Preserve Me.GammaS(n)
            ReDim Preserve Me.GammaT(n)
            ReDim Preserve Me.GammaST(n)
            Dim i As Integer
            Me.Name = "Pile resistance comb"
            For i = 0 To n
                Me.NameR(i) = "R" & i + 1
                Me.GammaB(i) = 1
                Me.GammaS(i) = 1
                Me.GammaT(i) = 1
                Me.GammaST(i) = 1
            Next i
            Me.PileType = 0
        End Sub

        ''' <summary>
        ''' Fills P(0..2) with four rows each and does not use Me. ReDim Preserve keeps existing
        ''' entries but adds Nothing for new ones, and the loop below dereferences every entry. P
        ''' must therefore already hold three instances, or a NullReferenceException follows.
        ''' </summary>
        Sub SetDefaultEC7(ByRef P() As PileResistanceFactors)
            Dim i As Integer, j As Integer
            ReDim Preserve P(2)
            For i = 0 To 2
                ' Resizing to 3 preserves any existing row values, but every one of the four rows
                ' is overwritten below, so the old values do not survive.
                ReDim Preserve P(i).NameR(3)
                ReDim Preserve P(i).GammaB(3)
                ReDim Preserve P(i).GammaS(3)
                ReDim Preserve P(i).GammaT(3)
                ReDim Preserve P(i).GammaST(3)
            Next i
            i = 0
            P(i).Name = "Partial factors for driven piles"
            P(i).PileType = 0
            j = 0
            ' Rows R2 and R3 are identical in all three entries of this table. The pile types
            ' differ only in rows R1 and R4.
            P(i).NameR(j) = "R" & j + 1
            P(i).GammaB(j) = 1
            P(i).GammaS(j) = 1
            P(i).GammaT(j) = 1
            ' For driven piles, row R1 leaves GammaB, GammaS and GammaT at 1, and only GammaST is
            ' raised.
            P(i).GammaST(j) = 1.25
            j = j + 1
            P(i).NameR(j) = "R" & j + 1
            P(i).GammaB(j) = 1.1
            P(i).GammaS(j) = 1.1
            P(i).GammaT(j) = 1.1
            P(i).GammaST(j) = 1.15
            j = j + 1
            P(i).NameR(j) = "R" & j + 1
            P(i).GammaB(j) = 1
            P(i).GammaS(j) = 1
            P(i).GammaT(j) = 1
            P(i).GammaST(j) = 1.1
            j = j + 1
            P(i).NameR(j) = "R" & j + 1
            P(i).GammaB(j) = 1.3
            P(i).GammaS(j) = 1.3
            P(i).GammaT(j) = 1.3
            P(i).GammaST(j) = 1.6

            i = 1
            P(i).Name = "Partial factors for bored piles"
            P(i).PileType = 1
            j = 0
            P(i).NameR(j) = "R" & j + 1
            ' Bored piles raise GammaB and GammaT in R1 while GammaS stays at 1. Their R4 row has
            ' the largest GammaB of the three types, 1.6 against 1.3 and 1.45.
            P(i).GammaB(j) = 1.25
            P(i).GammaS(j) = 1
            P(i).GammaT(j) = 1.15
            P(i).GammaST(j) = 1.25
            j = j + 1
            P(i).NameR(j) = "R" & j + 1
            P(i).GammaB(j) = 1.1
            P(i).GammaS(j) = 1.1
            P(i).GammaT(j) = 1.1
            P(i).GammaST(j) = 1.15
            j = j + 1
            P(i).NameR(j) = "R" & j + 1
            P(i).GammaB(j) = 1
            P(i).GammaS(j) = 1
            P(i).GammaT(j) = 1
            P(i).GammaST(j) = 1.1
            j = j + 1
            P(i).NameR(j) = "R" & j + 1
            P(i).GammaB(j) = 1.6
            P(i).GammaS(j) = 1.3
            P(i).GammaT(j) = 1.5
            P(i).GammaST(j) = 1.6

            i = 2
            P(i).Name = "Partial factors for CFA piles"
            ' CFA piles share PileType 0 with driven piles. Code that selects an entry by PileType
            ' alone cannot tell these two apart.
            P(i).PileType = 0
            j = 0
            P(i).NameR(j) = "R" & j + 1
            P(i).GammaB(j) = 1.1
            P(i).GammaS(j) = 1
            P(i).GammaT(j) = 1.1
            P(i).GammaST(j) = 1.25
            j = j + 1
            P(i).NameR(j) = "R" & j + 1
            P(i).GammaB(j) = 1.1
            P(i).GammaS(j) = 1.1
            P(i).GammaT(j) = 1.1
            P(i).GammaST(j) = 1.15
            j = j + 1
            P(i).NameR(j) = "R" & j + 1
            P(i).GammaB(j) = 1
            P(i).GammaS(j) = 1
            P(i).GammaT(j) = 1
            P(i).GammaST(j) = 1.1
            j = j + 1
            P(i).NameR(j) = "R" & j + 1
            P(i).GammaB(j) = 1.45
            P(i).GammaS(j) = 1.3
            P(i).GammaT(j) = 1.4
            P(i).GammaST(j) = 1.6

        End Sub

        ''' <summary>
        ''' Unlike SetDefaultEC7, each entry is created afresh with New(2), so P need not hold
        ''' instances and any previous objects are replaced. Each entry gets three rows, named
        ''' Usual, Unusual and Extreme. Within every entry the factors fall from Usual to Extreme,
        ''' for example 3, 2.25 and 1.7 in the first entry.
        ''' </summary>
        Sub SetDefaultServiceUSA(ByRef P() As PileResistanceFactors)
            Dim i As Integer, j As Integer
            ReDim Preserve P(2)
            For i = 0 To 2
                P(i) = New PileResistanceFactors(2)
            Next i
            i = 0
            P(i).Name = "Theoretical or empirical not verified by load test"
            P(i).PileType = -1 'either bored or driven
            j = 0
            P(i).NameR(j) = "Usual"
            P(i).GammaB(j) = 3
            P(i).GammaS(j) = 3
            P(i).GammaT(j) = 3
            P(i).GammaST(j) = 3
            j = j + 1
            P(i).NameR(j) = "Unusual"
            P(i).GammaB(j) = 2.25
            P(i).GammaS(j) = 2.25
            P(i).GammaT(j) = 2.25
            P(i).GammaST(j) = 2.25
            j = j + 1
            P(i).NameR(j) = "Extreme"
            P(i).GammaB(j) = 1.7
            P(i).GammaS(j) = 1.7
            P(i).GammaT(j) = 1.7
            P(i).GammaST(j) = 1.7

            i = 1
            P(i).Name = "Theoretical or empirical verified by pile driving analyzer"
            ' This is the only entry limited to PileType 0. In every row its GammaST keeps the
            ' values of the first entry, while the other three factors are lower, for example 3
            ' against 2.5 in the Usual row.
            P(i).PileType = 0
            j = 0
            P(i).NameR(j) = "Usual"
            P(i).GammaB(j) = 2.5
            P(i).GammaS(j) = 2.5
            P(i).GammaT(j) = 2.5
            P(i).GammaST(j) = 3
            j = j + 1
            P(i).NameR(j) = "Unusual"
            P(i).GammaB(j) = 1.9
            P(i).GammaS(j) = 1.9
            P(i).GammaT(j) = 1.9
            P(i).GammaST(j) = 2.25
            j = j + 1
            P(i).NameR(j) = "Extreme"
            P(i).GammaB(j) = 1.4
            P(i).GammaS(j) = 1.4
            P(i).GammaT(j) = 1.4
            P(i).GammaST(j) = 1.7

            i = 2
            ' This entry has the lowest factors of the three in every row.
            P(i).Name = "Theoretical or empirical verified by load test"
            P(i).PileType = -1
            j = 0
            P(i).NameR(j) = "Usual"
            P(i).GammaB(j) = 2
            P(i).GammaS(j) = 2
            P(i).GammaT(j) = 2
            P(i).GammaST(j) = 2
            j = j + 1
            P(i).NameR(j) = "Unusual"
            P(i).GammaB(j) = 1.5
            P(i).GammaS(j) = 1.5
            P(i).GammaT(j) = 1.5
            P(i).GammaST(j) = 1.5
            j = j + 1
            P(i).NameR(j) = "Extreme"
            P(i).GammaB(j) = 1.15
            P(i).GammaS(j) = 1.15
            P(i).GammaT(j) = 1.15
            P(i).GammaST(j) = 1.15
        End Sub

    End Class


    ''' <summary>
    ''' Groups a code's soil cases in S with its pile resistance tables in PileR. The two arrays are
    ''' sized independently of each other.
    ''' </summary>
    Public Structure General_SoilCode
        Public Name As String
        Public S() As SoilCodeCase
        Public PileR() As PileResistanceFactors
        Public HasGeneralCodeMode As Boolean
        Public GeneralCodeMode As Integer
    End Structure

    ''' <summary>
    ''' A value type holding only scalar fields, so assigning one SoilCodeCase to another copies
    ''' every factor and flag.
    ''' </summary>
    Public Structure SoilCodeCase
        Public Name As String
        Public Description As String
        '.............Global and partial factors for limit states
        Public F_Fr As Double
        Public F_C As Double
        Public F_Su As Double
        Public F_LV As Double
        Public F_LP As Double
        Public F_LVfavor As Double
        Public F_LPfavor As Double
        Public F_EQ As Double
        Public F_ANCH_T As Double
        Public F_ANCH_P As Double
        Public F_Wall As Double
        Public F_gSTAB As Double
        Public F_gDSTAB As Double
        Public F_RES As Double
        Public F_WaterDR As Double
        Public F_WaterRES As Double
        Public F_HYDgSTAB As Double
        Public F_HYDgDST As Double
        Public F_DriveEarth As Double

        Public UseWallFS As Boolean
        Public UseGlobalMultiplierInParatie As Boolean
        Public AllowFSgeoUSER As Boolean
        Public IsService As Boolean
        Public F_Qskin As Double
        Public F_QskinNails As Double
        Public F_QskinNailsTests As Double
        Public F_FrNailM As Double
        Public F_CnailM As Double
        Public F_SuNailM As Double

        Public F_PL As Double
        Public F_EksB As Double


        Public RcombPiles As Integer
        Public RcombHelical As Integer

        Public F_Slope As Double
        Public F_Bearing As Double
        Public F_Sliding As Double

        'gwall
        Public UseCustomGravityWallFactors As Boolean
        Public F_gWall_Bearing As Double
        Public F_gWall_Sliding As Double

        Public F_gBackFill_Bearing As Double
        Public F_gBackFill_Sliding As Double


        Public UseOnlyInSlope As Boolean
        Public UseInSlope As Boolean
        Public LinkCaseToSpecificSlopeCase As Boolean
        Public SlopeLinkCase As Integer


        Public UseFS_STR_Nails As Boolean
        Public FS_STR_NAILS As Double
        Public UseCustomFS_DriveActive As Boolean
        Public FS_DriveActive As Double
        Public UseCustomFS_DriveAtRest As Boolean
        Public FS_DriveAtRest As Double
        Public HasFSslopeRequirements As Boolean
        ''' <summary>
        ''' Six minimum slope safety factors are stored separately, distinguished by the numbered
        ''' suffixes 0 to 5 in their names.
        ''' </summary>
        Public FS_SlopeMinRequired_0General As Double
        Public FS_SlopeMinRequired_1Excavate As Double
        Public FS_SlopeMinRequired_2Temporary As Double
        Public FS_SlopeMinRequired_3Permanent As Double
        Public FS_SlopeMinRequired_4ExtremeEQK As Double
        Public FS_SlopeMinRequired_5ExtremeWater As Double

        Public UseSoilReinf_FS As Boolean
        Public FS_SteelStrip_Static As Double
        Public FS_SteelStrip_Eq As Double
        Public FS_SteelGrid_Static As Double
        Public FS_SteelGrid_Eq As Double
        Public FS_Geosynthetics_Static As Double
        Public FS_Geosynthetics_Eq As Double

        Public DivideRatEnd As Boolean
        Public UseFS_STR_SoinNailFacing As Boolean
        Public FS_STR_SoilNailFacing As Double
        Public FS_STR_SoilNailFacingPermanent As Double
    End Structure

End Module
