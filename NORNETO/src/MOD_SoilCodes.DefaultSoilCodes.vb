Imports DeepExCloud
Imports CBIOS4NET
Imports NORNETO.Global_Variables.NorneTo
Partial Module MOD_SoilCodes

    ''' <summary>
    ''' Fills S1 with the built-in code tables: nine codes at index 0 to 8, each with its own list
    ''' of named combinations in S. S1 is passed ByRef and resized without Preserve, so whatever the
    ''' caller held before is replaced, not merged. Every value below is either a literal or a copy
    ''' of another field of the same combination.
    ''' </summary>
    Public Sub Set_DefaultSoilCodes(ByRef S1() As General_SoilCode)
        ' i holds the code number being filled and is set again before each code's block, while c,
        ' declared further down, picks the combination within that code. Iu is read only when S1
        ' is sized, so it and the highest block index must agree. A block written for index 9
        ' while Iu is still 8 would fail with an out-of-range index on its first S1(i) access.
        Dim i As Integer, Iu As Integer
        ' a1 serves only as the object the SetDefault calls run on. The arrays it fills are passed
        ' in on each call.
        Dim a1 As New PileResistanceFactors(0)


        '°°°°°°
        Iu = 8 'N°of Soil Codes, Last Index Available

        ' ReDim takes an upper bound, so Iu = 8 gives nine codes, 0 to 8. Adding a code means
        ' raising Iu and adding a block with the next index. No element is created with New:
        ' fields such as S and Name are set on S1(i) at once, which only works because each
        ' element exists as soon as the array is sized.
        ReDim S1(Iu)


        ' The position in S1 is the code number, with 0 kept for "no code assigned". Moving a code
        ' to another index changes which code number it answers to. ReDim Preserve on the still
        ' unset S array simply creates it, here with one combination.
        ReDim Preserve S1(0).S(0) '0 as Code=0 (i.e. default, no code assigned)
        ' From here code 0 is written both through S1(0) and through S1(i). The two forms reach
        ' the same element only while i is 0, which lasts until the EC7 1997 block sets i to 1. A
        ' line moved out of this block therefore has to be rewritten with a literal index, or it
        ' lands on whatever code i names at its new place.
        i = 0
        S1(0).Name = "Default"
        ' Code 0 is the only code that assigns False to HasGeneralCodeMode. Codes 1 to 5, 7 and 8
        ' all assign True.
        S1(i).HasGeneralCodeMode = False 'TRUE= Safety factors are expressed in terms of General soil Code.
        S1(i).GeneralCodeMode = 0 'Uses the first given code if more general soil Code modes link to it.

        '--- SERVICE FACTORS ---------
        Dim c As Integer = 0
        ' The default code has a single combination with every factor at 1, so analyses run with
        ' it use unfactored values.
        S1(0).S(c).Name = "Service Factors"
        ' Every factor in this combination is a literal 1 and none is copied from another field,
        ' so each can be changed on its own. The EC7 blocks below rely on a copy order between
        ' F_Su and the skin factors instead.
        S1(0).S(c).F_C = 1
        S1(0).S(c).F_Fr = 1
        S1(0).S(c).F_Su = 1
        ' F_EQ takes only the values 0 and 1 in this table. It is 0 in DA-1, DA-2 and DA-3 of both
        ' EC7 sets, Italian Comb. 1 and 2, Greek DA-2*, the three DIN GZ1B entries, AASHTO
        ' Strength Ia, Ib and II, and both BSEN entries. Every other combination, this one
        ' included, uses 1.
        S1(0).S(c).F_EQ = 1
        S1(0).S(c).F_LP = 1
        S1(0).S(c).F_LV = 1
        S1(0).S(c).F_ANCH_P = 1
        S1(0).S(c).F_ANCH_T = 1
        ' F_Wall, F_WaterRES and F_EksB are 1 in every combination this sub fills, so no code in
        ' the table varies them.
        S1(0).S(c).F_Wall = 1
        ' F_gDSTAB and F_gSTAB are both 1 here, in all five Italian entries, in all five AASHTO
        ' entries and in DIN GZ2. The EC7 sets, BSEN, the Greek code and XP P 94 use 1.1 with 0.9
        ' throughout. The remaining DIN entries keep F_gDSTAB at 1 with F_gSTAB at 0.9 or 0.95.
        S1(0).S(c).F_gDSTAB = 1
        S1(0).S(c).F_gSTAB = 1
        S1(0).S(c).F_RES = 1
        S1(0).S(c).F_WaterDR = 1
        S1(0).S(c).F_WaterRES = 1
        S1(0).S(c).F_HYDgDST = 1
        S1(0).S(c).F_HYDgSTAB = 1
        S1(0).S(c).F_DriveEarth = 1
        ' UseGlobalMultiplierInParatie is True only in DA-1 Comb. 1 and DA-2 of both EC7 sets,
        ' BSEN Comb. 1, Italian Comb. 1, Greek DA-2* and the three DIN GZ1B entries. Greek DA-3
        ' and the non-service AASHTO entries reach F_DriveEarth 1.35 with the flag False, so the
        ' flag is set per entry and is not derived from that factor.
        S1(0).S(c).UseGlobalMultiplierInParatie = False
        S1(0).S(c).F_LPfavor = 1
        S1(0).S(c).F_LVfavor = 1
        ' UseWallFS is False only here and in the five AASHTO combinations. Every other
        ' combination sets it True.
        S1(0).S(c).UseWallFS = False
        ' AllowFSgeoUSER is True here and in all five AASHTO entries. It is also True in EC7 DA-1
        ' Comb. 1 and DA-2 of both sets, BSEN Comb. 1, Italian Comb. 1 and Greek DA-2*, all of
        ' which keep F_C, F_Fr and F_Su at 1. Greek EQU, Italian EQK - STR and DIN GZ2 also have
        ' unit soil factors but set it False, so the flag is chosen entry by entry.
        S1(0).S(c).AllowFSgeoUSER = True
        ' IsService is True only here and in AASHTO "Service I". Every other combination in this
        ' table sets it to False.
        S1(0).S(c).IsService = True
        S1(0).S(c).F_Qskin = 1
        S1(0).S(c).F_QskinNails = 1
        S1(0).S(c).F_QskinNailsTests = 1
        S1(0).S(c).F_CnailM = 1
        S1(0).S(c).F_FrNailM = 1
        S1(0).S(c).F_SuNailM = 1
        S1(0).S(c).F_PL = 1
        S1(0).S(c).F_EksB = 1
        '---------------------------
        S1(0).S(c).FS_SteelStrip_Static = 1
        ' These plain 1s, together with the static steel-strip value just above, are the same six
        ' values the Else branch gives every later combination whose UseSoilReinf_FS is False.
        S1(0).S(c).FS_SteelStrip_Eq = 1
        S1(0).S(c).FS_SteelGrid_Static = 1
        S1(0).S(c).FS_SteelGrid_Eq = 1
        S1(0).S(c).FS_Geosynthetics_Static = 1
        S1(0).S(c).FS_Geosynthetics_Eq = 1
        '------------------

        'PILE RESISTANCE FACTORS
        ReDim S1(0).PileR(2)
        ' Each of the three PileR entries, 0 to 2, is created with New before the defaults call,
        ' so that call never gets a Nothing element. The same steps repeat for every code that
        ' carries pile factors.
        For p = 0 To S1(0).PileR.GetUpperBound(0)
            ' Each pass of the loop creates a separate instance, so the three PileR entries never
            ' share one object. The defaults call that follows receives the array with all three
            ' slots already filled.
            S1(0).PileR(p) = New PileResistanceFactors(2)
        Next
        ' Code 0 and AASHTO use SetDefaultServiceUSA. Codes 1 to 4 and 8 use SetDefaultEC7. XP P
        ' 94 and DIN get no PileR in this sub, so theirs stays Nothing after ReDim S1.
        a1.SetDefaultServiceUSA(S1(0).PileR)

        ' RcombPiles equals RcombHelical in every combination except those of code 0 and AASHTO,
        ' which both pair 0 with 2. Those are also the two codes whose PileR is filled by
        ' SetDefaultServiceUSA. Across the table both selectors take only the values 0 to 3.
        S1(0).S(c).RcombPiles = 0
        S1(0).S(c).RcombHelical = 2

        ' F_Slope, F_Bearing and F_Sliding are 1 here. Across the table they exceed 1 only in the
        ' EC7 DA-2 entries and Greek DA-2* (1.1, 1.4, 1.1), in the two XP P 94 220 fundamental
        ' entries (F_Slope 1.1) and in the AASHTO Strength and Extreme entries (F_Bearing 1.82).
        S1(0).S(c).F_Slope = 1
        S1(0).S(c).F_Bearing = 1
        S1(0).S(c).F_Sliding = 1
        S1(0).S(c).UseOnlyInSlope = False
        S1(0).S(c).UseInSlope = True
        ' FS_STR_NAILS is 1 in every combination whose UseFS_STR_Nails is False. A different value
        ' appears only where the flag is True: 1.15 in the three DIN GZ1C entries and 2 in AASHTO
        ' Service I.
        S1(0).S(c).UseFS_STR_Nails = False
        S1(0).S(c).FS_STR_NAILS = 1
        'Service FS Req.
        S1(i).S(c).UseOnlyInSlope = False
        S1(i).S(c).UseInSlope = True
        S1(i).S(c).UseCustomFS_DriveActive = False
        S1(i).S(c).FS_DriveActive = 1
        S1(i).S(c).UseCustomFS_DriveAtRest = False
        S1(i).S(c).FS_DriveAtRest = 1
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = False
        ' SlopeLinkCase is 0 in every combination whose LinkCaseToSpecificSlopeCase is False, so a
        ' nonzero index only ever appears together with a True flag. The True cases are Greek
        ' DA-2* and EQU, both pointing at index 2, and the three DIN GZ1B entries, which use c +
        ' 3.
        S1(i).S(c).SlopeLinkCase = 0
        S1(i).S(c).HasFSslopeRequirements = False
        ' Every combination sets all six slope minimums. Where a category gets no figure of its
        ' own, this table uses -1. Code 0 is the only one with the general minimum at -1 as well,
        ' and HasFSslopeRequirements is False.
        S1(i).S(c).FS_SlopeMinRequired_0General = -1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = -1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = -1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = -1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = -1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = -1
        S1(i).S(c).DivideRatEnd = False
        ' Code 0 is the only code with UseFS_STR_SoinNailFacing False and both facing factors at
        ' 1. Every other combination sets the flag True.
        S1(i).S(c).FS_STR_SoilNailFacing = 1
        S1(i).S(c).UseFS_STR_SoinNailFacing = False
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1

        ' Each later code follows the same steps: set i, size S1(i).S with ReDim Preserve, write
        ' the code's Name and mode fields, then fill one combination at a time after setting c.
        ' Within a code block the code is always reached as S1(i), so a block can be moved to
        ' another code number by changing only i.
        i = 1 'Eurocode 7- 2004
        ' S(4) gives five combinations, 0 to 4. ReDim Preserve on the unset array simply creates
        ' it.
        ReDim Preserve S1(i).S(4)
        S1(i).Name = "EC7, 1997"
        S1(i).HasGeneralCodeMode = True
        S1(i).GeneralCodeMode = 0

        'ONLY STR
        c = 0
        ' This block reaches combination 0 both as S(0) and as S(c). If it is copied to build
        ' another combination, the literal S(0) lines must change together with c, or they keep
        ' overwriting combination 0.
        S1(i).S(0).Name = "DA-1, Comb. 1: A1 + M1 + R1"
        S1(i).S(0).Description = "STR case 1 for Eurocode 7, 1997)"

        ' Combination 0 leaves F_C, F_Fr and F_Su at 1 and factors other fields instead: F_LP,
        ' F_WaterDR, F_HYDgDST and F_DriveEarth at 1.35 and F_LV at 1.5. Comb. 2 below reverses
        ' this. It raises the three soil factors and returns F_LP, F_WaterDR and F_DriveEarth to
        ' 1, while F_HYDgDST stays at 1.35.
        S1(i).S(0).F_C = 1
        S1(i).S(0).F_Fr = 1
        S1(i).S(0).F_Su = 1
        S1(i).S(0).F_EQ = 0
        ' F_LP 1.35 with F_LV 1.5 is the pair used by DA-1 Comb. 1 and DA-2 in both EC7 sets, by
        ' the 2007 DA-3, by Greek DA-2* and DA-3 and by BSEN Comb. 1. No other combination uses
        ' that pair.
        S1(i).S(0).F_LP = 1.35
        S1(i).S(0).F_LV = 1.5
        S1(i).S(0).F_ANCH_P = 1.1
        S1(i).S(0).F_ANCH_T = 1.1
        S1(i).S(0).F_Wall = 1
        S1(i).S(0).F_gDSTAB = 1.1
        S1(i).S(0).F_gSTAB = 0.9
        S1(i).S(0).F_RES = 1
        ' F_WaterDR equals F_DriveEarth here and in most of the table. Both are 1.35 in DA-1 Comb.
        ' 1, DA-2, Greek DA-2* and Greek DA-3, 1.3 in Italian Comb. 1, and 1 elsewhere. The only
        ' combinations where the two differ are DIN GZ1B LC2 and LC3 and the four non-service
        ' AASHTO entries.
        S1(i).S(0).F_WaterDR = 1.35
        S1(i).S(0).F_WaterRES = 1
        S1(i).S(0).F_HYDgDST = 1.35
        S1(i).S(0).F_HYDgSTAB = 0.9
        S1(i).S(0).F_DriveEarth = 1.35
        S1(i).S(0).UseGlobalMultiplierInParatie = True
        S1(i).S(0).F_LPfavor = 1
        ' Favourable variable load gets a factor of 0 in every combination except the two
        ' unfactored service ones, code 0 and AASHTO Service I, which use 1.
        S1(i).S(0).F_LVfavor = 0
        S1(i).S(0).UseWallFS = True
        S1(i).S(0).AllowFSgeoUSER = True
        S1(i).S(0).IsService = False
        ' F_Qskin copies F_Su and F_QskinNails copies F_Qskin, so both must follow F_Su. With F_Su
        ' = 1 all three are 1.
        S1(i).S(0).F_Qskin = S1(i).S(0).F_Su
        S1(i).S(0).F_QskinNails = S1(i).S(0).F_Qskin
        ' c is 0 here, so S(c) and S(0) address the same combination.
        S1(i).S(c).F_CnailM = 1
        S1(i).S(c).F_FrNailM = 1
        S1(i).S(c).F_SuNailM = 1
        S1(i).S(c).F_PL = 1
        S1(i).S(c).F_EksB = 1
        ReDim S1(i).PileR(2)
        For p = 0 To S1(i).PileR.GetUpperBound(0)
            S1(i).PileR(p) = New PileResistanceFactors(2)
        Next
        ' PileR belongs to the code, not to a combination. It is filled once per code even though
        ' the call sits inside combination 0's block, so moving or removing this combination must
        ' keep these steps.
        a1.SetDefaultEC7(S1(i).PileR)
        S1(i).S(0).RcombPiles = 0
        S1(i).S(0).RcombHelical = 0
        S1(i).S(0).F_Slope = 1
        S1(i).S(0).F_Bearing = 1
        S1(i).S(0).F_Sliding = 1
        S1(i).S(0).UseOnlyInSlope = False
        S1(i).S(0).UseInSlope = True
        S1(i).S(c).UseFS_STR_Nails = False
        S1(i).S(c).FS_STR_NAILS = 1
        S1(i).S(c).UseCustomFS_DriveActive = False
        S1(i).S(c).FS_DriveActive = 1
        S1(i).S(c).UseCustomFS_DriveAtRest = False
        S1(i).S(c).FS_DriveAtRest = 1
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = False
        S1(i).S(c).SlopeLinkCase = 0
        ' Only the general minimum, 1, is given here. The other five categories hold -1, the value
        ' this table uses wherever a category gets no figure.
        S1(i).S(c).HasFSslopeRequirements = True
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = -1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = -1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = -1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = -1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = -1
        S1(i).S(c).DivideRatEnd = False
        ' The soil-nail facing factor has a temporary value and a permanent one. The temporary
        ' value is 1.35 here and 1.3 in the Italian set, while the permanent one is 1.5 in every
        ' code but 0.
        S1(i).S(c).FS_STR_SoilNailFacing = 1.35
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5
        ' UseSoilReinf_FS is set to a constant just above the If, so only one branch ever runs for
        ' this combination. Both branches are kept so that flipping the flag switches the
        ' reinforcement factors. They change from all 1 to the listed set: steel strip 0.75 static
        ' and 1 seismic, steel grid 0.65 and 0.85, geosynthetics 0.9 and 1.2. Every combination
        ' below repeats this pattern.
        S1(i).S(c).UseSoilReinf_FS = False
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If


        c = 1
        S1(i).S(c).Name = "DA-1, Comb. 2: A2 + M2 + R1"
        ' DA-1 Comb. 2 factors the soil strengths (F_C 1.4, F_Fr 1.25, F_Su 1.4) and uses F_LP 1
        ' with F_LV 1.3. F_WaterDR and F_DriveEarth drop to 1.
        S1(i).S(c).F_C = 1.4
        S1(i).S(c).F_Fr = 1.25
        S1(i).S(c).F_Su = 1.4
        S1(i).S(c).F_EQ = 0
        S1(i).S(c).F_LP = 1
        S1(i).S(c).F_LV = 1.3
        S1(i).S(c).F_ANCH_P = 1.1
        S1(i).S(c).F_ANCH_T = 1.1
        S1(i).S(c).F_Wall = 1
        S1(i).S(c).F_gDSTAB = 1.1
        S1(i).S(c).F_gSTAB = 0.9
        S1(i).S(c).F_RES = 1

        S1(i).S(c).F_WaterDR = 1
        S1(i).S(c).F_WaterRES = 1
        ' F_HYDgDST 1.35 with F_HYDgSTAB 0.9 holds in all five combinations of the 1997 set. The
        ' 2007 set drops F_HYDgDST to 1 in its EQU entry only.
        S1(i).S(c).F_HYDgDST = 1.35
        S1(i).S(c).F_HYDgSTAB = 0.9
        S1(i).S(c).F_DriveEarth = 1
        S1(i).S(c).UseGlobalMultiplierInParatie = False
        S1(i).S(c).F_LPfavor = 1
        S1(i).S(c).F_LVfavor = 0
        S1(i).S(c).UseWallFS = True
        S1(i).S(c).AllowFSgeoUSER = False
        S1(i).S(c).IsService = False
        ' "* 1" leaves the value unchanged. F_Qskin follows F_Su, so it must come after F_Su is
        ' set: here 1.4 gives F_Qskin 1.4, and F_QskinNails copies that further down.
        S1(i).S(c).F_Qskin = S1(i).S(c).F_Su * 1
        ' The nail factors here are 1.35 and 1.7, while F_SuNailM copies F_Su (1.4). F_SuNailM
        ' must therefore stay after F_Su.
        S1(i).S(c).F_FrNailM = 1.35
        S1(i).S(c).F_CnailM = 1.7
        S1(i).S(c).F_SuNailM = S1(i).S(c).F_Su
        S1(i).S(c).F_PL = 1
        S1(i).S(c).F_EksB = 1
        S1(i).S(c).F_QskinNails = S1(i).S(c).F_Qskin
        'Service FS Req.
        S1(i).S(c).RcombPiles = 3
        S1(i).S(c).RcombHelical = 3
        S1(i).S(c).F_Slope = 1
        S1(i).S(c).F_Bearing = 1
        S1(i).S(c).F_Sliding = 1
        S1(i).S(c).UseOnlyInSlope = False
        S1(i).S(c).UseInSlope = True
        S1(i).S(c).UseFS_STR_Nails = False
        S1(i).S(c).FS_STR_NAILS = 1
        S1(i).S(c).UseCustomFS_DriveActive = False
        S1(i).S(c).FS_DriveActive = 1
        S1(i).S(c).UseCustomFS_DriveAtRest = False
        S1(i).S(c).FS_DriveAtRest = 1
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = False
        S1(i).S(c).SlopeLinkCase = 0
        S1(i).S(c).HasFSslopeRequirements = True
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = -1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = -1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = -1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = -1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = -1
        S1(i).S(c).DivideRatEnd = False
        S1(i).S(c).FS_STR_SoilNailFacing = 1.35
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5

        S1(i).S(c).UseSoilReinf_FS = False
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If


        '--- 
        c = 2
        S1(i).S(c).Name = "DA-2: A1 + M1 + R2"
        ' DA-2 repeats every factor of combination 0 except F_RES (1.4 against 1), the two
        ' selectors (1 against 0) and the three slope, bearing and sliding factors set below.
        S1(i).S(c).F_C = 1
        S1(i).S(c).F_Fr = 1
        S1(i).S(c).F_Su = 1
        S1(i).S(c).F_EQ = 0
        S1(i).S(c).F_LP = 1.35
        S1(i).S(c).F_LV = 1.5
        S1(i).S(c).F_ANCH_P = 1.1
        S1(i).S(c).F_ANCH_T = 1.1
        S1(i).S(c).F_Wall = 1
        S1(i).S(c).F_gDSTAB = 1.1
        S1(i).S(c).F_gSTAB = 0.9
        ' Within the 1997 set F_RES is 1.4 in DA-2 and DA-3 and 1 in the other three combinations.
        S1(i).S(c).F_RES = 1.4
        S1(i).S(c).F_WaterDR = 1.35
        S1(i).S(c).F_WaterRES = 1
        S1(i).S(c).F_HYDgDST = 1.35
        S1(i).S(c).F_HYDgSTAB = 0.9
        S1(i).S(c).F_DriveEarth = 1.35
        S1(i).S(c).UseGlobalMultiplierInParatie = True
        S1(i).S(c).F_LPfavor = 1
        S1(i).S(c).F_LVfavor = 0
        S1(i).S(c).UseWallFS = True
        S1(i).S(c).AllowFSgeoUSER = True
        S1(i).S(c).IsService = False
        S1(i).S(c).F_Qskin = S1(i).S(c).F_Su * 1
        S1(i).S(c).F_QskinNails = S1(i).S(c).F_Qskin
        S1(i).S(c).RcombPiles = 1
        S1(i).S(c).RcombHelical = 1
        ' DA-2 is the only EC7 combination with F_Slope, F_Bearing and F_Sliding above 1, at 1.1,
        ' 1.4 and 1.1. The same figures recur in the 2007 DA-2 and in Greek DA-2*.
        S1(i).S(c).F_Slope = 1.1
        S1(i).S(c).F_Bearing = 1.4
        S1(i).S(c).F_Sliding = 1.1
        S1(i).S(c).UseOnlyInSlope = False
        S1(i).S(c).UseInSlope = True
        S1(i).S(c).F_FrNailM = 1
        S1(i).S(c).F_CnailM = 1
        S1(i).S(c).F_SuNailM = 1
        S1(i).S(c).F_PL = 1
        S1(i).S(c).F_EksB = 1

        S1(i).S(c).F_QskinNails = S1(i).S(c).F_Qskin

        'FS PANNELLI
        S1(i).S(c).UseFS_STR_Nails = False
        S1(i).S(c).FS_STR_NAILS = 1
        S1(i).S(c).UseCustomFS_DriveActive = False
        S1(i).S(c).FS_DriveActive = 1
        S1(i).S(c).UseCustomFS_DriveAtRest = False
        S1(i).S(c).FS_DriveAtRest = 1
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = False
        S1(i).S(c).SlopeLinkCase = 0
        S1(i).S(c).HasFSslopeRequirements = True
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = -1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = -1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = -1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = -1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = -1
        S1(i).S(c).DivideRatEnd = False
        S1(i).S(c).FS_STR_SoilNailFacing = 1.35
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5

        S1(i).S(c).UseSoilReinf_FS = False
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If


        '--- 
        c = 3
        ' DA-3 pairs the raised soil factors with F_LP 1.5 and F_LV 1.35. Anchors get 1 instead of
        ' 1.1, and F_PL is 1.9.
        S1(i).S(c).Name = "DA-3: (A1* or A1+) + M2 + R3"
        S1(i).S(c).F_C = 1.4
        S1(i).S(c).F_Fr = 1.25
        S1(i).S(c).F_Su = 1.4
        S1(i).S(c).F_EQ = 0
        S1(i).S(c).F_LP = 1.5
        S1(i).S(c).F_LV = 1.35
        S1(i).S(c).F_ANCH_P = 1
        S1(i).S(c).F_ANCH_T = 1
        S1(i).S(c).F_Wall = 1
        S1(i).S(c).F_gDSTAB = 1.1
        S1(i).S(c).F_gSTAB = 0.9
        S1(i).S(c).F_RES = 1.4
        S1(i).S(c).F_WaterDR = 1
        S1(i).S(c).F_WaterRES = 1
        S1(i).S(c).F_HYDgDST = 1.35
        S1(i).S(c).F_HYDgSTAB = 0.9
        S1(i).S(c).F_DriveEarth = 1
        S1(i).S(c).UseGlobalMultiplierInParatie = False
        S1(i).S(c).F_LPfavor = 1
        S1(i).S(c).F_LVfavor = 0
        S1(i).S(c).UseWallFS = True
        S1(i).S(c).AllowFSgeoUSER = False
        S1(i).S(c).IsService = False
        S1(i).S(c).F_Qskin = S1(i).S(c).F_Su * 1
        S1(i).S(c).F_QskinNails = S1(i).S(c).F_Qskin
        S1(i).S(c).RcombPiles = 2
        S1(i).S(c).RcombHelical = 2
        S1(i).S(c).F_Slope = 1
        S1(i).S(c).F_Bearing = 1
        S1(i).S(c).F_Sliding = 1
        S1(i).S(c).UseOnlyInSlope = False
        S1(i).S(c).UseInSlope = True
        S1(i).S(c).F_FrNailM = 1.35
        S1(i).S(c).F_CnailM = 1.7
        ' F_SuNailM is the literal 1.4 here, whereas Comb. 2 copies F_Su into it. Both give 1.4 as
        ' the table stands, but only in Comb. 2 would a change to F_Su carry over.
        S1(i).S(c).F_SuNailM = 1.4
        ' F_PL 1.9 is the highest value in the 1997 set. EQU uses 1.1 and the other three
        ' combinations use 1.
        S1(i).S(c).F_PL = 1.9
        S1(i).S(c).F_EksB = 1
        S1(i).S(c).F_QskinNails = S1(i).S(c).F_Qskin

        'FS PANNELLI
        S1(i).S(c).UseFS_STR_Nails = False
        S1(i).S(c).FS_STR_NAILS = 1
        S1(i).S(c).UseCustomFS_DriveActive = False
        S1(i).S(c).FS_DriveActive = 1
        S1(i).S(c).UseCustomFS_DriveAtRest = False
        S1(i).S(c).FS_DriveAtRest = 1
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = False
        S1(i).S(c).SlopeLinkCase = 0
        S1(i).S(c).HasFSslopeRequirements = True
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = -1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = -1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = -1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = -1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = -1
        S1(i).S(c).DivideRatEnd = False
        S1(i).S(c).FS_STR_SoilNailFacing = 1.35
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5

        S1(i).S(c).UseSoilReinf_FS = False
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If


        '---
        c = 4
        ' The EQU combination is the only EC7 1997 one with F_EQ = 1; the other four use 0. Its
        ' nail factors, 1.1, 1.4 and 1.2, are the lowest of the set.
        S1(i).S(c).Name = "EQU: M2 + R1"
        S1(i).S(c).F_C = 1.4
        S1(i).S(c).F_Fr = 1.25
        S1(i).S(c).F_Su = 1.4
        S1(i).S(c).F_EQ = 1
        S1(i).S(c).F_LP = 1
        S1(i).S(c).F_LV = 1.3
        S1(i).S(c).F_ANCH_P = 1.1
        S1(i).S(c).F_ANCH_T = 1.1
        S1(i).S(c).F_Wall = 1
        S1(i).S(c).F_gDSTAB = 1.1
        S1(i).S(c).F_gSTAB = 0.9
        S1(i).S(c).F_RES = 1
        S1(i).S(c).F_WaterDR = 1
        S1(i).S(c).F_WaterRES = 1
        S1(i).S(c).F_HYDgDST = 1.35
        S1(i).S(c).F_HYDgSTAB = 0.9
        S1(i).S(c).F_DriveEarth = 1
        S1(i).S(c).UseGlobalMultiplierInParatie = False
        S1(i).S(c).F_LPfavor = 1
        S1(i).S(c).F_LVfavor = 0
        S1(i).S(c).UseWallFS = True
        S1(i).S(c).AllowFSgeoUSER = False
        S1(i).S(c).IsService = False
        S1(i).S(c).F_Qskin = S1(i).S(c).F_Su * 1
        S1(i).S(c).F_QskinNails = S1(i).S(c).F_Qskin
        S1(i).S(c).RcombPiles = 0
        S1(i).S(c).RcombHelical = 0
        S1(i).S(c).F_Slope = 1
        S1(i).S(c).F_Bearing = 1
        S1(i).S(c).F_Sliding = 1
        S1(i).S(c).UseOnlyInSlope = False
        S1(i).S(c).UseInSlope = True
        S1(i).S(c).F_FrNailM = 1.1
        S1(i).S(c).F_CnailM = 1.4
        S1(i).S(c).F_SuNailM = 1.2
        S1(i).S(c).F_PL = 1.1
        S1(i).S(c).F_EksB = 1
        S1(i).S(c).F_QskinNails = S1(i).S(c).F_Qskin

        'FS PANNELLI
        S1(i).S(c).UseFS_STR_Nails = False
        S1(i).S(c).FS_STR_NAILS = 1
        S1(i).S(c).UseCustomFS_DriveActive = False
        S1(i).S(c).FS_DriveActive = 1
        S1(i).S(c).UseCustomFS_DriveAtRest = False
        S1(i).S(c).FS_DriveAtRest = 1
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = False
        S1(i).S(c).SlopeLinkCase = 0
        S1(i).S(c).HasFSslopeRequirements = True
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = -1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = -1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = -1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = -1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = -1
        S1(i).S(c).DivideRatEnd = False
        S1(i).S(c).FS_STR_SoilNailFacing = 1.35
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5

        S1(i).S(c).UseSoilReinf_FS = False
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If

        '-----------
        '=========================
        '=========================
        '=========================
        i = 2
        ' The 2007 set differs from the 1997 one in several factors. F_C in the factored-soil
        ' combinations is 1.25 instead of 1.4. DA-3 swaps the load factors to 1.35 and 1.5. EQU
        ' drops F_LV and F_HYDgDST to 1.
        S1(i).Name = "EC7, 2007"
        S1(i).HasGeneralCodeMode = True
        S1(i).GeneralCodeMode = 0
        ' Here S is sized after the name and mode fields, whereas code 1 sizes it first. Either
        ' order works, because Name, HasGeneralCodeMode and GeneralCodeMode sit on S1(i) itself
        ' and not in S. Only the S(c) writes need the array to exist.
        ReDim Preserve S1(i).S(4)
        c = 0
        S1(i).S(c).Name = "DA-1, Comb. 1: A1 + M1 + R1"
        S1(i).S(c).Description = "STR combination 1 for Eurocode 7"
        ' Combination 0 carries exactly the factors of DA-1 Comb. 1 in the 1997 set, pile
        ' selectors and slope fields included. Only the Description text differs.
        S1(i).S(c).F_C = 1
        S1(i).S(c).F_Fr = 1
        S1(i).S(c).F_Su = 1
        S1(i).S(c).F_EQ = 0
        S1(i).S(c).F_LP = 1.35
        S1(i).S(c).F_LV = 1.5
        S1(i).S(c).F_ANCH_P = 1.1
        S1(i).S(c).F_ANCH_T = 1.1
        S1(i).S(c).F_Wall = 1
        S1(i).S(c).F_gDSTAB = 1.1
        S1(i).S(c).F_gSTAB = 0.9
        S1(i).S(c).F_RES = 1

        S1(i).S(c).F_WaterDR = 1.35
        S1(i).S(c).F_WaterRES = 1
        S1(i).S(c).F_HYDgDST = 1.35
        S1(i).S(c).F_HYDgSTAB = 0.9
        S1(i).S(c).F_DriveEarth = 1.35
        S1(i).S(c).UseGlobalMultiplierInParatie = True
        S1(i).S(c).F_LPfavor = 1
        S1(i).S(c).F_LVfavor = 0
        S1(i).S(c).UseWallFS = True
        S1(i).S(c).AllowFSgeoUSER = True
        S1(i).S(c).IsService = False
        S1(i).S(c).F_Qskin = S1(i).S(c).F_Su * 1
        S1(i).S(c).F_QskinNails = S1(i).S(c).F_Qskin
        ReDim S1(i).PileR(2)
        For p = 0 To S1(i).PileR.GetUpperBound(0)
            S1(i).PileR(p) = New PileResistanceFactors(2)
        Next
        ' As for code 1, PileR is filled once for the whole code from inside combination 0's
        ' block.
        a1.SetDefaultEC7(S1(i).PileR)

        S1(i).S(c).RcombPiles = 0
        S1(i).S(c).RcombHelical = 0
        S1(i).S(c).F_Slope = 1
        S1(i).S(c).F_Bearing = 1
        S1(i).S(c).F_Sliding = 1
        S1(i).S(c).UseOnlyInSlope = False
        S1(i).S(c).UseInSlope = True
        S1(i).S(c).F_FrNailM = 1
        S1(i).S(c).F_CnailM = 1
        S1(i).S(c).F_SuNailM = 1
        S1(i).S(c).F_PL = 1
        S1(i).S(c).F_EksB = 1
        S1(i).S(c).F_QskinNails = S1(i).S(c).F_Qskin

        'FS PANNELLI
        S1(i).S(c).UseFS_STR_Nails = False
        S1(i).S(c).FS_STR_NAILS = 1
        S1(i).S(c).UseCustomFS_DriveActive = False
        S1(i).S(c).FS_DriveActive = 1
        S1(i).S(c).UseCustomFS_DriveAtRest = False
        S1(i).S(c).FS_DriveAtRest = 1
        S1(i).S(c).LinkCaseToSpecificSlopeCase = False
        S1(i).S(c).SlopeLinkCase = 0
        S1(i).S(c).HasFSslopeRequirements = True
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = -1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = -1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = -1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = -1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = -1
        S1(i).S(c).DivideRatEnd = False
        S1(i).S(c).FS_STR_SoilNailFacing = 1.35
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5

        S1(i).S(c).UseSoilReinf_FS = False
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If


        ' F_C is 1.25 here against 1.4 in the 1997 set. The nail factors are 1.35, 1.6 and 1.45,
        ' and F_PL is 1.9 instead of 1.
        c = 1
        S1(i).S(c).Name = "DA-1, Comb. 2: A2 + M2 + R1"
        S1(i).S(c).Description = "STR combination 2 for Eurocode 7"
        S1(i).S(c).F_C = 1.25
        S1(i).S(c).F_Fr = 1.25
        S1(i).S(c).F_Su = 1.4
        S1(i).S(c).F_EQ = 0
        S1(i).S(c).F_LP = 1
        S1(i).S(c).F_LV = 1.3
        S1(i).S(c).F_ANCH_P = 1.1
        S1(i).S(c).F_ANCH_T = 1.1
        S1(i).S(c).F_Wall = 1
        S1(i).S(c).F_gDSTAB = 1.1
        S1(i).S(c).F_gSTAB = 0.9
        S1(i).S(c).F_RES = 1

        S1(i).S(c).F_WaterDR = 1
        S1(i).S(c).F_WaterRES = 1
        S1(i).S(c).F_HYDgDST = 1.35
        S1(i).S(c).F_HYDgSTAB = 0.9
        S1(i).S(c).F_DriveEarth = 1
        S1(i).S(c).UseGlobalMultiplierInParatie = False
        S1(i).S(c).F_LPfavor = 1
        S1(i).S(c).F_LVfavor = 0
        S1(i).S(c).UseWallFS = True
        S1(i).S(c).AllowFSgeoUSER = False
        S1(i).S(c).IsService = False
        ' With F_Su at 1.4, F_Qskin and F_QskinNails both come out at 1.4 even though F_C has
        ' fallen to 1.25. The skin chain follows F_Su alone.
        S1(i).S(c).F_Qskin = S1(i).S(c).F_Su * 1
        S1(i).S(c).F_QskinNails = S1(i).S(c).F_Qskin
        S1(i).S(c).RcombPiles = 3
        S1(i).S(c).RcombHelical = 3

        S1(i).S(c).F_Slope = 1
        S1(i).S(c).F_Bearing = 1
        S1(i).S(c).F_Sliding = 1
        S1(i).S(c).UseOnlyInSlope = False
        S1(i).S(c).UseInSlope = True
        S1(i).S(c).F_FrNailM = 1.35
        S1(i).S(c).F_CnailM = 1.6
        S1(i).S(c).F_SuNailM = 1.45
        S1(i).S(c).F_PL = 1.9
        S1(i).S(c).F_EksB = 1
        S1(i).S(c).F_QskinNails = S1(i).S(c).F_Qskin

        'FS PANNELLI
        S1(i).S(c).UseFS_STR_Nails = False
        S1(i).S(c).FS_STR_NAILS = 1
        S1(i).S(c).UseCustomFS_DriveActive = False
        S1(i).S(c).FS_DriveActive = 1
        S1(i).S(c).UseCustomFS_DriveAtRest = False
        S1(i).S(c).FS_DriveAtRest = 1
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = False
        S1(i).S(c).SlopeLinkCase = 0
        S1(i).S(c).HasFSslopeRequirements = True
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = -1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = -1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = -1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = -1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = -1
        S1(i).S(c).DivideRatEnd = False
        S1(i).S(c).FS_STR_SoilNailFacing = 1.35
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5

        S1(i).S(c).UseSoilReinf_FS = False
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If

        c = 2
        S1(i).S(c).Name = "DA-2: A1 + M1 + R2"
        S1(i).S(c).Description = "GEO failure state for design approach 2 according to Eurocode 7"
        ' Apart from the Description, DA-2 here carries the same values as DA-2 in the 1997 set:
        ' F_RES 1.4, selectors 1, and F_Slope, F_Bearing and F_Sliding at 1.1, 1.4 and 1.1.
        S1(i).S(c).F_C = 1
        S1(i).S(c).F_Fr = 1
        S1(i).S(c).F_Su = 1
        S1(i).S(c).F_EQ = 0
        S1(i).S(c).F_LP = 1.35
        S1(i).S(c).F_LV = 1.5
        S1(i).S(c).F_ANCH_P = 1.1
        S1(i).S(c).F_ANCH_T = 1.1
        S1(i).S(c).F_Wall = 1
        S1(i).S(c).F_gDSTAB = 1.1
        S1(i).S(c).F_gSTAB = 0.9
        S1(i).S(c).F_RES = 1.4

        S1(i).S(c).F_WaterDR = 1.35
        S1(i).S(c).F_WaterRES = 1
        S1(i).S(c).F_HYDgDST = 1.35
        S1(i).S(c).F_HYDgSTAB = 0.9
        S1(i).S(c).F_DriveEarth = 1.35
        S1(i).S(c).UseGlobalMultiplierInParatie = True
        S1(i).S(c).F_LPfavor = 1
        S1(i).S(c).F_LVfavor = 0
        S1(i).S(c).UseWallFS = True
        S1(i).S(c).AllowFSgeoUSER = True
        S1(i).S(c).IsService = False
        S1(i).S(c).F_Qskin = S1(i).S(c).F_Su * 1
        S1(i).S(c).F_QskinNails = S1(i).S(c).F_Qskin
        S1(i).S(c).RcombPiles = 1
        S1(i).S(c).RcombHelical = 1
        S1(i).S(c).F_Slope = 1.1
        S1(i).S(c).F_Bearing = 1.4
        S1(i).S(c).F_Sliding = 1.1
        S1(i).S(c).UseOnlyInSlope = False
        S1(i).S(c).UseInSlope = True
        S1(i).S(c).F_FrNailM = 1
        S1(i).S(c).F_CnailM = 1
        S1(i).S(c).F_SuNailM = 1
        S1(i).S(c).F_PL = 1
        S1(i).S(c).F_EksB = 1
        S1(i).S(c).F_QskinNails = S1(i).S(c).F_Qskin

        'FS PANNELLI
        S1(i).S(c).UseFS_STR_Nails = False
        S1(i).S(c).FS_STR_NAILS = 1
        S1(i).S(c).UseCustomFS_DriveActive = False
        S1(i).S(c).FS_DriveActive = 1
        S1(i).S(c).UseCustomFS_DriveAtRest = False
        S1(i).S(c).FS_DriveAtRest = 1
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = False
        S1(i).S(c).SlopeLinkCase = 0
        S1(i).S(c).HasFSslopeRequirements = True
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = -1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = -1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = -1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = -1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = -1
        S1(i).S(c).DivideRatEnd = False
        S1(i).S(c).FS_STR_SoilNailFacing = 1.35
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5

        S1(i).S(c).UseSoilReinf_FS = False
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If


        ' Against the 1997 DA-3, F_LP and F_LV are swapped (1.35 and 1.5) and F_RES is 1 instead
        ' of 1.4.
        c = 3
        S1(i).S(c).Name = "DA-3: (A1* or A2+) + M2 + R3"
        S1(i).S(c).Description = "Design approach 3 according to Eurocode 7, typically used for global stability analysis."
        ' F_C, F_Fr and F_Su are 1.25, 1.25 and 1.4 here, the same three values DA-1 Comb. 2 of
        ' this set uses.
        S1(i).S(c).F_C = 1.25
        S1(i).S(c).F_Fr = 1.25
        S1(i).S(c).F_Su = 1.4
        S1(i).S(c).F_EQ = 0
        S1(i).S(c).F_LP = 1.35
        S1(i).S(c).F_LV = 1.5
        S1(i).S(c).F_ANCH_P = 1
        S1(i).S(c).F_ANCH_T = 1
        S1(i).S(c).F_Wall = 1
        S1(i).S(c).F_gDSTAB = 1.1
        S1(i).S(c).F_gSTAB = 0.9
        S1(i).S(c).F_RES = 1

        S1(i).S(c).F_WaterDR = 1
        S1(i).S(c).F_WaterRES = 1
        S1(i).S(c).F_HYDgDST = 1.35
        S1(i).S(c).F_HYDgSTAB = 0.9
        S1(i).S(c).F_DriveEarth = 1
        S1(i).S(c).UseGlobalMultiplierInParatie = False
        S1(i).S(c).F_LPfavor = 1
        S1(i).S(c).F_LVfavor = 0
        S1(i).S(c).UseWallFS = True
        S1(i).S(c).AllowFSgeoUSER = False
        S1(i).S(c).IsService = False
        S1(i).S(c).F_Qskin = S1(i).S(c).F_Su * 1
        S1(i).S(c).F_QskinNails = S1(i).S(c).F_Qskin
        S1(i).S(c).RcombPiles = 2
        S1(i).S(c).RcombHelical = 2
        S1(i).S(c).F_Slope = 1
        S1(i).S(c).F_Bearing = 1
        S1(i).S(c).F_Sliding = 1
        S1(i).S(c).UseOnlyInSlope = False
        S1(i).S(c).UseInSlope = True
        ' These nail factors, 1.35, 1.6 and 1.45, match DA-1 Comb. 2 of this set. F_PL 1.9 is the
        ' same value the 1997 DA-3 uses.
        S1(i).S(c).F_FrNailM = 1.35
        S1(i).S(c).F_CnailM = 1.6
        S1(i).S(c).F_SuNailM = 1.45
        S1(i).S(c).F_PL = 1.9
        S1(i).S(c).F_EksB = 1
        S1(i).S(c).F_QskinNails = S1(i).S(c).F_Qskin

        'FS PANNELLI
        S1(i).S(c).UseFS_STR_Nails = False
        S1(i).S(c).FS_STR_NAILS = 1
        S1(i).S(c).UseCustomFS_DriveActive = False
        S1(i).S(c).FS_DriveActive = 1
        S1(i).S(c).UseCustomFS_DriveAtRest = False
        S1(i).S(c).FS_DriveAtRest = 1
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = False
        S1(i).S(c).SlopeLinkCase = 0
        S1(i).S(c).HasFSslopeRequirements = True
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = -1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = -1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = -1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = -1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = -1
        S1(i).S(c).DivideRatEnd = False
        S1(i).S(c).FS_STR_SoilNailFacing = 1.35
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5
        S1(i).S(c).UseSoilReinf_FS = False
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If


        ' F_LV and F_HYDgDST are 1 here, against 1.3 and 1.35 in the 1997 EQU combination.
        c = 4
        S1(i).S(c).Name = "EQU: M2 + R1"
        S1(i).S(c).Description = "Design approach for seismic conditions or other extreme cases from Eurocode 8."
        S1(i).S(c).F_C = 1.25
        S1(i).S(c).F_Fr = 1.25
        S1(i).S(c).F_Su = 1.4
        S1(i).S(c).F_EQ = 1
        S1(i).S(c).F_LP = 1
        S1(i).S(c).F_LV = 1
        S1(i).S(c).F_ANCH_P = 1.1
        S1(i).S(c).F_ANCH_T = 1.1
        S1(i).S(c).F_Wall = 1
        S1(i).S(c).F_gDSTAB = 1.1
        S1(i).S(c).F_gSTAB = 0.9
        S1(i).S(c).F_RES = 1

        S1(i).S(c).F_WaterDR = 1
        S1(i).S(c).F_WaterRES = 1
        S1(i).S(c).F_HYDgDST = 1
        S1(i).S(c).F_HYDgSTAB = 0.9
        S1(i).S(c).F_DriveEarth = 1
        S1(i).S(c).UseGlobalMultiplierInParatie = False
        S1(i).S(c).F_LPfavor = 1
        S1(i).S(c).F_LVfavor = 0
        S1(i).S(c).UseWallFS = True
        S1(i).S(c).AllowFSgeoUSER = False
        S1(i).S(c).IsService = False
        S1(i).S(c).F_Qskin = S1(i).S(c).F_Su * 1
        S1(i).S(c).F_QskinNails = S1(i).S(c).F_Qskin
        S1(i).S(c).RcombPiles = 0
        S1(i).S(c).RcombHelical = 0
        S1(i).S(c).F_Slope = 1
        S1(i).S(c).F_Bearing = 1
        S1(i).S(c).F_Sliding = 1
        S1(i).S(c).UseOnlyInSlope = False
        S1(i).S(c).UseInSlope = True
        ' The nail factors match the 1997 EQU, 1.1, 1.4 and 1.2, but F_PL is 1 here instead of
        ' 1.1.
        S1(i).S(c).F_FrNailM = 1.1
        S1(i).S(c).F_CnailM = 1.4
        S1(i).S(c).F_SuNailM = 1.2
        S1(i).S(c).F_PL = 1
        S1(i).S(c).F_EksB = 1
        S1(i).S(c).F_QskinNails = S1(i).S(c).F_Qskin

        'FS PANNELLI
        S1(i).S(c).UseFS_STR_Nails = False
        S1(i).S(c).FS_STR_NAILS = 1
        S1(i).S(c).UseCustomFS_DriveActive = False
        S1(i).S(c).FS_DriveActive = 1
        S1(i).S(c).UseCustomFS_DriveAtRest = False
        S1(i).S(c).FS_DriveAtRest = 1
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = False
        S1(i).S(c).SlopeLinkCase = 0
        S1(i).S(c).HasFSslopeRequirements = True
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = -1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = -1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = -1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = -1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = -1
        S1(i).S(c).DivideRatEnd = False
        S1(i).S(c).FS_STR_SoilNailFacing = 1.35
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5

        S1(i).S(c).UseSoilReinf_FS = False
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If

        i = 3
        S1(i).Name = "DM08_ITA"
        S1(i).HasGeneralCodeMode = True
        ' Only this code (3) and AASHTO (4) use a GeneralCodeMode other than 0.
        S1(i).GeneralCodeMode = 3
        ' S(4) gives five entries, 0 to 4: Comb. 1, Comb. 2, EQK - GEO, ITA: SLOPE and EQK - STR.
        ReDim Preserve S1(i).S(4)
        'Nuova Impostazione.
        c = 0
        S1(i).S(c).Name = "Comb. 1: A1+M1+R1"
        S1(i).S(c).Description = "Italian adaptation for EC7 combination 1 (STR)"

        S1(i).S(c).F_C = 1
        S1(i).S(c).F_Fr = 1
        S1(i).S(c).F_Su = 1
        S1(i).S(c).F_EQ = 0
        ' The Italian set uses 1.3 where the EC7 sets use 1.35, and F_ANCH_P is 1.2. F_gDSTAB and
        ' F_gSTAB stay at 1 in all five Italian combinations.
        S1(i).S(c).F_LP = 1.3
        S1(i).S(c).F_LV = 1.5
        S1(i).S(c).F_ANCH_P = 1.2
        S1(i).S(c).F_ANCH_T = 1.1
        S1(i).S(c).F_Wall = 1
        S1(i).S(c).F_gDSTAB = 1
        S1(i).S(c).F_gSTAB = 1
        S1(i).S(c).F_RES = 1
        ' F_WaterDR, F_HYDgDST and F_DriveEarth all take 1.3 here, matching F_LP. Comb. 2, EQK -
        ' GEO and ITA: SLOPE keep F_HYDgDST at 1.3 but set the other two to 1.
        S1(i).S(c).F_WaterDR = 1.3
        S1(i).S(c).F_WaterRES = 1
        S1(i).S(c).F_HYDgDST = 1.3
        S1(i).S(c).F_HYDgSTAB = 0.9
        S1(i).S(c).F_DriveEarth = 1.3
        S1(i).S(c).UseGlobalMultiplierInParatie = True
        S1(i).S(c).F_LPfavor = 1
        S1(i).S(c).F_LVfavor = 0
        S1(i).S(c).UseWallFS = True
        S1(i).S(c).AllowFSgeoUSER = True
        S1(i).S(c).IsService = False
        S1(i).S(c).F_Qskin = S1(i).S(c).F_Su * 1
        S1(i).S(c).F_QskinNails = S1(i).S(c).F_Qskin
        ReDim S1(i).PileR(2)
        For p = 0 To S1(i).PileR.GetUpperBound(0)
            S1(i).PileR(p) = New PileResistanceFactors(2)
        Next
        ' The Italian code also takes the EC7 pile defaults. As in codes 1 and 2, they are filled
        ' once for the whole code from within combination 0's block.
        a1.SetDefaultEC7(S1(i).PileR)

        S1(i).S(c).RcombPiles = 0
        S1(i).S(c).RcombHelical = 0
        S1(i).S(c).F_Slope = 1
        S1(i).S(c).F_Bearing = 1
        S1(i).S(c).F_Sliding = 1
        S1(i).S(c).UseOnlyInSlope = False
        S1(i).S(c).UseInSlope = True
        S1(i).S(c).F_FrNailM = 1
        S1(i).S(c).F_CnailM = 1
        S1(i).S(c).F_SuNailM = 1
        S1(i).S(c).F_PL = 1
        S1(i).S(c).F_EksB = 1
        S1(i).S(c).F_QskinNails = S1(i).S(c).F_Qskin

        'FS PANNELLI
        S1(i).S(c).UseFS_STR_Nails = False
        S1(i).S(c).FS_STR_NAILS = 1
        S1(i).S(c).UseCustomFS_DriveActive = False
        S1(i).S(c).FS_DriveActive = 1
        S1(i).S(c).UseCustomFS_DriveAtRest = False
        S1(i).S(c).FS_DriveAtRest = 1
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = False
        S1(i).S(c).SlopeLinkCase = 0
        S1(i).S(c).HasFSslopeRequirements = True
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = -1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = -1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = -1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = -1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = -1
        S1(i).S(c).DivideRatEnd = False
        S1(i).S(c).FS_STR_SoilNailFacing = 1.3
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5
        S1(i).S(c).UseSoilReinf_FS = False
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If


        c = 1
        S1(i).S(c).Name = "Comb. 2: A2+M2+R1"
        S1(i).S(c).Description = "Italian adaptation for Eurocode 7 for GEO state."

        ' Comb. 2 uses the 2007 EC7 soil factors 1.25, 1.25 and 1.4 with F_LP 1 and F_LV 1.3, as
        ' DA-1 Comb. 2 of that set does. It keeps the Italian anchor pair 1.2 and 1.1, however,
        ' and uses 1.3 instead of 1.35 for F_HYDgDST.
        S1(i).S(c).F_C = 1.25
        S1(i).S(c).F_Fr = 1.25
        S1(i).S(c).F_Su = 1.4
        S1(i).S(c).F_EQ = 0
        S1(i).S(c).F_LP = 1
        S1(i).S(c).F_LV = 1.3
        S1(i).S(c).F_ANCH_P = 1.2
        S1(i).S(c).F_ANCH_T = 1.1
        S1(i).S(c).F_Wall = 1
        S1(i).S(c).F_gDSTAB = 1
        S1(i).S(c).F_gSTAB = 1
        S1(i).S(c).F_RES = 1

        S1(i).S(c).F_WaterDR = 1
        S1(i).S(c).F_WaterRES = 1
        S1(i).S(c).F_HYDgDST = 1.3
        S1(i).S(c).F_HYDgSTAB = 0.9
        S1(i).S(c).F_DriveEarth = 1
        S1(i).S(c).UseGlobalMultiplierInParatie = False
        S1(i).S(c).F_LPfavor = 1
        S1(i).S(c).F_LVfavor = 0
        S1(i).S(c).UseWallFS = True
        S1(i).S(c).AllowFSgeoUSER = False
        S1(i).S(c).IsService = False
        S1(i).S(c).F_Qskin = S1(i).S(c).F_Su * 1
        S1(i).S(c).F_QskinNails = S1(i).S(c).F_Qskin
        S1(i).S(c).RcombPiles = 3
        S1(i).S(c).RcombHelical = 3
        S1(i).S(c).F_Slope = 1
        S1(i).S(c).F_Bearing = 1
        S1(i).S(c).F_Sliding = 1
        S1(i).S(c).UseOnlyInSlope = False
        S1(i).S(c).UseInSlope = True
        ' The nail factors are literals that equal F_Fr, F_C and F_Su: 1.25, 1.25 and 1.4. They
        ' are not copies, so changing a soil factor leaves them as they are. EQK - GEO and Greek
        ' DA-3 follow the same pattern.
        S1(i).S(c).F_FrNailM = 1.25
        S1(i).S(c).F_CnailM = 1.25
        S1(i).S(c).F_SuNailM = 1.4
        S1(i).S(c).F_PL = 1
        S1(i).S(c).F_EksB = 1
        S1(i).S(c).F_QskinNails = S1(i).S(c).F_Qskin

        'FS PANNELLI
        S1(i).S(c).UseFS_STR_Nails = False
        S1(i).S(c).FS_STR_NAILS = 1
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = False
        S1(i).S(c).SlopeLinkCase = 0
        S1(i).S(c).HasFSslopeRequirements = True
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = -1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = -1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = -1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = -1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = -1
        S1(i).S(c).DivideRatEnd = False
        S1(i).S(c).FS_STR_SoilNailFacing = 1.3
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5
        S1(i).S(c).UseSoilReinf_FS = False
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If


        '---
        c = 2
        ' EQK - GEO keeps the soil factors of Comb. 2 (1.25, 1.25, 1.4) but applies F_EQ = 1 and
        ' drops F_LV to 1.
        S1(i).S(c).Name = "EQK - GEO"
        S1(i).S(c).Description = "Italian adaptation for seismic conditions (EC8)"
        S1(i).S(c).F_C = 1.25
        S1(i).S(c).F_Fr = 1.25
        S1(i).S(c).F_Su = 1.4
        ' EQK - GEO is the first Italian entry with F_EQ 1. The remaining entries of this code,
        ' ITA: SLOPE and EQK - STR, keep it at 1.
        S1(i).S(c).F_EQ = 1
        S1(i).S(c).F_LP = 1
        S1(i).S(c).F_LV = 1
        S1(i).S(c).F_ANCH_P = 1.2
        S1(i).S(c).F_ANCH_T = 1.1
        S1(i).S(c).F_Wall = 1
        S1(i).S(c).F_gDSTAB = 1
        S1(i).S(c).F_gSTAB = 1
        S1(i).S(c).F_RES = 1
        S1(i).S(c).F_WaterDR = 1
        S1(i).S(c).F_WaterRES = 1
        S1(i).S(c).F_HYDgDST = 1.3
        S1(i).S(c).F_HYDgSTAB = 0.9
        S1(i).S(c).F_DriveEarth = 1
        S1(i).S(c).UseGlobalMultiplierInParatie = False
        S1(i).S(c).F_LPfavor = 1
        S1(i).S(c).F_LVfavor = 0
        S1(i).S(c).UseWallFS = True
        S1(i).S(c).AllowFSgeoUSER = False
        S1(i).S(c).IsService = False
        S1(i).S(c).F_Qskin = S1(i).S(c).F_Su * 1
        S1(i).S(c).F_QskinNails = S1(i).S(c).F_Qskin
        ' Comb. 2 is the only Italian entry with both selectors at 3. The other four, this one
        ' included, use 0.
        S1(i).S(c).RcombPiles = 0
        S1(i).S(c).RcombHelical = 0
        S1(i).S(c).F_Slope = 1
        S1(i).S(c).F_Bearing = 1
        S1(i).S(c).F_Sliding = 1
        S1(i).S(c).UseOnlyInSlope = False
        S1(i).S(c).UseInSlope = True
        S1(i).S(c).F_FrNailM = 1.25
        S1(i).S(c).F_CnailM = 1.25
        S1(i).S(c).F_SuNailM = 1.4
        S1(i).S(c).F_PL = 1
        S1(i).S(c).F_EksB = 1
        S1(i).S(c).F_QskinNails = S1(i).S(c).F_Qskin

        'FS PANNELLI
        S1(i).S(c).UseFS_STR_Nails = False
        S1(i).S(c).FS_STR_NAILS = 1
        S1(i).S(c).UseCustomFS_DriveActive = False
        S1(i).S(c).FS_DriveActive = 1
        S1(i).S(c).UseCustomFS_DriveAtRest = False
        S1(i).S(c).FS_DriveAtRest = 1
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = False
        S1(i).S(c).SlopeLinkCase = 0
        S1(i).S(c).HasFSslopeRequirements = True
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = -1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = -1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = -1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = -1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = -1
        S1(i).S(c).DivideRatEnd = False
        S1(i).S(c).FS_STR_SoilNailFacing = 1.3
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5
        S1(i).S(c).UseSoilReinf_FS = False
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If


        c = 3
        S1(i).S(c).Name = "ITA: SLOPE"
        ' ITA: SLOPE has the same load, soil, anchor and water factors as EQK - GEO, F_EQ 1
        ' included. It differs in UseOnlyInSlope, in the nail factors 1.1, 1.4 and 1.2, and in its
        ' slope minimums of 1.1.
        S1(i).S(c).F_C = 1.25
        S1(i).S(c).F_Fr = 1.25
        S1(i).S(c).F_Su = 1.4
        S1(i).S(c).F_EQ = 1

        S1(i).S(c).F_LP = 1
        S1(i).S(c).F_LV = 1
        S1(i).S(c).F_ANCH_P = 1.2
        S1(i).S(c).F_ANCH_T = 1.1
        S1(i).S(c).F_Wall = 1
        S1(i).S(c).F_gDSTAB = 1
        S1(i).S(c).F_gSTAB = 1
        S1(i).S(c).F_RES = 1

        S1(i).S(c).F_WaterDR = 1
        S1(i).S(c).F_WaterRES = 1
        S1(i).S(c).F_HYDgDST = 1.3
        S1(i).S(c).F_HYDgSTAB = 0.9
        S1(i).S(c).F_DriveEarth = 1
        S1(i).S(c).UseGlobalMultiplierInParatie = False
        S1(i).S(c).F_LPfavor = 1
        S1(i).S(c).F_LVfavor = 0
        S1(i).S(c).UseWallFS = True
        S1(i).S(c).AllowFSgeoUSER = False
        S1(i).S(c).IsService = False
        S1(i).S(c).F_Qskin = S1(i).S(c).F_Su * 1
        S1(i).S(c).F_QskinNails = S1(i).S(c).F_Qskin
        S1(i).S(c).RcombPiles = 0
        S1(i).S(c).RcombHelical = 0
        S1(i).S(c).F_Slope = 1
        S1(i).S(c).F_Bearing = 1
        S1(i).S(c).F_Sliding = 1
        S1(i).S(c).UseOnlyInSlope = True
        ' Every combination that sets UseOnlyInSlope True also sets UseInSlope True: this entry,
        ' Greek DA-3 and the three DIN GZ1C entries. No combination pairs UseOnlyInSlope True with
        ' UseInSlope False.
        S1(i).S(c).UseInSlope = True
        S1(i).S(c).F_FrNailM = 1.1
        S1(i).S(c).F_CnailM = 1.4
        S1(i).S(c).F_SuNailM = 1.2
        S1(i).S(c).F_PL = 1
        S1(i).S(c).F_EksB = 1
        S1(i).S(c).F_QskinNails = S1(i).S(c).F_Qskin

        'FS PANNELLI
        S1(i).S(c).UseFS_STR_Nails = False
        S1(i).S(c).FS_STR_NAILS = 1
        S1(i).S(c).UseCustomFS_DriveActive = False
        S1(i).S(c).FS_DriveActive = 1
        S1(i).S(c).UseCustomFS_DriveAtRest = False
        S1(i).S(c).FS_DriveAtRest = 1
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = False
        S1(i).S(c).SlopeLinkCase = 0
        S1(i).S(c).HasFSslopeRequirements = True
        ' "ITA: SLOPE" is the only Italian combination with a slope minimum above 1. It sets 1.1
        ' for all six categories, and it is limited to slope analysis by UseOnlyInSlope.
        S1(i).S(c).FS_SlopeMinRequired_0General = 1.1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = 1.1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = 1.1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = 1.1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = 1.1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = 1.1
        S1(i).S(c).DivideRatEnd = False
        S1(i).S(c).FS_STR_SoilNailFacing = 1.3
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5
        S1(i).S(c).UseSoilReinf_FS = False
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If


        c = 4
        ' EQK - STR keeps every soil and water factor at 1 and applies F_EQ = 1. Only the anchor
        ' factors are raised, to 1.2 and 1.1.
        S1(i).S(c).Name = "EQK - STR"
        S1(i).S(c).Description = "Italian adaptation for seismic conditions (EC8)"
        S1(i).S(c).F_C = 1
        S1(i).S(c).F_Fr = 1
        S1(i).S(c).F_Su = 1
        S1(i).S(c).F_EQ = 1

        S1(i).S(c).F_LP = 1
        S1(i).S(c).F_LV = 1
        S1(i).S(c).F_ANCH_P = 1.2
        S1(i).S(c).F_ANCH_T = 1.1
        S1(i).S(c).F_Wall = 1
        S1(i).S(c).F_gDSTAB = 1
        S1(i).S(c).F_gSTAB = 1
        S1(i).S(c).F_RES = 1

        S1(i).S(c).F_WaterDR = 1
        S1(i).S(c).F_WaterRES = 1
        S1(i).S(c).F_HYDgDST = 1
        S1(i).S(c).F_HYDgSTAB = 1
        S1(i).S(c).F_DriveEarth = 1
        S1(i).S(c).UseGlobalMultiplierInParatie = False
        S1(i).S(c).F_LPfavor = 1
        S1(i).S(c).F_LVfavor = 0
        S1(i).S(c).UseWallFS = True
        S1(i).S(c).AllowFSgeoUSER = False
        S1(i).S(c).IsService = False
        S1(i).S(c).F_Qskin = S1(i).S(c).F_Su * 1
        S1(i).S(c).F_QskinNails = S1(i).S(c).F_Qskin
        S1(i).S(c).RcombPiles = 0
        S1(i).S(c).RcombHelical = 0
        S1(i).S(c).F_Slope = 1
        S1(i).S(c).F_Bearing = 1
        S1(i).S(c).F_Sliding = 1
        S1(i).S(c).UseOnlyInSlope = False
        S1(i).S(c).UseInSlope = True
        S1(i).S(c).F_FrNailM = 1
        S1(i).S(c).F_CnailM = 1
        S1(i).S(c).F_SuNailM = 1
        S1(i).S(c).F_PL = 1
        S1(i).S(c).F_EksB = 1
        S1(i).S(c).F_QskinNails = S1(i).S(c).F_Qskin

        'FS PANNELLI
        S1(i).S(c).UseFS_STR_Nails = False
        S1(i).S(c).FS_STR_NAILS = 1
        S1(i).S(c).UseCustomFS_DriveActive = False
        S1(i).S(c).FS_DriveActive = 1
        S1(i).S(c).UseCustomFS_DriveAtRest = False
        S1(i).S(c).FS_DriveAtRest = 1
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = False
        S1(i).S(c).SlopeLinkCase = 0
        S1(i).S(c).HasFSslopeRequirements = True
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = -1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = -1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = -1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = -1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = -1
        S1(i).S(c).DivideRatEnd = False
        S1(i).S(c).FS_STR_SoilNailFacing = 1.3
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5
        S1(i).S(c).UseSoilReinf_FS = False
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If


        '-----------
        '=========================
        '=========================
        '=========================
        i = 4
        ' The Greek code has three combinations. The first two send slope stability to combination
        ' 2 through SlopeLinkCase, and combination 2 is itself limited to slope analysis.
        S1(i).Name = "EC7-Greece"
        S1(i).HasGeneralCodeMode = True
        S1(i).GeneralCodeMode = 0
        ' S(2) gives three entries, 0 to 2. The value 2 that the first two entries store in
        ' SlopeLinkCase is this upper bound, so it stays valid only while this ReDim keeps at
        ' least three entries and DA-3 stays last.
        ReDim Preserve S1(i).S(2)
        c = 0
        S1(i).S(c).Name = "DA-2*: A1 + M1 + R2"
        S1(i).S(c).Description = "Greek adaptation for excavations and EC7 (slope stability analysis must be performed with DA-3"
        ' DA-2* repeats the EC7 DA-2 factors, including F_RES 1.4 and F_Slope, F_Bearing and
        ' F_Sliding at 1.1, 1.4 and 1.1. What sets it apart is the slope link to combination 2 and
        ' DivideRatEnd True.
        S1(i).S(c).F_C = 1
        S1(i).S(c).F_Fr = 1
        S1(i).S(c).F_Su = 1
        S1(i).S(c).F_EQ = 0
        S1(i).S(c).F_LP = 1.35
        S1(i).S(c).F_LV = 1.5
        S1(i).S(c).F_ANCH_P = 1.1
        S1(i).S(c).F_ANCH_T = 1.1
        S1(i).S(c).F_Wall = 1
        S1(i).S(c).F_gDSTAB = 1.1
        S1(i).S(c).F_gSTAB = 0.9
        S1(i).S(c).F_RES = 1.4

        S1(i).S(c).F_WaterDR = 1.35
        S1(i).S(c).F_WaterRES = 1
        S1(i).S(c).F_HYDgDST = 1.35
        S1(i).S(c).F_HYDgSTAB = 0.9
        S1(i).S(c).F_DriveEarth = 1.35
        S1(i).S(c).UseGlobalMultiplierInParatie = True
        S1(i).S(c).F_LPfavor = 1
        S1(i).S(c).F_LVfavor = 0
        S1(i).S(c).UseWallFS = True
        S1(i).S(c).AllowFSgeoUSER = True
        S1(i).S(c).IsService = False
        S1(i).S(c).F_Qskin = S1(i).S(c).F_Su * 1
        S1(i).S(c).F_QskinNails = S1(i).S(c).F_Qskin
        ReDim S1(i).PileR(2)
        For p = 0 To S1(i).PileR.GetUpperBound(0)
            S1(i).PileR(p) = New PileResistanceFactors(2)
        Next
        a1.SetDefaultEC7(S1(i).PileR)

        ' The selectors are 1 here, as in the EC7 DA-2 entries whose factors this combination
        ' shares. Greek EQU and DA-3 use 0.
        S1(i).S(c).RcombPiles = 1
        S1(i).S(c).RcombHelical = 1
        S1(i).S(c).F_Slope = 1.1
        S1(i).S(c).F_Bearing = 1.4
        S1(i).S(c).F_Sliding = 1.1
        S1(i).S(c).UseOnlyInSlope = False
        S1(i).S(c).UseInSlope = True
        S1(i).S(c).F_FrNailM = 1
        S1(i).S(c).F_CnailM = 1
        S1(i).S(c).F_SuNailM = 1
        S1(i).S(c).F_PL = 1
        S1(i).S(c).F_EksB = 1
        S1(i).S(c).F_QskinNails = S1(i).S(c).F_Qskin

        'FS PANNELLI
        S1(i).S(c).UseFS_STR_Nails = False
        S1(i).S(c).FS_STR_NAILS = 1
        S1(i).S(c).UseCustomFS_DriveActive = False
        S1(i).S(c).FS_DriveActive = 1
        S1(i).S(c).UseCustomFS_DriveAtRest = False
        S1(i).S(c).FS_DriveAtRest = 1
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = True
        ' SlopeLinkCase is a combination index within this code. Here 2 is "DA-3", which the
        ' description above names for slope stability. Moving that entry means updating this value
        ' and the same value in combination 1.
        S1(i).S(c).SlopeLinkCase = 2
        S1(i).S(c).HasFSslopeRequirements = True
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = -1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = -1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = -1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = -1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = -1
        S1(i).S(c).DivideRatEnd = True
        S1(i).S(c).FS_STR_SoilNailFacing = 1.35
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5
        S1(i).S(c).UseSoilReinf_FS = False
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If


        c = 1
        ' c is 1, so S(1) and S(c) in this block address the same combination.
        S1(i).S(1).Name = "EQU: M1 + R1 (GR)"

        ' Unlike the EQU entries of the two EC7 sets, this one keeps F_C, F_Fr and F_Su at 1. F_LV
        ' and F_HYDgDST are 1 as well. Only F_EQ, the anchors and the 1.1 and 0.9 stability pair
        ' depart from unit values.
        S1(i).S(1).F_C = 1
        S1(i).S(1).F_Fr = 1
        S1(i).S(1).F_Su = 1
        S1(i).S(1).F_EQ = 1
        S1(i).S(1).F_LP = 1
        S1(i).S(1).F_LV = 1
        S1(i).S(1).F_ANCH_P = 1.1
        S1(i).S(1).F_ANCH_T = 1.1
        S1(i).S(1).F_Wall = 1
        S1(i).S(1).F_gDSTAB = 1.1
        S1(i).S(1).F_gSTAB = 0.9
        S1(i).S(1).F_RES = 1

        S1(i).S(1).F_WaterDR = 1
        S1(i).S(1).F_WaterRES = 1
        S1(i).S(1).F_HYDgDST = 1
        S1(i).S(1).F_HYDgSTAB = 0.9
        S1(i).S(1).F_DriveEarth = 1
        S1(i).S(1).UseGlobalMultiplierInParatie = False
        S1(i).S(1).F_LPfavor = 1
        S1(i).S(1).F_LVfavor = 0
        S1(i).S(1).UseWallFS = True
        S1(i).S(1).AllowFSgeoUSER = False
        S1(i).S(1).IsService = False
        S1(i).S(1).F_Qskin = S1(i).S(1).F_Su * 1
        S1(i).S(1).F_QskinNails = S1(i).S(1).F_Qskin
        S1(i).S(1).RcombPiles = 0
        S1(i).S(1).RcombHelical = 0
        S1(i).S(1).F_Slope = 1
        S1(i).S(1).F_Bearing = 1
        S1(i).S(1).F_Sliding = 1
        S1(i).S(1).UseOnlyInSlope = False
        S1(i).S(1).UseInSlope = True

        S1(i).S(c).F_FrNailM = 1
        S1(i).S(c).F_CnailM = 1
        S1(i).S(c).F_SuNailM = 1
        S1(i).S(c).F_PL = 1
        S1(i).S(c).F_EksB = 1
        S1(i).S(c).F_QskinNails = S1(i).S(c).F_Qskin

        'FS PANNELLI
        S1(i).S(c).UseFS_STR_Nails = False
        S1(i).S(c).FS_STR_NAILS = 1
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = True
        ' Like DA-2*, this combination hands slope stability to index 2, "DA-3".
        S1(i).S(c).SlopeLinkCase = 2
        S1(i).S(c).HasFSslopeRequirements = True
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        ' The minimums here are 1.1 for excavation and temporary slopes and 1 for the rest.
        ' Combination 2 repeats the same figures.
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = 1.1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = 1.1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = 1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = 1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = 1
        S1(i).S(c).DivideRatEnd = False
        S1(i).S(c).FS_STR_SoilNailFacing = 1.35
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5
        S1(i).S(c).UseSoilReinf_FS = False
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If


        c = 2
        S1(i).S(c).Name = "DA-3: A1-A2+M2+R1"
        S1(i).S(c).Description = "EQU state adaptation only for slope stability analysis"

        ' Greek DA-3 shares the 2007 DA-3 soil factors (1.25, 1.25, 1.4) and load factors (1.35,
        ' 1.5). It differs from that entry in several ways: F_EQ is 1, the anchors 1.1, F_WaterDR
        ' and F_DriveEarth 1.35, F_HYDgDST 1, the nail factors 1.25, 1.25 and 1.4, F_PL 1 and the
        ' selectors 0.
        S1(i).S(c).F_C = 1.25
        S1(i).S(c).F_Fr = 1.25
        S1(i).S(c).F_Su = 1.4
        S1(i).S(c).F_EQ = 1
        S1(i).S(c).F_LP = 1.35
        S1(i).S(c).F_LV = 1.5
        S1(i).S(c).F_ANCH_P = 1.1
        S1(i).S(c).F_ANCH_T = 1.1
        S1(i).S(c).F_Wall = 1
        S1(i).S(c).F_gDSTAB = 1.1
        S1(i).S(c).F_gSTAB = 0.9
        S1(i).S(c).F_RES = 1

        S1(i).S(c).F_WaterDR = 1.35
        S1(i).S(c).F_WaterRES = 1
        S1(i).S(c).F_HYDgDST = 1
        S1(i).S(c).F_HYDgSTAB = 0.9
        S1(i).S(c).F_DriveEarth = 1.35
        ' F_DriveEarth is 1.35 here, yet UseGlobalMultiplierInParatie is False. Greek DA-2* pairs
        ' the same 1.35 with True, which shows the two are set independently.
        S1(i).S(c).UseGlobalMultiplierInParatie = False
        S1(i).S(c).F_LPfavor = 1
        S1(i).S(c).F_LVfavor = 0
        S1(i).S(c).UseWallFS = True
        S1(i).S(c).AllowFSgeoUSER = False
        S1(i).S(c).IsService = False
        S1(i).S(c).F_Qskin = S1(i).S(c).F_Su * 1
        S1(i).S(c).F_QskinNails = S1(i).S(c).F_Qskin
        S1(i).S(c).RcombPiles = 0
        S1(i).S(c).RcombHelical = 0
        S1(i).S(c).F_Slope = 1
        S1(i).S(c).F_Bearing = 1
        S1(i).S(c).F_Sliding = 1
        S1(i).S(c).UseOnlyInSlope = True
        S1(i).S(c).UseInSlope = True
        S1(i).S(c).F_FrNailM = 1.25
        S1(i).S(c).F_CnailM = 1.25
        S1(i).S(c).F_SuNailM = 1.4
        S1(i).S(c).F_PL = 1
        S1(i).S(c).F_EksB = 1
        S1(i).S(c).F_QskinNails = S1(i).S(c).F_Qskin

        'FS PANNELLI
        S1(i).S(c).UseFS_STR_Nails = False
        S1(i).S(c).FS_STR_NAILS = 1
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = False
        S1(i).S(c).SlopeLinkCase = 0
        S1(i).S(c).HasFSslopeRequirements = True
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = 1.1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = 1.1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = 1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = 1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = 1
        S1(i).S(c).DivideRatEnd = False
        S1(i).S(c).FS_STR_SoilNailFacing = 1.35
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5
        S1(i).S(c).UseSoilReinf_FS = False
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If


        ' Codes 1 to 4 never set F_QskinNailsTests inside their own blocks. This loop copies
        ' F_QskinNails into it for every combination they hold, so it must run only after all four
        ' blocks are complete. Codes 0 and 5 to 7 set the value in their own blocks. The bounds 1
        ' to 4 are fixed, so a code added at a higher index is not reached here. i and c are both
        ' reused by the loop and are reassigned right after it.
        For i = 1 To 4
            ' The inner bound is read per code, so the loop visits five combinations each for
            ' codes 1 to 3 and three for the Greek code, eighteen in all.
            For c = 0 To S1(i).S.GetUpperBound(0)
                ' In codes 1 to 4 F_Qskin and F_QskinNails both equal F_Su, so this copy makes
                ' F_QskinNailsTests equal F_Su too. EC7 1997 DA-1 Comb. 2, with F_Su 1.4, ends
                ' with 1.4 in all three skin fields.
                S1(i).S(c).F_QskinNailsTests = S1(i).S(c).F_QskinNails
            Next
        Next

        'XP P 94 (French)
        i = 5
        ' There are eight combinations, 0 to 7. The 240 set comes first: fundamental standard,
        ' fundamental sensitive, accidental standard, accidental sensitive. The 220 set follows in
        ' the same order.
        ReDim Preserve S1(i).S(7)
        S1(i).Name = "XP P 94"
        S1(i).HasGeneralCodeMode = True 'TRUE= Safety factors are expressed in terms of General soil Code.
        S1(i).GeneralCodeMode = 0 'Uses the first given code if more general soil Code modes link to it.

        c = 0
        S1(i).S(c).Name = "240 fundamental 1-2a (stand)"
        S1(i).S(c).Description = "Basic combination for structures with typical importance"
        ' All eight XP P 94 entries share F_C 1.25, F_Fr 1.25, F_Su 1.4, F_EQ 1 and F_LP 1, along
        ' with the anchor, stability and water factors below, AllowFSgeoUSER False and both
        ' selectors at 3. They differ only in F_LV, F_Slope, the nail factors, the skin factors
        ' and F_PL.
        S1(i).S(c).F_C = 1.25
        S1(i).S(c).F_Fr = 1.25
        S1(i).S(c).F_Su = 1.4
        S1(i).S(c).F_EQ = 1

        S1(i).S(c).F_LP = 1
        ' F_LV 1.33 appears only in the four fundamental XP P 94 entries. The 240 accidental
        ' entries use 1 and the 220 accidental entries use 0.
        S1(i).S(c).F_LV = 1.33
        S1(i).S(c).F_ANCH_P = 1.1
        S1(i).S(c).F_ANCH_T = 1.1
        S1(i).S(c).F_Wall = 1
        S1(i).S(c).F_gDSTAB = 1.1
        S1(i).S(c).F_gSTAB = 0.9
        S1(i).S(c).F_RES = 1
        S1(i).S(c).F_WaterDR = 1
        S1(i).S(c).F_WaterRES = 1
        S1(i).S(c).F_HYDgDST = 1.35
        S1(i).S(c).F_HYDgSTAB = 0.9
        S1(i).S(c).F_DriveEarth = 1
        S1(i).S(c).UseGlobalMultiplierInParatie = False
        ' F_LPfavor is 0.9 in every XP P 94 combination, in the DIN GZ1B and GZ1C combinations and
        ' in AASHTO Strength Ia. Elsewhere it is 1.
        S1(i).S(c).F_LPfavor = 0.9
        S1(i).S(c).F_LVfavor = 0
        S1(i).S(c).UseWallFS = True
        S1(i).S(c).AllowFSgeoUSER = False
        S1(i).S(c).IsService = False
        ' All eight XP P 94 entries use 3 for both selectors, and so does DIN GZ2. Elsewhere 3
        ' appears only in DA-1 Comb. 2 of both EC7 sets, BSEN Comb. 2 and Italian Comb. 2.
        S1(i).S(c).RcombPiles = 3
        S1(i).S(c).RcombHelical = 3
        S1(i).S(c).F_Slope = 1
        S1(i).S(c).F_Bearing = 1
        S1(i).S(c).F_Sliding = 1
        S1(i).S(c).UseOnlyInSlope = False
        S1(i).S(c).UseInSlope = True
        ' The 240 standard fundamental nail factors 1.35 and 1.7 match those of EC7 1997 DA-1
        ' Comb. 2, while F_SuNailM is 1.45 here against 1.4 there.
        S1(i).S(c).F_FrNailM = 1.35
        S1(i).S(c).F_CnailM = 1.7
        S1(i).S(c).F_SuNailM = 1.45
        ' The XP P 94 blocks reverse the EC7 order. F_QskinNails and F_QskinNailsTests are
        ' literals, and F_Qskin then copies the tests value, so F_QskinNailsTests must be assigned
        ' first. Here F_Qskin becomes 1.4.
        S1(i).S(c).F_QskinNails = 1.8
        S1(i).S(c).F_QskinNailsTests = 1.4
        S1(i).S(c).F_Qskin = S1(i).S(c).F_QskinNailsTests

        S1(i).S(c).F_PL = 1.9
        S1(i).S(c).F_EksB = 1
        'FS PANNELLI
        S1(i).S(c).UseFS_STR_Nails = False  'TRUE= Utilizza FS_STR x quei Case che trovano i puntatori all'interno del file NAILS
        S1(i).S(c).FS_STR_NAILS = 1
        S1(i).S(c).UseCustomFS_DriveActive = False
        S1(i).S(c).FS_DriveActive = 1
        S1(i).S(c).UseCustomFS_DriveAtRest = False
        S1(i).S(c).FS_DriveAtRest = 1
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = False
        S1(i).S(c).SlopeLinkCase = 0
        S1(i).S(c).HasFSslopeRequirements = True
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = -1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = -1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = -1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = -1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = -1
        S1(i).S(c).DivideRatEnd = False
        S1(i).S(c).FS_STR_SoilNailFacing = 1.35
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5
        S1(i).S(c).UseSoilReinf_FS = False
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If


        c = 1
        ' The "sens" variant raises only the nail factors, the tests factor and F_PL over the
        ' matching "stand" one. Here they are 1.45, 1.85 and 1.6 against 1.35, 1.7 and 1.45, with
        ' tests 1.5 against 1.4 and F_PL 2 against 1.9.
        S1(i).S(c).Name = "240 fundamental 2b (sens)"
        S1(i).S(c).Description = "Basic combination for structures with greater importance"
        S1(i).S(c).F_C = 1.25
        S1(i).S(c).F_Fr = 1.25
        S1(i).S(c).F_Su = 1.4
        S1(i).S(c).F_EQ = 1

        S1(i).S(c).F_LP = 1
        S1(i).S(c).F_LV = 1.33
        S1(i).S(c).F_ANCH_P = 1.1
        S1(i).S(c).F_ANCH_T = 1.1
        S1(i).S(c).F_Wall = 1
        S1(i).S(c).F_gDSTAB = 1.1
        S1(i).S(c).F_gSTAB = 0.9
        S1(i).S(c).F_RES = 1

        S1(i).S(c).F_WaterDR = 1
        S1(i).S(c).F_WaterRES = 1
        S1(i).S(c).F_HYDgDST = 1.35
        S1(i).S(c).F_HYDgSTAB = 0.9
        S1(i).S(c).F_DriveEarth = 1
        S1(i).S(c).UseGlobalMultiplierInParatie = False
        S1(i).S(c).F_LPfavor = 0.9
        S1(i).S(c).F_LVfavor = 0
        S1(i).S(c).UseWallFS = True
        S1(i).S(c).AllowFSgeoUSER = False
        S1(i).S(c).IsService = False
        S1(i).S(c).RcombPiles = 3
        S1(i).S(c).RcombHelical = 3
        S1(i).S(c).F_Slope = 1
        S1(i).S(c).F_Bearing = 1
        S1(i).S(c).F_Sliding = 1
        S1(i).S(c).UseOnlyInSlope = False
        S1(i).S(c).UseInSlope = True
        S1(i).S(c).F_FrNailM = 1.45
        S1(i).S(c).F_CnailM = 1.85
        S1(i).S(c).F_SuNailM = 1.6
        S1(i).S(c).F_QskinNails = 1.8
        S1(i).S(c).F_QskinNailsTests = 1.5
        S1(i).S(c).F_Qskin = S1(i).S(c).F_QskinNailsTests

        S1(i).S(c).F_PL = 2
        S1(i).S(c).F_EksB = 1
        'FS PANNELLI
        S1(i).S(c).UseFS_STR_Nails = False
        S1(i).S(c).FS_STR_NAILS = 1
        S1(i).S(c).UseCustomFS_DriveActive = False
        S1(i).S(c).FS_DriveActive = 1
        S1(i).S(c).UseCustomFS_DriveAtRest = False
        S1(i).S(c).FS_DriveAtRest = 1
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = False
        S1(i).S(c).SlopeLinkCase = 0
        S1(i).S(c).HasFSslopeRequirements = True
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = -1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = -1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = -1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = -1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = -1
        S1(i).S(c).DivideRatEnd = False
        S1(i).S(c).FS_STR_SoilNailFacing = 1.35
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5
        S1(i).S(c).UseSoilReinf_FS = False
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If


        c = 2
        S1(i).S(c).Name = "240 accidental 1-2a (stand)"
        S1(i).S(c).Description = "Accidental (EQK, etc) combination for structures with typical importance"
        S1(i).S(c).F_C = 1.25
        S1(i).S(c).F_Fr = 1.25
        S1(i).S(c).F_Su = 1.4
        S1(i).S(c).F_EQ = 1

        S1(i).S(c).F_LP = 1
        ' Compared with the 240 fundamental standard entry, this accidental one lowers F_LV from
        ' 1.33 to 1 and the nail factors to 1.1, 1.4 and 1.2. It also lowers F_QskinNails to 1.6,
        ' the tests factor to 1.3 and F_PL to 1.
        S1(i).S(c).F_LV = 1
        S1(i).S(c).F_ANCH_P = 1.1
        S1(i).S(c).F_ANCH_T = 1.1
        S1(i).S(c).F_Wall = 1
        S1(i).S(c).F_gDSTAB = 1.1
        S1(i).S(c).F_gSTAB = 0.9
        S1(i).S(c).F_RES = 1
        S1(i).S(c).F_WaterDR = 1
        S1(i).S(c).F_WaterRES = 1
        S1(i).S(c).F_HYDgDST = 1.35
        S1(i).S(c).F_HYDgSTAB = 0.9
        S1(i).S(c).F_DriveEarth = 1
        S1(i).S(c).UseGlobalMultiplierInParatie = False
        S1(i).S(c).F_LPfavor = 0.9
        S1(i).S(c).F_LVfavor = 0
        S1(i).S(c).UseWallFS = True
        S1(i).S(c).AllowFSgeoUSER = False
        S1(i).S(c).IsService = False

        S1(i).S(c).RcombPiles = 3
        S1(i).S(c).RcombHelical = 3
        S1(i).S(c).F_Slope = 1
        S1(i).S(c).F_Bearing = 1
        S1(i).S(c).F_Sliding = 1
        S1(i).S(c).UseOnlyInSlope = False
        S1(i).S(c).UseInSlope = True
        S1(i).S(c).F_FrNailM = 1.1
        S1(i).S(c).F_CnailM = 1.4
        S1(i).S(c).F_SuNailM = 1.2
        ' F_QskinNails is 1.8 in all four fundamental XP P 94 entries and 1.6 in all four
        ' accidental ones. Among the skin factors, only the tests value, and with it F_Qskin,
        ' differs between a stand entry and its sens partner.
        S1(i).S(c).F_QskinNails = 1.6
        S1(i).S(c).F_QskinNailsTests = 1.3
        S1(i).S(c).F_Qskin = S1(i).S(c).F_QskinNailsTests


        S1(i).S(c).F_PL = 1
        S1(i).S(c).F_EksB = 1
        'FS PANNELLI
        S1(i).S(c).UseFS_STR_Nails = False
        S1(i).S(c).FS_STR_NAILS = 1
        S1(i).S(c).UseCustomFS_DriveActive = False
        S1(i).S(c).FS_DriveActive = 1
        S1(i).S(c).UseCustomFS_DriveAtRest = False
        S1(i).S(c).FS_DriveAtRest = 1
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = False
        S1(i).S(c).SlopeLinkCase = 0
        S1(i).S(c).HasFSslopeRequirements = True
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = -1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = -1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = -1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = -1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = -1
        S1(i).S(c).DivideRatEnd = False
        S1(i).S(c).FS_STR_SoilNailFacing = 1.35
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5
        S1(i).S(c).UseSoilReinf_FS = False
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If


        c = 3
        S1(i).S(c).Name = "240 accidental 2b (sens)"
        S1(i).S(c).Description = "Accidental combination for sensitive structures"
        S1(i).S(c).F_C = 1.25
        S1(i).S(c).F_Fr = 1.25
        S1(i).S(c).F_Su = 1.4
        S1(i).S(c).F_EQ = 1

        S1(i).S(c).F_LP = 1
        S1(i).S(c).F_LV = 1
        S1(i).S(c).F_ANCH_P = 1.1
        S1(i).S(c).F_ANCH_T = 1.1
        S1(i).S(c).F_Wall = 1
        S1(i).S(c).F_gDSTAB = 1.1
        S1(i).S(c).F_gSTAB = 0.9
        S1(i).S(c).F_RES = 1
        S1(i).S(c).F_WaterDR = 1
        S1(i).S(c).F_WaterRES = 1
        S1(i).S(c).F_HYDgDST = 1.35
        S1(i).S(c).F_HYDgSTAB = 0.9
        S1(i).S(c).F_DriveEarth = 1
        S1(i).S(c).UseGlobalMultiplierInParatie = False
        S1(i).S(c).F_LPfavor = 0.9
        S1(i).S(c).F_LVfavor = 0
        S1(i).S(c).UseWallFS = True
        S1(i).S(c).AllowFSgeoUSER = False
        S1(i).S(c).IsService = False
        S1(i).S(c).LinkCaseToSpecificSlopeCase = False
        S1(i).S(c).SlopeLinkCase = 0
        S1(i).S(c).RcombPiles = 3
        S1(i).S(c).RcombHelical = 3
        S1(i).S(c).F_Slope = 1
        S1(i).S(c).F_Bearing = 1
        S1(i).S(c).F_Sliding = 1
        S1(i).S(c).UseOnlyInSlope = False
        S1(i).S(c).UseInSlope = True
        ' Against the accidental stand entry, sens raises each nail factor by 0.1, to 1.2, 1.5 and
        ' 1.3. It also raises the tests factor and F_PL to 1.4 and 1.1, while F_QskinNails stays
        ' at 1.6.
        S1(i).S(c).F_FrNailM = 1.2
        S1(i).S(c).F_CnailM = 1.5
        S1(i).S(c).F_SuNailM = 1.3
        S1(i).S(c).F_QskinNails = 1.6
        S1(i).S(c).F_QskinNailsTests = 1.4
        S1(i).S(c).F_Qskin = S1(i).S(c).F_QskinNailsTests


        S1(i).S(c).F_PL = 1.1
        S1(i).S(c).F_EksB = 1
        'FS PANNELLI
        S1(i).S(c).UseFS_STR_Nails = False
        S1(i).S(c).FS_STR_NAILS = 1
        S1(i).S(c).UseCustomFS_DriveActive = False
        S1(i).S(c).FS_DriveActive = 1
        S1(i).S(c).UseCustomFS_DriveAtRest = False
        S1(i).S(c).FS_DriveAtRest = 1
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = False
        S1(i).S(c).SlopeLinkCase = 0
        S1(i).S(c).HasFSslopeRequirements = True
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = -1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = -1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = -1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = -1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = -1
        S1(i).S(c).DivideRatEnd = False
        S1(i).S(c).FS_STR_SoilNailFacing = 1.35
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5
        S1(i).S(c).UseSoilReinf_FS = False
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If


        c = 4
        S1(i).S(c).Name = "220 Fundamental (stand)"
        S1(i).S(c).F_C = 1.25
        S1(i).S(c).F_Fr = 1.25
        S1(i).S(c).F_Su = 1.4
        S1(i).S(c).F_EQ = 1
        S1(i).S(c).F_LP = 1
        S1(i).S(c).F_LV = 1.33
        S1(i).S(c).F_ANCH_P = 1.1
        S1(i).S(c).F_ANCH_T = 1.1
        S1(i).S(c).F_Wall = 1
        S1(i).S(c).F_gDSTAB = 1.1
        S1(i).S(c).F_gSTAB = 0.9
        S1(i).S(c).F_RES = 1
        S1(i).S(c).F_WaterDR = 1
        S1(i).S(c).F_WaterRES = 1
        S1(i).S(c).F_HYDgDST = 1.35
        S1(i).S(c).F_HYDgSTAB = 0.9
        S1(i).S(c).F_DriveEarth = 1
        S1(i).S(c).UseGlobalMultiplierInParatie = False
        S1(i).S(c).F_LPfavor = 0.9
        S1(i).S(c).F_LVfavor = 0
        S1(i).S(c).UseWallFS = True
        S1(i).S(c).AllowFSgeoUSER = False
        S1(i).S(c).IsService = False

        S1(i).S(c).LinkCaseToSpecificSlopeCase = False
        S1(i).S(c).SlopeLinkCase = 0
        S1(i).S(c).RcombPiles = 3
        S1(i).S(c).RcombHelical = 3
        ' F_Slope is 1.1 only in the two 220 fundamental combinations of this code. The 240 ones
        ' keep it at 1.
        S1(i).S(c).F_Slope = 1.1
        S1(i).S(c).F_Bearing = 1
        S1(i).S(c).F_Sliding = 1
        S1(i).S(c).UseOnlyInSlope = False
        S1(i).S(c).UseInSlope = True
        ' The 220 standard fundamental entry uses nail factors of 1.2, 1.5 and 1.3, lower than the
        ' 1.35, 1.7 and 1.45 of its 240 counterpart. It keeps the same skin factors, 1.8 and 1.4,
        ' and the same F_PL of 1.9.
        S1(i).S(c).F_FrNailM = 1.2
        S1(i).S(c).F_CnailM = 1.5
        S1(i).S(c).F_SuNailM = 1.3
        S1(i).S(c).F_QskinNails = 1.8
        S1(i).S(c).F_QskinNailsTests = 1.4
        S1(i).S(c).F_Qskin = S1(i).S(c).F_QskinNailsTests


        S1(i).S(c).F_PL = 1.9
        S1(i).S(c).F_EksB = 1
        'FS PANNELLI
        S1(i).S(c).UseFS_STR_Nails = False
        S1(i).S(c).FS_STR_NAILS = 1
        S1(i).S(c).UseCustomFS_DriveActive = False
        S1(i).S(c).FS_DriveActive = 1
        S1(i).S(c).UseCustomFS_DriveAtRest = False
        S1(i).S(c).FS_DriveAtRest = 1
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = False
        S1(i).S(c).SlopeLinkCase = 0
        S1(i).S(c).HasFSslopeRequirements = True
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = -1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = -1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = -1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = -1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = -1
        S1(i).S(c).DivideRatEnd = False
        S1(i).S(c).FS_STR_SoilNailFacing = 1.35
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5
        S1(i).S(c).UseSoilReinf_FS = False
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If


        c = 5
        S1(i).S(c).Name = "220 Fundamental (sens)"
        S1(i).S(c).F_C = 1.25
        S1(i).S(c).F_Fr = 1.25
        S1(i).S(c).F_Su = 1.4
        S1(i).S(c).F_EQ = 1
        S1(i).S(c).F_LP = 1
        S1(i).S(c).F_LV = 1.33
        S1(i).S(c).F_ANCH_P = 1.1
        S1(i).S(c).F_ANCH_T = 1.1
        S1(i).S(c).F_Wall = 1
        S1(i).S(c).F_gDSTAB = 1.1
        S1(i).S(c).F_gSTAB = 0.9
        S1(i).S(c).F_RES = 1
        S1(i).S(c).F_WaterDR = 1
        S1(i).S(c).F_WaterRES = 1
        S1(i).S(c).F_HYDgDST = 1.35
        S1(i).S(c).F_HYDgSTAB = 0.9
        S1(i).S(c).F_DriveEarth = 1
        S1(i).S(c).UseGlobalMultiplierInParatie = False
        S1(i).S(c).F_LPfavor = 0.9
        S1(i).S(c).F_LVfavor = 0
        S1(i).S(c).UseWallFS = True
        S1(i).S(c).AllowFSgeoUSER = False
        S1(i).S(c).IsService = False

        S1(i).S(c).RcombPiles = 3
        S1(i).S(c).RcombHelical = 3
        S1(i).S(c).F_Slope = 1.1
        S1(i).S(c).F_Bearing = 1
        S1(i).S(c).F_Sliding = 1
        S1(i).S(c).UseOnlyInSlope = False
        S1(i).S(c).UseInSlope = True
        S1(i).S(c).F_FrNailM = 1.3
        S1(i).S(c).F_CnailM = 1.65
        S1(i).S(c).F_SuNailM = 1.4

        S1(i).S(c).F_QskinNails = 1.8
        ' In each of the four stand and sens pairs of this code, the sens entry's
        ' F_QskinNailsTests and F_PL are both 0.1 higher while F_QskinNails is unchanged. Here
        ' that gives 1.4 to 1.5 and 1.9 to 2. The accidental pairs go from 1.3 to 1.4 and from 1
        ' to 1.1.
        S1(i).S(c).F_QskinNailsTests = 1.5
        S1(i).S(c).F_Qskin = S1(i).S(c).F_QskinNailsTests

        S1(i).S(c).F_PL = 2
        S1(i).S(c).F_EksB = 1
        'FS PANNELLI
        S1(i).S(c).UseFS_STR_Nails = False
        S1(i).S(c).FS_STR_NAILS = 1
        S1(i).S(c).UseCustomFS_DriveActive = False
        S1(i).S(c).FS_DriveActive = 1
        S1(i).S(c).UseCustomFS_DriveAtRest = False
        S1(i).S(c).FS_DriveAtRest = 1

        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = False
        S1(i).S(c).SlopeLinkCase = 0
        S1(i).S(c).HasFSslopeRequirements = True
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = -1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = -1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = -1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = -1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = -1
        S1(i).S(c).DivideRatEnd = False
        S1(i).S(c).FS_STR_SoilNailFacing = 1.35
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5
        S1(i).S(c).UseSoilReinf_FS = False
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If


        c = 6
        S1(i).S(c).Name = "220 Accidental (stand)"
        S1(i).S(c).F_C = 1.25
        S1(i).S(c).F_Fr = 1.25
        S1(i).S(c).F_Su = 1.4
        S1(i).S(c).F_EQ = 1

        S1(i).S(c).F_LP = 1
        ' F_LV is 0 in both 220 accidental combinations, while the 240 accidental ones use 1.
        S1(i).S(c).F_LV = 0
        S1(i).S(c).F_ANCH_P = 1.1
        S1(i).S(c).F_ANCH_T = 1.1
        S1(i).S(c).F_Wall = 1
        S1(i).S(c).F_gDSTAB = 1.1
        S1(i).S(c).F_gSTAB = 0.9
        S1(i).S(c).F_RES = 1
        S1(i).S(c).F_WaterDR = 1
        S1(i).S(c).F_WaterRES = 1
        S1(i).S(c).F_HYDgDST = 1.35
        S1(i).S(c).F_HYDgSTAB = 0.9
        S1(i).S(c).F_DriveEarth = 1
        S1(i).S(c).UseGlobalMultiplierInParatie = False
        S1(i).S(c).F_LPfavor = 0.9
        S1(i).S(c).F_LVfavor = 0
        S1(i).S(c).UseWallFS = True
        S1(i).S(c).AllowFSgeoUSER = False
        S1(i).S(c).IsService = False

        S1(i).S(c).RcombPiles = 3
        S1(i).S(c).RcombHelical = 3
        S1(i).S(c).F_Slope = 1
        S1(i).S(c).F_Bearing = 1
        S1(i).S(c).F_Sliding = 1
        S1(i).S(c).UseOnlyInSlope = False
        S1(i).S(c).UseInSlope = True
        ' Apart from F_LV, this entry matches 240 accidental 1-2a (stand) in every factor: nails
        ' 1.1, 1.4 and 1.2, skin 1.6 and 1.3, F_PL 1 and F_Slope 1.
        S1(i).S(c).F_FrNailM = 1.1
        S1(i).S(c).F_CnailM = 1.4
        S1(i).S(c).F_SuNailM = 1.2

        S1(i).S(c).F_QskinNails = 1.6
        S1(i).S(c).F_QskinNailsTests = 1.3
        S1(i).S(c).F_Qskin = S1(i).S(c).F_QskinNailsTests

        S1(i).S(c).F_PL = 1
        S1(i).S(c).F_EksB = 1
        'FS PANNELLI
        S1(i).S(c).UseFS_STR_Nails = False
        S1(i).S(c).FS_STR_NAILS = 1
        S1(i).S(c).UseCustomFS_DriveActive = False
        S1(i).S(c).FS_DriveActive = 1
        S1(i).S(c).UseCustomFS_DriveAtRest = False
        S1(i).S(c).FS_DriveAtRest = 1
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = False
        S1(i).S(c).SlopeLinkCase = 0
        S1(i).S(c).HasFSslopeRequirements = True
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = -1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = -1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = -1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = -1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = -1
        S1(i).S(c).DivideRatEnd = False
        S1(i).S(c).FS_STR_SoilNailFacing = 1.35
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5
        S1(i).S(c).UseSoilReinf_FS = False
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If


        c = 7
        S1(i).S(c).Name = "220 Accidental (sens)"
        S1(i).S(c).F_C = 1.25
        S1(i).S(c).F_Fr = 1.25
        S1(i).S(c).F_Su = 1.4
        S1(i).S(c).F_EQ = 1

        S1(i).S(c).F_LP = 1
        S1(i).S(c).F_LV = 0
        S1(i).S(c).F_ANCH_P = 1.1
        S1(i).S(c).F_ANCH_T = 1.1
        S1(i).S(c).F_Wall = 1
        S1(i).S(c).F_gDSTAB = 1.1
        S1(i).S(c).F_gSTAB = 0.9
        S1(i).S(c).F_RES = 1
        S1(i).S(c).F_WaterDR = 1
        S1(i).S(c).F_WaterRES = 1
        S1(i).S(c).F_HYDgDST = 1.35
        S1(i).S(c).F_HYDgSTAB = 0.9
        S1(i).S(c).F_DriveEarth = 1
        S1(i).S(c).UseGlobalMultiplierInParatie = False
        S1(i).S(c).F_LPfavor = 0.9
        S1(i).S(c).F_LVfavor = 0
        S1(i).S(c).UseWallFS = True
        S1(i).S(c).AllowFSgeoUSER = False
        S1(i).S(c).IsService = False

        S1(i).S(c).UseFS_STR_Nails = False
        S1(i).S(c).FS_STR_NAILS = 1
        S1(i).S(c).RcombPiles = 3
        S1(i).S(c).RcombHelical = 3
        S1(i).S(c).F_Slope = 1
        S1(i).S(c).F_Bearing = 1
        S1(i).S(c).F_Sliding = 1
        S1(i).S(c).UseOnlyInSlope = False
        S1(i).S(c).UseInSlope = True
        ' Apart from F_LV, this entry matches 240 accidental 2b (sens) in every factor: nails 1.2,
        ' 1.5 and 1.3, skin 1.6 and 1.4, and F_PL 1.1.
        S1(i).S(c).F_FrNailM = 1.2
        S1(i).S(c).F_CnailM = 1.5
        S1(i).S(c).F_SuNailM = 1.3

        S1(i).S(c).F_QskinNails = 1.6
        S1(i).S(c).F_QskinNailsTests = 1.4
        S1(i).S(c).F_Qskin = S1(i).S(c).F_QskinNailsTests

        S1(i).S(c).F_PL = 1.1
        S1(i).S(c).F_EksB = 1
        'FS PANNELLI
        S1(i).S(c).UseFS_STR_Nails = False
        S1(i).S(c).FS_STR_NAILS = 1
        S1(i).S(c).UseCustomFS_DriveActive = False
        S1(i).S(c).FS_DriveActive = 1
        S1(i).S(c).UseCustomFS_DriveAtRest = False
        S1(i).S(c).FS_DriveAtRest = 1
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = False
        S1(i).S(c).SlopeLinkCase = 0
        S1(i).S(c).HasFSslopeRequirements = True
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = -1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = -1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = -1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = -1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = -1
        S1(i).S(c).DivideRatEnd = False
        S1(i).S(c).FS_STR_SoilNailFacing = 1.35
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5
        S1(i).S(c).UseSoilReinf_FS = False
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If


        '=========================
        '=========================
        '=========================
        i = 6 'DIN 1054 (2005)
        ' There are seven DIN combinations: GZ2 service, three GZ1B and three GZ1C.
        ' HasGeneralCodeMode and GeneralCodeMode are not set for this code, so they keep the
        ' values the element got from ReDim S1 (False and 0).
        ReDim Preserve S1(i).S(6)
        S1(i).Name = "DIN 1054 (2005)"

        'GZ2(SLS)-GE02
        c = 0
        S1(i).S(c).Name = "GZ2 (SLS)"
        S1(i).S(c).Description = "Service combination"
        S1(i).S(c).F_C = 1
        S1(i).S(c).F_Fr = 1
        S1(i).S(c).F_Su = 1
        S1(i).S(c).F_EQ = 1

        S1(i).S(c).F_LP = 1
        S1(i).S(c).F_LV = 1
        S1(i).S(c).F_ANCH_P = 1
        S1(i).S(c).F_ANCH_T = 1
        S1(i).S(c).F_Wall = 1
        S1(i).S(c).F_gDSTAB = 1
        S1(i).S(c).F_gSTAB = 1
        S1(i).S(c).F_RES = 1
        S1(i).S(c).F_WaterDR = 1
        S1(i).S(c).F_WaterRES = 1
        S1(i).S(c).F_HYDgDST = 1
        S1(i).S(c).F_HYDgSTAB = 1
        S1(i).S(c).F_DriveEarth = 1
        S1(i).S(c).UseGlobalMultiplierInParatie = False
        S1(i).S(c).F_LPfavor = 1
        S1(i).S(c).F_LVfavor = 0
        S1(i).S(c).UseWallFS = True
        S1(i).S(c).AllowFSgeoUSER = False
        S1(i).S(c).IsService = False
        S1(i).S(c).FS_STR_SoilNailFacing = 1.35
        S1(i).S(c).RcombPiles = 3
        S1(i).S(c).RcombHelical = 3
        S1(i).S(c).F_Slope = 1
        S1(i).S(c).F_Bearing = 1
        S1(i).S(c).F_Sliding = 1
        S1(i).S(c).UseOnlyInSlope = False
        S1(i).S(c).UseInSlope = True
        S1(i).S(c).F_FrNailM = 1
        S1(i).S(c).F_CnailM = 1
        S1(i).S(c).F_SuNailM = 1

        ' As in XP P 94, F_QskinNails and F_QskinNailsTests are literals and F_Qskin copies the
        ' tests value afterwards, so all three are 1 in GZ2. Every DIN entry follows this order.
        S1(i).S(c).F_QskinNails = 1
        S1(i).S(c).F_QskinNailsTests = 1
        S1(i).S(c).F_Qskin = S1(i).S(c).F_QskinNailsTests

        S1(i).S(c).F_PL = 1
        S1(i).S(c).F_EksB = 1
        'FS PANNELLI
        S1(i).S(c).UseFS_STR_Nails = False
        S1(i).S(c).FS_STR_NAILS = 1
        S1(i).S(c).UseCustomFS_DriveActive = False
        S1(i).S(c).FS_DriveActive = 1
        S1(i).S(c).UseCustomFS_DriveAtRest = False
        S1(i).S(c).FS_DriveAtRest = 1
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = False
        S1(i).S(c).SlopeLinkCase = 0
        ' HasFSslopeRequirements is False in GZ2, the GZ1B combinations and the AASHTO strength
        ' and extreme ones. Their minimums are still filled, so every record carries all six
        ' values.
        S1(i).S(c).HasFSslopeRequirements = False
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = -1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = -1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = -1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = -1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = -1
        S1(i).S(c).DivideRatEnd = False
        S1(i).S(c).FS_STR_SoilNailFacing = 1.35
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5
        S1(i).S(c).UseSoilReinf_FS = False
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If

        'GZ1B_LC1("STR-GE02")
        c = 1
        S1(i).S(c).Name = "GZ 1B_LC1"
        S1(i).S(c).Description = "(STR-GE02). General combination CA 1 with Safety Class SC 1. Persistent design situation according to DIN 1055-100:2001 (1) 1st indent. EQU, UPL, and HYD safety factors obtained from GZ1A."
        ' GZ1B LC1 raises F_C and F_Su to 1.25 but keeps F_Fr at 1. Its nail factors follow the
        ' same split.
        S1(i).S(c).F_C = 1.25
        S1(i).S(c).F_Fr = 1
        S1(i).S(c).F_Su = 1.25

        S1(i).S(c).F_EQ = 0
        S1(i).S(c).F_LP = 1
        ' F_LP is 1 in every DIN entry. The GZ1B entries factor F_LV (1.5, 1.3 and 1 across LC1 to
        ' LC3) and set F_LPfavor to 0.9.
        S1(i).S(c).F_LV = 1.5
        S1(i).S(c).F_ANCH_P = 1.1
        S1(i).S(c).F_ANCH_T = 1.1
        S1(i).S(c).F_Wall = 1
        S1(i).S(c).F_gDSTAB = 1
        S1(i).S(c).F_gSTAB = 0.9
        S1(i).S(c).F_RES = 1.4
        ' F_WaterDR and F_DriveEarth are both 1.35 in LC1. LC2 sets them to 1 and 1.2, and LC3 to
        ' 1.2 and 1, so unlike the EC7 blocks they are not kept equal across GZ1B.
        S1(i).S(c).F_WaterDR = 1.35
        S1(i).S(c).F_WaterRES = 1
        S1(i).S(c).F_HYDgDST = 1
        S1(i).S(c).F_HYDgSTAB = 0.9
        S1(i).S(c).F_DriveEarth = 1.35
        S1(i).S(c).UseGlobalMultiplierInParatie = True
        S1(i).S(c).F_LPfavor = 0.9
        S1(i).S(c).F_LVfavor = 0
        S1(i).S(c).UseWallFS = True
        S1(i).S(c).AllowFSgeoUSER = False
        S1(i).S(c).IsService = False
        S1(i).S(c).RcombPiles = 1
        S1(i).S(c).RcombHelical = 1
        S1(i).S(c).F_Slope = 1
        S1(i).S(c).F_Bearing = 1
        S1(i).S(c).F_Sliding = 1
        S1(i).S(c).UseOnlyInSlope = False
        S1(i).S(c).UseInSlope = True
        S1(i).S(c).F_FrNailM = 1
        S1(i).S(c).F_CnailM = 1.25
        S1(i).S(c).F_SuNailM = 1.25
        ' All six GZ1B and GZ1C entries use 1.1 for the tests factor, so F_Qskin is 1.1 in each.
        ' F_QskinNails steps from 1.4 to 1.3 to 1.2 across LC1, LC2 and LC3 in both groups.
        S1(i).S(c).F_QskinNails = 1.4
        S1(i).S(c).F_QskinNailsTests = 1.1
        S1(i).S(c).F_Qskin = S1(i).S(c).F_QskinNailsTests


        S1(i).S(c).F_PL = 1
        S1(i).S(c).F_EksB = 1
        'FS PANNELLI
        S1(i).S(c).UseFS_STR_Nails = False
        S1(i).S(c).FS_STR_NAILS = 1
        S1(i).S(c).UseCustomFS_DriveActive = False
        S1(i).S(c).FS_DriveActive = 1
        ' FS_DriveAtRest differs from 1 only where UseCustomFS_DriveAtRest is True. That is 1.2
        ' here, 1.1 in GZ1B LC2, and 1.35 in the AASHTO strength and extreme combinations.
        S1(i).S(c).UseCustomFS_DriveAtRest = True
        S1(i).S(c).FS_DriveAtRest = 1.2
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = True
        ' This links each GZ1B combination to the GZ1C one with the same load-combination number.
        ' c + 3 gives 4 for LC1, 5 for LC2 and 6 for LC3, which matches the GZ1C descriptions "in
        ' association with GZ1B load combination 1/2/3". Inserting, removing or moving any entry
        ' from index 1 to 6 breaks this offset.
        S1(i).S(c).SlopeLinkCase = c + 3
        S1(i).S(c).HasFSslopeRequirements = False
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = -1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = -1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = -1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = -1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = -1
        ' DivideRatEnd is True only in Greek DA-2*, the three GZ1B combinations and GZ 1C. Every
        ' other combination sets it to False.
        S1(i).S(c).DivideRatEnd = True
        S1(i).S(c).FS_STR_SoilNailFacing = 1.35
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5
        S1(i).S(c).UseSoilReinf_FS = False
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If

        'GZ1B_LC2("STR-GE02")
        c = 2
        ' Against LC1, LC2 lowers F_C and F_Su to 1.15, F_LV to 1.3, F_RES to 1.3 and F_DriveEarth
        ' to 1.2. It raises F_gSTAB to 0.95.
        S1(i).S(c).Name = "GZ 1B_LC2"
        S1(i).S(c).Description = "(STR-GE02). Rare combination CA 2 with Safety Class SC 1 or General Combination CA1 with condition Safety Class SC2. Transient design situation according to DIN 1055-100:2001 (1), second indent. EQU, UPL, and HYD safety factors obtained from GZ1A."
        S1(i).S(c).F_C = 1.15
        S1(i).S(c).F_Fr = 1

        S1(i).S(c).F_Su = 1.15
        S1(i).S(c).F_EQ = 0
        S1(i).S(c).F_LP = 1
        S1(i).S(c).F_LV = 1.3
        S1(i).S(c).F_ANCH_P = 1.1
        S1(i).S(c).F_ANCH_T = 1.1
        S1(i).S(c).F_Wall = 1
        S1(i).S(c).F_gDSTAB = 1
        S1(i).S(c).F_gSTAB = 0.95
        S1(i).S(c).F_RES = 1.3
        S1(i).S(c).F_WaterDR = 1
        S1(i).S(c).F_WaterRES = 1
        S1(i).S(c).F_HYDgDST = 1
        ' F_HYDgSTAB rises to 0.95 together with F_gSTAB. GZ1C LC2 repeats both 0.95 values, and
        ' no other combination uses 0.95 for either field.
        S1(i).S(c).F_HYDgSTAB = 0.95
        S1(i).S(c).F_DriveEarth = 1.2
        S1(i).S(c).UseGlobalMultiplierInParatie = True
        S1(i).S(c).F_LPfavor = 0.9
        S1(i).S(c).F_LVfavor = 0
        S1(i).S(c).UseWallFS = True
        S1(i).S(c).AllowFSgeoUSER = False
        S1(i).S(c).IsService = False
        S1(i).S(c).RcombPiles = 1
        S1(i).S(c).RcombHelical = 1
        S1(i).S(c).F_Slope = 1
        S1(i).S(c).F_Bearing = 1
        S1(i).S(c).F_Sliding = 1
        S1(i).S(c).UseOnlyInSlope = False
        S1(i).S(c).UseInSlope = True
        S1(i).S(c).F_FrNailM = 1
        S1(i).S(c).F_CnailM = 1.15
        S1(i).S(c).F_SuNailM = 1.15

        S1(i).S(c).F_QskinNails = 1.3
        S1(i).S(c).F_QskinNailsTests = 1.1
        S1(i).S(c).F_Qskin = S1(i).S(c).F_QskinNailsTests


        S1(i).S(c).F_PL = 1
        S1(i).S(c).F_EksB = 1
        'FS PANNELLI
        S1(i).S(c).UseFS_STR_Nails = False
        S1(i).S(c).FS_STR_NAILS = 1
        S1(i).S(c).UseCustomFS_DriveActive = False
        S1(i).S(c).FS_DriveActive = 1
        S1(i).S(c).UseCustomFS_DriveAtRest = True
        S1(i).S(c).FS_DriveAtRest = 1.1
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = True
        S1(i).S(c).SlopeLinkCase = c + 3
        S1(i).S(c).HasFSslopeRequirements = False
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = -1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = -1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = -1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = -1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = -1
        S1(i).S(c).DivideRatEnd = True
        S1(i).S(c).FS_STR_SoilNailFacing = 1.35
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5
        S1(i).S(c).UseSoilReinf_FS = False
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If

        'GZ1B_LC3("STR-GE02")
        c = 3
        ' LC3 lowers F_C and F_Su to 1.1, F_LV to 1, F_RES to 1.2 and F_DriveEarth to 1. F_WaterDR
        ' is 1.2.
        S1(i).S(c).Name = "GZ 1B_LC3"
        S1(i).S(c).Description = "(STR-GE02). Accidental combination CA 3 with Safety Class SC 2 or Rare Combination CA 2 with condition of Safety Class SC 3. Accidental design situation or seismic loading according to DIN 1055-100:2001 (1) third and fourth indent. EQU, UPL, and HYD safety factors obtained from GZ1A."
        S1(i).S(c).F_C = 1.1
        S1(i).S(c).F_Fr = 1

        S1(i).S(c).F_Su = 1.1
        S1(i).S(c).F_EQ = 0
        S1(i).S(c).F_LP = 1
        S1(i).S(c).F_LV = 1
        S1(i).S(c).F_ANCH_P = 1.1
        S1(i).S(c).F_ANCH_T = 1.1
        S1(i).S(c).F_Wall = 1
        S1(i).S(c).F_gDSTAB = 1
        S1(i).S(c).F_gSTAB = 0.9
        S1(i).S(c).F_RES = 1.2
        S1(i).S(c).F_WaterDR = 1.2
        S1(i).S(c).F_WaterRES = 1
        S1(i).S(c).F_HYDgDST = 1
        S1(i).S(c).F_HYDgSTAB = 0.9
        S1(i).S(c).F_DriveEarth = 1
        S1(i).S(c).UseGlobalMultiplierInParatie = True
        S1(i).S(c).F_LPfavor = 0.9
        S1(i).S(c).F_LVfavor = 0
        S1(i).S(c).UseWallFS = True
        S1(i).S(c).AllowFSgeoUSER = False
        S1(i).S(c).IsService = False
        S1(i).S(c).RcombPiles = 1
        S1(i).S(c).RcombHelical = 1
        S1(i).S(c).F_Slope = 1
        S1(i).S(c).F_Bearing = 1
        S1(i).S(c).F_Sliding = 1
        S1(i).S(c).UseOnlyInSlope = False
        S1(i).S(c).UseInSlope = True
        S1(i).S(c).F_FrNailM = 1
        ' Here the nail factors again equal F_C and F_Su, 1.1 each, with F_FrNailM held at 1 as in
        ' LC1 and LC2. Across GZ1B these two nail factors therefore step from 1.25 to 1.15 to 1.1.
        S1(i).S(c).F_CnailM = 1.1
        S1(i).S(c).F_SuNailM = 1.1

        S1(i).S(c).F_QskinNails = 1.2
        S1(i).S(c).F_QskinNailsTests = 1.1
        S1(i).S(c).F_Qskin = S1(i).S(c).F_QskinNailsTests


        S1(i).S(c).F_PL = 1
        S1(i).S(c).F_EksB = 1
        'FS PANNELLI
        S1(i).S(c).UseFS_STR_Nails = False
        S1(i).S(c).FS_STR_NAILS = 1
        S1(i).S(c).UseCustomFS_DriveActive = False
        S1(i).S(c).FS_DriveActive = 1
        S1(i).S(c).UseCustomFS_DriveAtRest = False
        S1(i).S(c).FS_DriveAtRest = 1
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = True
        S1(i).S(c).SlopeLinkCase = c + 3
        S1(i).S(c).HasFSslopeRequirements = False
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = -1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = -1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = -1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = -1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = -1
        S1(i).S(c).DivideRatEnd = True
        S1(i).S(c).FS_STR_SoilNailFacing = 1.35
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5
        S1(i).S(c).UseSoilReinf_FS = False
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If

        'GZ1C-GE01-STR
        c = 4
        ' GZ 1C applies 1.25 to all three soil strengths, F_RES 1.4 and F_LV 1.3. LC2 and LC3 step
        ' these down to 1.15 and 1.1.
        S1(i).S(c).Name = "GZ 1C(GE0-3)"
        S1(i).S(c).Description = "Limit state of loss of overall stability in association with GZ1B load combination 1"

        S1(i).S(c).F_C = 1.25
        ' The three GZ1C entries apply one value to F_C, F_Fr and F_Su: 1.25, 1.15 and 1.1. GZ1B
        ' keeps F_Fr at 1 and factors only F_C and F_Su, so GZ1C is where F_Fr rises above 1 in
        ' this code.
        S1(i).S(c).F_Fr = 1.25
        S1(i).S(c).F_Su = 1.25
        S1(i).S(c).F_EQ = 1
        S1(i).S(c).F_LP = 1
        S1(i).S(c).F_LV = 1.3
        S1(i).S(c).F_ANCH_P = 1.1
        S1(i).S(c).F_ANCH_T = 1.1
        S1(i).S(c).F_Wall = 1
        S1(i).S(c).F_gDSTAB = 1
        S1(i).S(c).F_gSTAB = 0.9
        S1(i).S(c).F_RES = 1.4
        S1(i).S(c).F_WaterDR = 1
        S1(i).S(c).F_WaterRES = 1
        S1(i).S(c).F_HYDgDST = 1
        S1(i).S(c).F_HYDgSTAB = 0.9
        S1(i).S(c).F_DriveEarth = 1
        S1(i).S(c).UseGlobalMultiplierInParatie = False
        S1(i).S(c).F_LPfavor = 0.9
        S1(i).S(c).F_LVfavor = 0
        S1(i).S(c).UseWallFS = True
        S1(i).S(c).AllowFSgeoUSER = False
        S1(i).S(c).IsService = False
        ' Both selectors are 1 in all six GZ1B and GZ1C entries. Only GZ2 uses 3 in this code.
        S1(i).S(c).RcombPiles = 1
        S1(i).S(c).RcombHelical = 1
        S1(i).S(c).F_Slope = 1
        S1(i).S(c).F_Bearing = 1
        S1(i).S(c).F_Sliding = 1
        ' The three GZ1C combinations are limited to slope analysis, and they are the targets of
        ' the GZ1B links above. They are also the only DIN combinations with UseFS_STR_Nails True.
        S1(i).S(c).UseOnlyInSlope = True
        S1(i).S(c).UseInSlope = True
        S1(i).S(c).F_FrNailM = 1.25
        S1(i).S(c).F_CnailM = 1.25
        S1(i).S(c).F_SuNailM = 1.25
        S1(i).S(c).F_QskinNails = 1.4
        S1(i).S(c).F_QskinNailsTests = 1.1
        S1(i).S(c).F_Qskin = S1(i).S(c).F_QskinNailsTests


        S1(i).S(c).F_PL = 1
        S1(i).S(c).F_EksB = 1
        'FS PANNELLI
        S1(i).S(c).UseFS_STR_Nails = True       'TRUE= Utilizza FS_STR x quei Case che trovano i puntatori all'interno del file NAILS
        ' FS_STR_NAILS stays at 1.15 in all three GZ1C entries while their soil and nail factors
        ' step from 1.25 to 1.15 to 1.1.
        S1(i).S(c).FS_STR_NAILS = 1.15
        S1(i).S(c).UseCustomFS_DriveActive = False
        S1(i).S(c).FS_DriveActive = 1
        S1(i).S(c).UseCustomFS_DriveAtRest = False
        S1(i).S(c).FS_DriveAtRest = 1
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = False
        S1(i).S(c).SlopeLinkCase = 0
        S1(i).S(c).HasFSslopeRequirements = True
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = -1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = -1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = -1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = -1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = -1
        S1(i).S(c).DivideRatEnd = True
        S1(i).S(c).FS_STR_SoilNailFacing = 1.35
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5
        S1(i).S(c).UseSoilReinf_FS = False
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If


        'GZ1C-GE02-EQU
        c = 5
        S1(i).S(c).Name = "GZ 1C LC2(GEO-3)"
        S1(i).S(c).Description = "(GE0-3). Limit state of loss of overall stability in association with GZ1B load combination 2"

        S1(i).S(c).F_C = 1.15 'gammaC
        S1(i).S(c).F_Fr = 1.15 'gammaPhi
        S1(i).S(c).F_Su = 1.15 'gammaCu
        S1(i).S(c).F_EQ = 1 'gammaGamma
        S1(i).S(c).F_LP = 1 'gammaQ
        ' In LC2 F_LV is 1.2 and F_RES is 1, and in LC3 both are 1. The soil and nail factors are
        ' what step through 1.15 and 1.1, and F_RES 1.4 is kept by GZ 1C alone.
        S1(i).S(c).F_LV = 1.2 'gammaQVar
        S1(i).S(c).F_ANCH_P = 1.1
        S1(i).S(c).F_ANCH_T = 1.1
        S1(i).S(c).F_Wall = 1 'GammaE
        S1(i).S(c).F_gDSTAB = 1 'GammaStr
        S1(i).S(c).F_gSTAB = 0.95 'gammaStb
        S1(i).S(c).F_RES = 1 'GammaRviT
        S1(i).S(c).F_WaterDR = 1 'gammaHyd
        S1(i).S(c).F_WaterRES = 1
        S1(i).S(c).F_HYDgDST = 1
        S1(i).S(c).F_HYDgSTAB = 0.95
        S1(i).S(c).F_DriveEarth = 1 'gammaInst inclined
        S1(i).S(c).UseGlobalMultiplierInParatie = False
        S1(i).S(c).F_LPfavor = 0.9
        S1(i).S(c).F_LVfavor = 0
        S1(i).S(c).UseWallFS = True
        S1(i).S(c).AllowFSgeoUSER = False
        S1(i).S(c).IsService = False
        S1(i).S(c).RcombPiles = 1
        S1(i).S(c).RcombHelical = 1

        S1(i).S(c).F_Slope = 1
        S1(i).S(c).F_Bearing = 1
        S1(i).S(c).F_Sliding = 1
        S1(i).S(c).UseOnlyInSlope = True
        S1(i).S(c).UseInSlope = True
        S1(i).S(c).F_FrNailM = 1.15
        S1(i).S(c).F_CnailM = 1.15
        S1(i).S(c).F_SuNailM = 1.15
        S1(i).S(c).F_QskinNails = 1.3
        S1(i).S(c).F_QskinNailsTests = 1.1

        S1(i).S(c).F_Qskin = S1(i).S(c).F_QskinNailsTests


        S1(i).S(c).F_PL = 1
        S1(i).S(c).F_EksB = 1

        'FS PANNELLI
        S1(i).S(c).UseFS_STR_Nails = True       'TRUE= Utilizza FS_STR x quei Case che trovano i puntatori all'interno del file NAILS
        S1(i).S(c).FS_STR_NAILS = 1.15
        S1(i).S(c).UseCustomFS_DriveActive = False
        S1(i).S(c).FS_DriveActive = 1
        S1(i).S(c).UseCustomFS_DriveAtRest = False
        S1(i).S(c).FS_DriveAtRest = 1
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = False
        S1(i).S(c).SlopeLinkCase = 0
        S1(i).S(c).HasFSslopeRequirements = True
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = -1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = -1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = -1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = -1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = -1
        S1(i).S(c).DivideRatEnd = False
        S1(i).S(c).FS_STR_SoilNailFacing = 1.35
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5
        S1(i).S(c).UseSoilReinf_FS = False
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If

        'GZ1C-GE03-SEISM
        c = 6
        S1(i).S(c).Name = "GZ 1C LC3 (GEO-3)"
        S1(i).S(c).Description = "(GE0-3). Limit state of loss of overall stability for seismic condtions in association with GZ1B load combination 3"
        ' In GZ1C LC3 the soil and nail factors are all 1.1 and F_LV is 1. F_gSTAB and F_HYDgSTAB
        ' return to 0.9 after LC2's 0.95. The skin factors 1.2 and 1.1 match GZ1B LC3, the entry
        ' that links here.
        S1(i).S(c).F_C = 1.1 'gammaC
        S1(i).S(c).F_Fr = 1.1 'gammaPhi
        S1(i).S(c).F_Su = 1.1 'gammaCu
        S1(i).S(c).F_EQ = 1 'gammaGamma
        S1(i).S(c).F_LP = 1 'gammaQ
        S1(i).S(c).F_LV = 1 'gammaQVar
        S1(i).S(c).F_ANCH_P = 1.1
        S1(i).S(c).F_ANCH_T = 1.1
        S1(i).S(c).F_Wall = 1 'GammaE
        S1(i).S(c).F_gDSTAB = 1 'GammaStr
        S1(i).S(c).F_gSTAB = 0.9 'gammaStb
        S1(i).S(c).F_RES = 1 'GammaRviT
        S1(i).S(c).F_WaterDR = 1 'gammaHyd
        S1(i).S(c).F_WaterRES = 1
        S1(i).S(c).F_HYDgDST = 1
        S1(i).S(c).F_HYDgSTAB = 0.9
        S1(i).S(c).F_DriveEarth = 1 'gammaInst inclined
        S1(i).S(c).UseGlobalMultiplierInParatie = False
        S1(i).S(c).F_LPfavor = 0.9
        S1(i).S(c).F_LVfavor = 0
        S1(i).S(c).UseWallFS = True
        S1(i).S(c).AllowFSgeoUSER = False
        S1(i).S(c).IsService = False
        S1(i).S(c).RcombPiles = 1
        S1(i).S(c).RcombHelical = 1

        S1(i).S(c).F_Slope = 1
        S1(i).S(c).F_Bearing = 1
        S1(i).S(c).F_Sliding = 1
        S1(i).S(c).UseOnlyInSlope = True

        S1(i).S(c).UseInSlope = True
        S1(i).S(c).F_FrNailM = 1.1
        S1(i).S(c).F_CnailM = 1.1
        S1(i).S(c).F_SuNailM = 1.1
        S1(i).S(c).F_QskinNails = 1.2
        S1(i).S(c).F_QskinNailsTests = 1.1
        S1(i).S(c).F_Qskin = S1(i).S(c).F_QskinNailsTests


        S1(i).S(c).F_PL = 1
        S1(i).S(c).F_EksB = 1

        'FS PANNELLI
        S1(i).S(c).UseFS_STR_Nails = True       'TRUE= Utilizza FS_STR x quei Case che trovano i puntatori all'interno del file NAILS
        S1(i).S(c).FS_STR_NAILS = 1.15
        S1(i).S(c).UseCustomFS_DriveActive = False
        S1(i).S(c).FS_DriveActive = 1
        S1(i).S(c).UseCustomFS_DriveAtRest = False
        S1(i).S(c).FS_DriveAtRest = 1
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = False
        S1(i).S(c).SlopeLinkCase = 0
        S1(i).S(c).HasFSslopeRequirements = True
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = -1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = -1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = -1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = -1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = -1
        S1(i).S(c).DivideRatEnd = False
        S1(i).S(c).FS_STR_SoilNailFacing = 1.35
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5
        S1(i).S(c).UseSoilReinf_FS = False
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If

        i = 7

        ReDim Preserve S1(i).S(4)
        S1(i).HasGeneralCodeMode = True 'TRUE= Safety factors are expressed in terms of General soil Code.
        S1(i).GeneralCodeMode = 4 ' AASHTO LRFD Only.

        S1(i).Name = "AASHTO LRFD (2010)"

        ' Unlike codes 1 to 4 and 8, AASHTO sizes and fills PileR before its first combination
        ' block rather than inside it. Either placement yields one PileR per code, because PileR
        ' hangs on S1(i) and not on any S(c).
        ReDim S1(i).PileR(2)
        For p = 0 To S1(i).PileR.GetUpperBound(0)
            S1(i).PileR(p) = New PileResistanceFactors(2)
        Next
        ' AASHTO takes the same pile defaults as code 0, not the EC7 ones.
        a1.SetDefaultServiceUSA(S1(i).PileR)

        c = 0
        S1(i).S(c).Name = "Service I"
        S1(i).S(c).Description = "Normal operational use with winds up to 55 mph. Combination to be used with slope stability. For soil nailed walls, suggested FS obtained from Table 5.3, FHWA0-IF-03-017"

        S1(i).S(c).F_C = 1
        S1(i).S(c).F_Fr = 1
        S1(i).S(c).F_Su = 1
        S1(i).S(c).F_EQ = 1

        S1(i).S(c).F_LP = 1
        S1(i).S(c).F_LV = 1
        S1(i).S(c).F_ANCH_P = 1
        S1(i).S(c).F_ANCH_T = 1
        S1(i).S(c).F_Wall = 1
        S1(i).S(c).F_gDSTAB = 1
        S1(i).S(c).F_gSTAB = 1
        S1(i).S(c).F_RES = 1
        S1(i).S(c).F_WaterDR = 1
        S1(i).S(c).F_WaterRES = 1
        S1(i).S(c).F_HYDgDST = 1
        S1(i).S(c).F_HYDgSTAB = 1
        S1(i).S(c).F_DriveEarth = 1

        S1(i).S(c).UseGlobalMultiplierInParatie = False
        S1(i).S(c).F_LPfavor = 1
        S1(i).S(c).F_LVfavor = 1
        S1(i).S(c).UseWallFS = False
        S1(i).S(c).AllowFSgeoUSER = True
        S1(i).S(c).IsService = True
        ' The three skin factors are independent literals here, 1, 2 and 1.8, with no copy from
        ' F_Su or from the tests value. The other AASHTO entries use 1, 1.54 and 1.39 the same
        ' way, so in this code F_Qskin equals neither F_QskinNails nor F_QskinNailsTests.
        S1(i).S(c).F_Qskin = 1
        S1(i).S(c).F_QskinNails = 2
        S1(i).S(c).F_QskinNailsTests = 1.8
        S1(i).S(c).F_CnailM = 1
        S1(i).S(c).F_FrNailM = 1
        S1(i).S(c).F_SuNailM = 1
        S1(i).S(c).F_PL = 1
        S1(i).S(c).F_EksB = 1

        S1(i).S(c).RcombPiles = 0
        S1(i).S(c).RcombHelical = 2

        S1(i).S(c).F_Slope = 1
        S1(i).S(c).F_Bearing = 1
        S1(i).S(c).F_Sliding = 1
        S1(i).S(c).UseOnlyInSlope = False
        S1(i).S(c).UseInSlope = True

        ' UseFS_STR_Nails is True in only four combinations: this one and the three GZ1C entries.
        ' FS_STR_NAILS is 2 here and 1.15 in those.
        S1(i).S(c).UseFS_STR_Nails = True
        S1(i).S(c).FS_STR_NAILS = 2
        S1(i).S(c).UseCustomFS_DriveActive = False
        S1(i).S(c).FS_DriveActive = 1
        S1(i).S(c).UseCustomFS_DriveAtRest = False
        S1(i).S(c).FS_DriveAtRest = 1
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = False
        S1(i).S(c).SlopeLinkCase = 0
        S1(i).S(c).HasFSslopeRequirements = True
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        ' This is the only block that gives excavation, temporary and permanent slopes three
        ' different minimums, 1.2, 1.333 and 1.538, all above the general 1. The two extreme
        ' categories get 1.1.
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = 1.2
        ' These minimums are given as reciprocals rounded to three decimals. 1 / 0.75 = 1.333 for
        ' temporary slopes and 1 / 0.65 = 1.538 for permanent ones.
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = Math.Round(1.0 / 0.75, 3)
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = Math.Round(1.0 / 0.65, 3)
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = 1.1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = 1.1
        S1(i).S(c).DivideRatEnd = False
        S1(i).S(c).FS_STR_SoilNailFacing = 1.35
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5
        ' Only the AASHTO combinations set UseSoilReinf_FS to True, so only they take the listed
        ' reinforcement factors instead of 1.
        S1(i).S(c).UseSoilReinf_FS = True
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If

        ' Light WALLS
        S1(i).S(c).UseCustomGravityWallFactors = False
        S1(i).S(c).F_gWall_Bearing = 1
        S1(i).S(c).F_gWall_Sliding = 1
        S1(i).S(c).F_gBackFill_Bearing = 1
        S1(i).S(c).F_gBackFill_Sliding = 1

        c = 1
        S1(i).S(c).Name = "Strength Ia"
        S1(i).S(c).Description = "Basic load combination relating to normal use without wind (with min factors for permanent favorable loads). Combination is not applicable to slope stability analysis."

        S1(i).S(c).F_C = 1
        S1(i).S(c).F_Fr = 1
        S1(i).S(c).F_Su = 1
        S1(i).S(c).F_EQ = 0

        S1(i).S(c).F_LP = 1
        S1(i).S(c).F_LV = 1.75
        S1(i).S(c).F_ANCH_P = 1.11
        S1(i).S(c).F_ANCH_T = 1
        S1(i).S(c).F_Wall = 1
        S1(i).S(c).F_gDSTAB = 1
        S1(i).S(c).F_gSTAB = 1
        ' F_RES is 1.33 in Strength Ia, Ib and II and falls to 1 in Extreme I. No other code uses
        ' 1.33 for F_RES.
        S1(i).S(c).F_RES = 1.33

        S1(i).S(c).F_WaterDR = 1
        S1(i).S(c).F_WaterRES = 1
        S1(i).S(c).F_HYDgDST = 1
        S1(i).S(c).F_HYDgSTAB = 1
        ' F_DriveEarth is 1.35 in all four non-service AASHTO entries while F_WaterDR stays at 1.
        ' In the EC7, Italian and Greek blocks the two move together.
        S1(i).S(c).F_DriveEarth = 1.35

        S1(i).S(c).UseGlobalMultiplierInParatie = False 'Brand New (only in blast design yet)
        ' Strength Ia and Ib differ only in F_LP (1 against 1.35) and F_LPfavor (0.9 against 1).
        S1(i).S(c).F_LPfavor = 0.9
        S1(i).S(c).F_LVfavor = 0
        S1(i).S(c).UseWallFS = False
        S1(i).S(c).AllowFSgeoUSER = True
        S1(i).S(c).IsService = False
        S1(i).S(c).F_Qskin = 1
        S1(i).S(c).F_QskinNails = 1.54
        S1(i).S(c).F_QskinNailsTests = 1.39
        S1(i).S(c).F_CnailM = 1
        S1(i).S(c).F_FrNailM = 1
        S1(i).S(c).F_SuNailM = 1
        S1(i).S(c).F_PL = 1
        S1(i).S(c).F_EksB = 1

        S1(i).S(c).RcombPiles = 0
        S1(i).S(c).RcombHelical = 2

        S1(i).S(c).F_Slope = 1
        ' F_Bearing is 1.82 in Strength Ia, Ib, II and Extreme I, the highest bearing factor in
        ' the table. Elsewhere it is 1, except 1.4 in the EC7 DA-2 entries and Greek DA-2*.
        S1(i).S(c).F_Bearing = 1.82
        S1(i).S(c).F_Sliding = 1
        S1(i).S(c).UseOnlyInSlope = False
        ' UseInSlope is False in every AASHTO combination except Service I. The Strength
        ' descriptions state that those combinations do not apply to slope stability.
        S1(i).S(c).UseInSlope = False

        S1(i).S(c).UseFS_STR_Nails = False
        S1(i).S(c).FS_STR_NAILS = 1
        ' UseCustomFS_DriveActive is True only in the four non-service AASHTO entries, each with
        ' FS_DriveActive 1.5 and an at-rest factor of 1.35. Wherever else the flag is assigned, it
        ' is False with FS_DriveActive 1.
        S1(i).S(c).UseCustomFS_DriveActive = True
        S1(i).S(c).FS_DriveActive = 1.5
        S1(i).S(c).UseCustomFS_DriveAtRest = True
        S1(i).S(c).FS_DriveAtRest = 1.35
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = False
        S1(i).S(c).SlopeLinkCase = 0
        S1(i).S(c).HasFSslopeRequirements = False
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = -1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = -1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = -1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = -1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = -1
        S1(i).S(c).DivideRatEnd = False
        S1(i).S(c).FS_STR_SoilNailFacing = 1.35
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5
        S1(i).S(c).UseSoilReinf_FS = True
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If

        ' Light WALLS
        S1(i).S(c).UseCustomGravityWallFactors = True
        S1(i).S(c).F_gWall_Bearing = 1.25
        S1(i).S(c).F_gWall_Sliding = 0.9
        S1(i).S(c).F_gBackFill_Bearing = 1.35
        S1(i).S(c).F_gBackFill_Sliding = 1

        c = 2
        S1(i).S(c).Name = "Strength Ib"
        S1(i).S(c).Description = "Basic load combination relating to normal use without wind (with max factors for permanent favorable loads). Combination is not applicable to slope stability analysis."

        S1(i).S(c).F_C = 1
        S1(i).S(c).F_Fr = 1
        S1(i).S(c).F_Su = 1
        S1(i).S(c).F_EQ = 0

        S1(i).S(c).F_LP = 1.35
        S1(i).S(c).F_LV = 1.75
        S1(i).S(c).F_ANCH_P = 1.11
        S1(i).S(c).F_ANCH_T = 1
        S1(i).S(c).F_Wall = 1
        S1(i).S(c).F_gDSTAB = 1
        S1(i).S(c).F_gSTAB = 1
        S1(i).S(c).F_RES = 1.33

        S1(i).S(c).F_WaterDR = 1
        S1(i).S(c).F_WaterRES = 1
        S1(i).S(c).F_HYDgDST = 1
        S1(i).S(c).F_HYDgSTAB = 1
        S1(i).S(c).F_DriveEarth = 1.35

        S1(i).S(c).UseGlobalMultiplierInParatie = False 'Brand New (only in blast design yet)
        S1(i).S(c).F_LPfavor = 1
        S1(i).S(c).F_LVfavor = 0
        S1(i).S(c).UseWallFS = False
        S1(i).S(c).AllowFSgeoUSER = True
        S1(i).S(c).IsService = False
        S1(i).S(c).F_Qskin = 1
        S1(i).S(c).F_QskinNails = 1.54
        S1(i).S(c).F_QskinNailsTests = 1.39
        S1(i).S(c).F_CnailM = 1
        S1(i).S(c).F_FrNailM = 1
        S1(i).S(c).F_SuNailM = 1
        S1(i).S(c).F_PL = 1
        S1(i).S(c).F_EksB = 1

        S1(i).S(c).RcombPiles = 0
        S1(i).S(c).RcombHelical = 2

        S1(i).S(c).F_Slope = 1
        S1(i).S(c).F_Bearing = 1.82
        S1(i).S(c).F_Sliding = 1
        S1(i).S(c).UseOnlyInSlope = False
        S1(i).S(c).UseInSlope = False

        S1(i).S(c).UseFS_STR_Nails = False
        S1(i).S(c).FS_STR_NAILS = 1
        S1(i).S(c).UseCustomFS_DriveActive = True
        S1(i).S(c).FS_DriveActive = 1.5
        S1(i).S(c).UseCustomFS_DriveAtRest = True
        S1(i).S(c).FS_DriveAtRest = 1.35
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = False
        S1(i).S(c).SlopeLinkCase = 0
        S1(i).S(c).HasFSslopeRequirements = False
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = -1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = -1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = -1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = -1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = -1
        S1(i).S(c).DivideRatEnd = False
        S1(i).S(c).FS_STR_SoilNailFacing = 1.35
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5
        S1(i).S(c).UseSoilReinf_FS = True
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If

        ' Light WALLS
        S1(i).S(c).UseCustomGravityWallFactors = True
        S1(i).S(c).F_gWall_Bearing = 1.25
        S1(i).S(c).F_gWall_Sliding = 0.9
        S1(i).S(c).F_gBackFill_Bearing = 1.35
        S1(i).S(c).F_gBackFill_Sliding = 1

        c = 3
        S1(i).S(c).Name = "Strength II"
        S1(i).S(c).Description = "Load combination relating to the use of bridge by Owner-specified special design vehicles"

        S1(i).S(c).F_C = 1
        S1(i).S(c).F_Fr = 1
        S1(i).S(c).F_Su = 1
        S1(i).S(c).F_EQ = 0

        S1(i).S(c).F_LP = 1.35
        ' Strength II matches Strength Ib factor for factor except F_LV, which is 1.35 here
        ' against 1.75. That leaves F_LP and F_LV equal in this entry.
        S1(i).S(c).F_LV = 1.35
        S1(i).S(c).F_ANCH_P = 1.11
        S1(i).S(c).F_ANCH_T = 1
        S1(i).S(c).F_Wall = 1
        S1(i).S(c).F_gDSTAB = 1
        S1(i).S(c).F_gSTAB = 1
        S1(i).S(c).F_RES = 1.33

        S1(i).S(c).F_WaterDR = 1
        S1(i).S(c).F_WaterRES = 1
        S1(i).S(c).F_HYDgDST = 1
        S1(i).S(c).F_HYDgSTAB = 1
        S1(i).S(c).F_DriveEarth = 1.35

        S1(i).S(c).UseGlobalMultiplierInParatie = False 'Brand New (only in blast design yet)
        S1(i).S(c).F_LPfavor = 1
        S1(i).S(c).F_LVfavor = 0
        S1(i).S(c).UseWallFS = False
        S1(i).S(c).AllowFSgeoUSER = True
        S1(i).S(c).IsService = False
        S1(i).S(c).F_Qskin = 1
        S1(i).S(c).F_QskinNails = 1.54
        S1(i).S(c).F_QskinNailsTests = 1.39
        S1(i).S(c).F_CnailM = 1
        S1(i).S(c).F_FrNailM = 1
        S1(i).S(c).F_SuNailM = 1
        S1(i).S(c).F_PL = 1
        S1(i).S(c).F_EksB = 1
        S1(i).S(c).FS_STR_SoilNailFacing = 1.35


        S1(i).S(c).RcombPiles = 0
        S1(i).S(c).RcombHelical = 2

        S1(i).S(c).F_Slope = 1
        S1(i).S(c).F_Bearing = 1.82
        S1(i).S(c).F_Sliding = 1
        S1(i).S(c).UseOnlyInSlope = False
        S1(i).S(c).UseInSlope = False

        S1(i).S(c).UseFS_STR_Nails = False
        S1(i).S(c).FS_STR_NAILS = 1
        S1(i).S(c).UseCustomFS_DriveActive = True
        S1(i).S(c).FS_DriveActive = 1.5
        S1(i).S(c).UseCustomFS_DriveAtRest = True
        S1(i).S(c).FS_DriveAtRest = 1.35
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = False
        S1(i).S(c).SlopeLinkCase = 0
        S1(i).S(c).HasFSslopeRequirements = False
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = -1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = -1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = -1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = -1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = -1
        S1(i).S(c).DivideRatEnd = False
        S1(i).S(c).FS_STR_SoilNailFacing = 1.35
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5
        S1(i).S(c).UseSoilReinf_FS = True
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If

        ' Light WALLS
        S1(i).S(c).UseCustomGravityWallFactors = True
        S1(i).S(c).F_gWall_Bearing = 1.25
        S1(i).S(c).F_gWall_Sliding = 0.9
        S1(i).S(c).F_gBackFill_Bearing = 1.35
        S1(i).S(c).F_gBackFill_Sliding = 1

        c = 4
        S1(i).S(c).Name = "Extreme I"
        S1(i).S(c).Description = "EQK: Load combination including earthquake, load factor gammaEQ might have to be determined for each project."
        S1(i).S(c).F_C = 1
        S1(i).S(c).F_Fr = 1
        S1(i).S(c).F_Su = 1
        S1(i).S(c).F_EQ = 1

        S1(i).S(c).F_LP = 1.35
        S1(i).S(c).F_LV = 0.5
        S1(i).S(c).F_ANCH_P = 1.11
        S1(i).S(c).F_ANCH_T = 1
        S1(i).S(c).F_Wall = 1
        S1(i).S(c).F_gDSTAB = 1
        S1(i).S(c).F_gSTAB = 1
        S1(i).S(c).F_RES = 1

        S1(i).S(c).F_WaterDR = 1
        S1(i).S(c).F_WaterRES = 1
        S1(i).S(c).F_HYDgDST = 1
        S1(i).S(c).F_HYDgSTAB = 1
        S1(i).S(c).F_DriveEarth = 1.35

        S1(i).S(c).UseGlobalMultiplierInParatie = False 'Brand New (only in blast design yet)
        S1(i).S(c).F_LPfavor = 1
        S1(i).S(c).F_LVfavor = 0
        S1(i).S(c).UseWallFS = False
        S1(i).S(c).AllowFSgeoUSER = True
        S1(i).S(c).IsService = False
        S1(i).S(c).F_Qskin = 1
        S1(i).S(c).F_QskinNails = 1.54
        S1(i).S(c).F_QskinNailsTests = 1.39
        S1(i).S(c).F_CnailM = 1
        S1(i).S(c).F_FrNailM = 1
        S1(i).S(c).F_SuNailM = 1
        S1(i).S(c).F_PL = 1
        S1(i).S(c).F_EksB = 1

        S1(i).S(c).RcombPiles = 0
        S1(i).S(c).RcombHelical = 2

        S1(i).S(c).F_Slope = 1
        S1(i).S(c).F_Bearing = 1.82
        S1(i).S(c).F_Sliding = 1
        S1(i).S(c).UseOnlyInSlope = False
        S1(i).S(c).UseInSlope = False

        S1(i).S(c).UseFS_STR_Nails = False
        S1(i).S(c).FS_STR_NAILS = 1
        S1(i).S(c).UseCustomFS_DriveActive = True
        S1(i).S(c).FS_DriveActive = 1.5
        S1(i).S(c).UseCustomFS_DriveAtRest = True
        S1(i).S(c).FS_DriveAtRest = 1.35
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = False
        S1(i).S(c).SlopeLinkCase = 0
        S1(i).S(c).HasFSslopeRequirements = False
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = -1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = -1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = -1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = -1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = -1
        S1(i).S(c).DivideRatEnd = False
        S1(i).S(c).FS_STR_SoilNailFacing = 1.35
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5
        S1(i).S(c).UseSoilReinf_FS = True
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If

        ' Light WALLS
        S1(i).S(c).UseCustomGravityWallFactors = True
        S1(i).S(c).F_gWall_Bearing = 1.25
        S1(i).S(c).F_gWall_Sliding = 0.9
        S1(i).S(c).F_gBackFill_Bearing = 1.35
        S1(i).S(c).F_gBackFill_Sliding = 1


        '=========================
        '=========================
        '=========================
        i = 8
        'BSEN 1997-1:2004 (Eurocode 7)
        'THIS SECTION OF CODE MUST BE IDENTICAL TO THE FIRST EUROCODE 7
        ReDim Preserve S1(i).S(1)
        ' This code repeats combinations 0 and 1 of the EC7 1997 set with the same values. A
        ' change to those two should be matched here.
        S1(i).Name = "BSEN 1997-1"
        S1(i).HasGeneralCodeMode = True
        S1(i).GeneralCodeMode = 0

        'ONLY STR
        c = 0
        S1(i).S(0).Name = "DA-1, Comb. 1: A1 + M1 + R1"
        S1(i).S(0).Description = "STR case 1 for Eurocode 7, 1997)"

        S1(i).S(0).F_C = 1
        S1(i).S(0).F_Fr = 1
        S1(i).S(0).F_Su = 1
        S1(i).S(0).F_EQ = 0
        S1(i).S(0).F_LP = 1.35
        S1(i).S(0).F_LV = 1.5
        S1(i).S(0).F_ANCH_P = 1.1
        S1(i).S(0).F_ANCH_T = 1.1
        S1(i).S(0).F_Wall = 1
        S1(i).S(0).F_gDSTAB = 1.1
        S1(i).S(0).F_gSTAB = 0.9
        S1(i).S(0).F_RES = 1
        S1(i).S(0).F_WaterDR = 1.35
        S1(i).S(0).F_WaterRES = 1
        S1(i).S(0).F_HYDgDST = 1.35
        S1(i).S(0).F_HYDgSTAB = 0.9
        S1(i).S(0).F_DriveEarth = 1.35
        S1(i).S(0).UseGlobalMultiplierInParatie = True
        S1(i).S(0).F_LPfavor = 1
        S1(i).S(0).F_LVfavor = 0
        S1(i).S(0).UseWallFS = True
        S1(i).S(0).AllowFSgeoUSER = True
        S1(i).S(0).IsService = False
        ' F_Qskin copies F_Su directly, so F_Su feeds F_Qskin, then F_QskinNails, and finally
        ' F_QskinNailsTests through the loop that ends the sub. All four are 1 in this
        ' combination.
        S1(i).S(0).F_Qskin = S1(i).S(0).F_Su
        S1(i).S(0).F_QskinNails = S1(i).S(0).F_Qskin
        ' c is 0 here, so S(c) and S(0) address the same combination.
        S1(i).S(c).F_CnailM = 1
        S1(i).S(c).F_FrNailM = 1
        S1(i).S(c).F_SuNailM = 1
        S1(i).S(c).F_PL = 1
        S1(i).S(c).F_EksB = 1
        ' BSEN gets its own PileR, sized and created as in code 1 and filled with the EC7
        ' defaults. No array is shared with code 1, because each code receives a fresh ReDim and
        ' new instances.
        ReDim S1(i).PileR(2)
        For p = 0 To S1(i).PileR.GetUpperBound(0)
            S1(i).PileR(p) = New PileResistanceFactors(2)
        Next
        a1.SetDefaultEC7(S1(i).PileR)
        S1(i).S(0).RcombPiles = 0
        S1(i).S(0).RcombHelical = 0
        S1(i).S(0).F_Slope = 1
        S1(i).S(0).F_Bearing = 1
        S1(i).S(0).F_Sliding = 1
        S1(i).S(0).UseOnlyInSlope = False
        S1(i).S(0).UseInSlope = True
        S1(i).S(c).UseFS_STR_Nails = False
        S1(i).S(c).FS_STR_NAILS = 1
        S1(i).S(c).UseCustomFS_DriveActive = False
        S1(i).S(c).FS_DriveActive = 1
        S1(i).S(c).UseCustomFS_DriveAtRest = False
        S1(i).S(c).FS_DriveAtRest = 1
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = False
        S1(i).S(c).SlopeLinkCase = 0
        S1(i).S(c).HasFSslopeRequirements = True
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = -1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = -1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = -1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = -1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = -1
        S1(i).S(c).DivideRatEnd = False
        S1(i).S(c).FS_STR_SoilNailFacing = 1.35
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5
        S1(i).S(c).UseSoilReinf_FS = False
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If


        c = 1
        S1(i).S(c).Name = "DA-1, Comb. 2: A2 + M2 + R1"

        ' Combination 1 keeps the 1997 values: F_C 1.4, nail factors 1.35, 1.7 and 1.4, and F_PL
        ' 1. It does not take the 2007 figures of F_C 1.25, nails 1.35, 1.6 and 1.45, and F_PL
        ' 1.9.
        S1(i).S(c).F_C = 1.4
        S1(i).S(c).F_Fr = 1.25
        S1(i).S(c).F_Su = 1.4
        S1(i).S(c).F_EQ = 0
        S1(i).S(c).F_LP = 1
        S1(i).S(c).F_LV = 1.3
        S1(i).S(c).F_ANCH_P = 1.1
        S1(i).S(c).F_ANCH_T = 1.1
        S1(i).S(c).F_Wall = 1
        S1(i).S(c).F_gDSTAB = 1.1
        S1(i).S(c).F_gSTAB = 0.9
        S1(i).S(c).F_RES = 1

        S1(i).S(c).F_WaterDR = 1
        S1(i).S(c).F_WaterRES = 1
        S1(i).S(c).F_HYDgDST = 1.35
        S1(i).S(c).F_HYDgSTAB = 0.9
        S1(i).S(c).F_DriveEarth = 1
        S1(i).S(c).UseGlobalMultiplierInParatie = False
        S1(i).S(c).F_LPfavor = 1
        S1(i).S(c).F_LVfavor = 0
        S1(i).S(c).UseWallFS = True
        S1(i).S(c).AllowFSgeoUSER = False
        S1(i).S(c).IsService = False
        ' F_Qskin is the literal 1.4 here, not a copy of F_Su. The two agree now, but a change to
        ' F_Su does not carry over, and the same holds for F_SuNailM.
        S1(i).S(c).F_Qskin = 1.4
        S1(i).S(c).F_FrNailM = 1.35
        S1(i).S(c).F_CnailM = 1.7
        S1(i).S(c).F_SuNailM = 1.4
        S1(i).S(c).F_PL = 1
        S1(i).S(c).F_EksB = 1
        S1(i).S(c).F_QskinNails = S1(i).S(c).F_Qskin
        'Service FS Req.
        S1(i).S(c).RcombPiles = 3
        S1(i).S(c).RcombHelical = 3
        S1(i).S(c).F_Slope = 1
        S1(i).S(c).F_Bearing = 1
        S1(i).S(c).F_Sliding = 1
        S1(i).S(c).UseOnlyInSlope = False
        S1(i).S(c).UseInSlope = True
        S1(i).S(c).UseFS_STR_Nails = False
        S1(i).S(c).FS_STR_NAILS = 1
        S1(i).S(c).UseCustomFS_DriveActive = False
        S1(i).S(c).FS_DriveActive = 1
        S1(i).S(c).UseCustomFS_DriveAtRest = False
        S1(i).S(c).FS_DriveAtRest = 1
        'SLOPE LINK CASE
        S1(i).S(c).LinkCaseToSpecificSlopeCase = False
        S1(i).S(c).SlopeLinkCase = 0
        S1(i).S(c).HasFSslopeRequirements = True
        S1(i).S(c).FS_SlopeMinRequired_0General = 1
        S1(i).S(c).FS_SlopeMinRequired_1Excavate = -1
        S1(i).S(c).FS_SlopeMinRequired_2Temporary = -1
        S1(i).S(c).FS_SlopeMinRequired_3Permanent = -1
        S1(i).S(c).FS_SlopeMinRequired_5ExtremeWater = -1
        S1(i).S(c).FS_SlopeMinRequired_4ExtremeEQK = -1
        S1(i).S(c).DivideRatEnd = False
        S1(i).S(c).FS_STR_SoilNailFacing = 1.35
        S1(i).S(c).UseFS_STR_SoinNailFacing = True
        S1(i).S(c).FS_STR_SoilNailFacingPermanent = 1.5

        S1(i).S(c).UseSoilReinf_FS = False
        If (S1(i).S(c).UseSoilReinf_FS = True) Then
            S1(i).S(c).FS_SteelStrip_Static = 0.75
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 0.65
            S1(i).S(c).FS_SteelGrid_Eq = 0.85

            S1(i).S(c).FS_Geosynthetics_Static = 0.9
            S1(i).S(c).FS_Geosynthetics_Eq = 1.2

        Else
            S1(i).S(c).FS_SteelStrip_Static = 1
            S1(i).S(c).FS_SteelStrip_Eq = 1

            S1(i).S(c).FS_SteelGrid_Static = 1
            S1(i).S(c).FS_SteelGrid_Eq = 1

            S1(i).S(c).FS_Geosynthetics_Static = 1
            S1(i).S(c).FS_Geosynthetics_Eq = 1
        End If

        ' Code 8 needs its own copy step because the earlier loop stops at index 4. With
        ' F_QskinNails at 1 in combination 0 and 1.4 in combination 1, the tests factor becomes 1
        ' and 1.4. Any code added after index 8 that leaves F_QskinNailsTests unset would need the
        ' same step.
        For c = 0 To S1(i).S.GetUpperBound(0)
            S1(i).S(c).F_QskinNailsTests = S1(i).S(c).F_QskinNails
        Next

    End Sub


End Module
