' Turns user-chosen safety factors into per-section soil code selections, and defines six preset
' code modes that push structural code indexes and safety factors onto design sections and
' tiebacks. A typical path is: SetDefault fills the preset array, UpdateList shows the preset
' names in a list control, CodeModeCanBeApplied checks how the sections are linked, and
' PassCodeSettings may generate soil code cases before handing off to
' PassStructuralCodeSettingsToAllDS. That method applies each preset to every section and then to
' the module-wide Tiebacks array. The module-level arrays SoilCodes, SteelCodes, ConcreteCodes,
' Tiebacks and UnitConvert act as shared state, and most errors are caught and ignored.
Option Explicit On
Imports System.Math

Partial Module MOD_SoilCodes 
#Region "DesignCodes - Soil data and soil code data - object library A"

#Region "General code settings"


    Public Sub GenerateUserCodesFromFactorArray(ByRef DS() As DesignSection, ByRef U() As General_SoilCode, ByRef UseCombB() As Boolean, ByRef UseFactorF() As Double)


        Dim I As Integer
        Dim S As Integer
        Dim T As Integer
        Dim nU, iv As Integer
        ' iSelect lists the positions of the set flags in order, and nU is the number of selected
        ' flags minus one.
        Dim iSelect() As Integer
        Dim iU As Integer = 0
        Dim iSc As Integer = 0

        Dim ValB As Boolean = False
        Dim Mult_Bo As Boolean = False

        ' (1) ::::::::: SOIL CODE ::::: SOIL CODE ::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::
        '
        '                   ::: USER defined soil codes
        '
        ' Check which user soil codes have been chosen:
        Call Reset_SoilCode(U)
        Try

            ' Starting at -1 means that no selection leaves nU negative. For flags {False, True,
            ' True}, iSelect becomes {1, 2} and nU ends at 1.
            nU = -1
            For I = 0 To UseCombB.GetUpperBound(0)
                If UseCombB(I) Then
                    nU = nU + 1
                    ReDim Preserve iSelect(nU)
                    iSelect(nU) = I
                End If
            Next

            ' With nothing selected, every section falls back to a single slot, index 0, which is
            ' switched on.
            If nU < 0 Then
                ' No code is selected so set to default design code ::: if Design section not linked then
                ' Use first soil code

                ValB = False
                Mult_Bo = False
                iSc = 0
                iU = 0
                For I = 0 To DS.GetUpperBound(0)

                    For S = 0 To DS(I).Stages.GetUpperBound(0)

                        ' A ReDim without Preserve leaves exactly one slot, and that slot holds
                        ' False until it is set below.
                        ReDim DS(I).Stages(S).Mult_Codes(0) : ReDim DS(I).Stages(S).Mult_CodesIsIncluded(0)

                        If DS(I).UseRightWall Then
                            ReDim DS(I).StagesR(S).Mult_Codes(0) : ReDim DS(I).StagesR(S).Mult_CodesIsIncluded(0)
                        End If

                        ' Fixed arguments are used here: index 0, case 0, mode 6, with both flags
                        ' False.
                        Call AnalisysCodeSelection(iU, iSc, 6, ValB, Mult_Bo, nDesignSection)

                        ' Each call sets slot 0 on every stage of DS(I), so the result is the same
                        ' whatever S the inner loop is on.
                        Call UserSoilCodeApplyIndexToDesignSection(DS(I), 0, True)


                    Next
                Next
            Else
                ' Codes selected
                '
                For I = 0 To DS.GetUpperBound(0)

                    ' Every section gets nU+1 slots per stage, and all of them start at False.
                    Call RedimDesignSectionMultipleUserSelect(DS(I), nU)

                    For S = 0 To nU

                        ' The slots just created already hold False, so this pass leaves all nU+1
                        ' slots off before the selected ones are switched on.
                        Call UserSoilCodeApplyIndexToDesignSection(DS(I), S, False)

                        ' The test uses the section index I, not S. A section with no flag of its
                        ' own, or one past the end of the flag array, gets slot 0 switched on as
                        ' its default.
                        If I > UseCombB.GetUpperBound(0) OrElse UseCombB(I) = False Then

                            Call UserSoilCodeApplyIndexToDesignSection(DS(I), 0, True)

                        End If


                    Next

                Next


                ' Gives one user code per selected factor. Each entry is reset right below, so the
                ' preserved contents do not carry over.
                ReDim Preserve U(0 To nU)

                For S = 0 To nU

                    Call Reset_SoilCode(U(S))
                    U(S).Name = "From Paratie"

                    ' The label is written both before and after Set_SoilCodeCase, so this text is
                    ' what remains after the call.
                    U(S).S(0).Name = "User FS= " & UseFactorF(iSelect(S))
                    Call Set_SoilCodeCase(U(S).S(0), UseFactorF(iSelect(S)), True)
                    U(S).S(0).Name = "User FS= " & UseFactorF(iSelect(S))

                    ' The code in slot S goes to the section whose index equals the selected flag
                    ' position. With flags {False, True, True}, DS(1) gets slot 0 (factor
                    ' UseFactorF(1)), DS(2) gets slot 1, and DS(0) keeps slot 0 from the default
                    ' above. Every value in iSelect must therefore be a valid DS index.
                    Call UserSoilCodeApplyIndexToDesignSection(DS(iSelect(S)), S, True)

                    Call AnalisysCodeSelection(0, 0, 6, False, True, DS(iSelect(S)))

                Next

            End If




        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Resizes both slot arrays of every stage to nU+1 entries and clears them. The right-wall
    ''' stages are indexed with the left-wall stage count, so StagesR must have at least as many
    ''' entries as Stages.
    ''' </summary>
    Public Sub RedimDesignSectionMultipleUserSelect(ByRef DS As DesignSection, ByRef nU As Integer)
        Dim S As Integer

        For S = 0 To DS.Stages.GetUpperBound(0)
            ReDim DS.Stages(S).Mult_Codes(nU) : ReDim DS.Stages(S).Mult_CodesIsIncluded(nU)
            If DS.UseRightWall Then
                ReDim DS.StagesR(S).Mult_Codes(nU) : ReDim DS.StagesR(S).Mult_CodesIsIncluded(nU)
            End If
        Next

    End Sub


    ' SINGLE USER SELECT CODE ::::::::::: USES            Mult_Codes    ::::::::::::::::::::::
    Public Sub UserSoilCodeApplyIndexToDesignSection(ByRef DS As DesignSection, ByRef iU As Integer, ByRef ValB As Boolean)
        ' Writes ValB into slot iU of both slot arrays on every stage, and on the right wall too
        ' when it is used. This method has no error handling, so an iU outside the slot range
        ' raises an exception to the caller.
        Dim I, IA, S As Integer

        For S = 0 To DS.Stages.GetUpperBound(0)
            IA = DS.Stages(S).Mult_Codes.GetUpperBound(0)


            DS.Stages(S).Mult_Codes(iU) = ValB
            DS.Stages(S).Mult_CodesIsIncluded(iU) = ValB

            If DS.UseRightWall Then
                DS.StagesR(S).Mult_Codes(iU) = ValB
                DS.StagesR(S).Mult_CodesIsIncluded(iU) = ValB
            End If

        Next

    End Sub


#Region "General Code Mode (Serial & Parallel)"
    Partial Public Class GeneralCodeMode
        ''' <summary>
        ''' This is the display name that UpdateList puts in the list, and it is set per preset by
        ''' SetDefault.
        ''' </summary>
        Public name As String
        '::: GEO codes involved
        Public CodeIndex_Soil As Integer


        '::: STRUCTURAL codes involved  - one for the wall and other for the supports :::
        Public UsesSoilCode As Boolean  'If UsesSoilCode then  (CodeIndex_Soil >=0)

        ''' <summary>
        ''' These code indexes are filled by SetDefault from four locals: the concrete indexes all
        ''' share one value, and the steel indexes take separate ones.
        ''' </summary>
        Public CodeIndex_Wall_STEEL As Integer
        Public CodeIndex_Wall_CONC As Integer

        Public CodeIndex_SupportALL_STEEL As Integer
        Public CodeIndex_SupportULT_STEEL As Integer

        Public CodeIndex_SupportALL_CONC As Integer
        Public CodeIndex_SupportULT_CONC As Integer

        '::: FS Settings
        Public FS_ULT As Double = 1       '    :::: As USA code says!
        ''' <summary>
        ''' SetDefault overwrites this with the preset's wall value, and PassStructuralCodeSettings
        ''' uses it as the default wall safety factor of every stage.
        ''' </summary>
        Public FS_ULTservice As Double = 1.7
        ''' <summary>
        ''' This factor is copied to every tieback's FSgeo and to each stage's FS_TiebackGEO.
        ''' </summary>
        Public FS_GEO As Double = 2
        ''' <summary>
        ''' This value is copied to DesignSection.SizeStandard. The presets use 2 for the Eurocode
        ''' and Italian modes and 1 for the USA modes.
        ''' </summary>
        Public Members_DES As Integer

        ''' <summary>
        ''' SetDefault sets this to True only for presets 1, 2 and 4.
        ''' </summary>
        Public AllowUserToDeleteAddDS As Boolean 'If an additional design section is to be analyzed (e.g. soil code) then ask before deleting/adding DS


        ''' <summary>
        ''' SetDefault enables this only in preset 2 and preset 5, in each case with 0.65 and 0.6.
        ''' </summary>
        Public Use_CustomFSallSTRtiebacks As Boolean
        Public FS_TiebackSTR As Double
        Public FS_TiebackSTRhighstrength As Double  'Additional FS for >7000 yield strength members


        Public ApplyConcreteServiceCodeB As Boolean

        Public HasFS_GeoCustomRecommendations As Boolean
        ''' <summary>
        ''' FS_GeoRecommend and FS_GeoDescribe are parallel by index. Only preset 4 fills them, with
        ''' four entries; the other presets keep the single entry 1 / "N/A" set by the constructor.
        ''' </summary>
        Public FS_GeoRecommend() As Double   'e.g. Anchor codes include reports on required factor of safety in each anchor test
        Public FS_GeoDescribe() As String

        ''' <summary>
        ''' The constructor default is 1.5. SetDefault lowers it to 1.05 for presets 0, 3 and 4.
        ''' </summary>
        Public FS_MinClassicToe As Double ' This should be 1.05 for all codes EXCEPT for USA which should be 1.5!!

        ''' <summary>
        ''' Sets neutral defaults with all code indexes at 0 and no soil code. SetDefault then
        ''' overrides these per preset.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            name = "GENERAL CODE MODE"
            UsesSoilCode = False
            CodeIndex_Soil = 0
            CodeIndex_Wall_STEEL = 0
            CodeIndex_Wall_CONC = 0
            CodeIndex_SupportALL_STEEL = 0
            CodeIndex_SupportULT_STEEL = 0
            CodeIndex_SupportALL_CONC = 0
            CodeIndex_SupportULT_CONC = 0
            Members_DES = 0
            AllowUserToDeleteAddDS = False
            HasFS_GeoCustomRecommendations = False
            ReDim FS_GeoRecommend(0) : ReDim FS_GeoDescribe(0)
            FS_GeoRecommend(0) = 1
            FS_GeoDescribe(0) = "N/A"
            FS_MinClassicToe = 1.5


            Use_CustomFSallSTRtiebacks = False
            FS_TiebackSTR = 0.65
            FS_TiebackSTRhighstrength = 0.6

        End Sub

        ''' <summary>
        ''' Rebuilds GC as exactly six presets, indexes 0 to 5. Each entry is a new object, so the
        ''' old entries are replaced rather than edited. GC is filled from the Case locals, but the
        ''' unqualified AllowUserToDeleteAddDS is the field of the instance this method runs on, so
        ''' that object's flag ends up holding preset 5's value.
        ''' </summary>
        Public Sub SetDefault(ByRef GC() As GeneralCodeMode)
            Dim iIndex As Integer
            Dim iWallStrC As Integer
            Dim iInStrC As Integer
            Dim iUtStrC As Integer
            Dim iSoilC As Integer
            Dim alphaUs As Double
            Dim alphaTA_minSTR As Double = 0.6
            Dim alphaTA_minGEO As Double = alphaTA_minSTR
            Dim alphaTA_U As Double
            Dim FSgeoU As Double
            Dim iMemb As Integer
            Dim DITTOcode As Boolean
            Dim iSoil As Integer
            Dim st As String
            Dim UseToeApp As Boolean = False
            Dim U_FsToeContract As Double


            ' The loop below replaces every entry, so Preserve keeps nothing that survives.
            ReDim Preserve GC(0 To 5)

            For iIndex = 0 To 5

                ' Per-preset settings that are not picked up from the locals at the end of the
                ' loop are written straight to GC(iIndex) inside the cases.
                GC(iIndex) = New GeneralCodeMode

                Select Case iIndex
                    Case 0  'Eurocode 2007 (italian code)

                        st = "Eurocode 2007 (ULS Parts 2, 3, 7)"
                        iWallStrC = 2
                        iInStrC = 5
                        iUtStrC = iInStrC
                        iSoilC = iInStrC
                        alphaUs = 1
                        alphaTA_U = Round(0.8695652173913044, 3)
                        iMemb = 2
                        DITTOcode = True
                        iSoil = 2
                        AllowUserToDeleteAddDS = False

                        FSgeoU = 1.35

                        UseToeApp = True
                        U_FsToeContract = 1
                        GC(iIndex).FS_MinClassicToe = 1.05

                    ' Presets 1 and 2 differ only in the steel indexes, which are 0 here and 2
                    ' there, and in preset 2 switching on the custom tieback factors.
                    Case 1 ' UFC TM 5-824-2R 2004 code Service code
                        st = "USA - ASD (Service)"
                        iWallStrC = 0   'This is a service code which we have built ourselves
                        iInStrC = 0
                        iUtStrC = 0
                        iSoilC = 2  'This is a service code which we have built ourselves
                        alphaUs = 1.6  '<--------------- FOR MULTI-STAGE ANALYSIS IT IS
                        'NOT STRICTLY REQUIRED TO POST-MODIFY SOIL
                        'PARAMETERS - remains untested...
                        'TRY  ALPHA = 1.6  ::  FSc = 1.7
                        alphaTA_U = 0.6
                        iMemb = 1
                        DITTOcode = False
                        iSoil = 0
                        FSgeoU = 2
                        AllowUserToDeleteAddDS = True  ' This code uses Multiple design sections (unlike all code except for USA-LRFD code!)

                        UseToeApp = False
                        U_FsToeContract = 1.6
                        GC(iIndex).FS_MinClassicToe = 1.5

                    Case 2 ' UFC TM 5-824-2R 2004 code LRFD code
                        st = "USA - LRFD (Service)"
                        iWallStrC = 0   'This is a service code which we have built ourselves
                        iInStrC = 2
                        iUtStrC = iInStrC
                        iSoilC = iInStrC
                        alphaUs = 1.6  '<--------------- FOR MULTI-STAGE ANALYSIS IT IS
                        'NOT STRICTLY REQUIRED TO POST-MODIFY SOIL
                        'PARAMETERS - remains untested...
                        'TRY  ALPHA = 1.6  ::  FSc = 1.7
                        alphaTA_U = 0.6
                        iMemb = 1
                        DITTOcode = False
                        iSoil = 0
                        FSgeoU = 2
                        AllowUserToDeleteAddDS = True  ' This code uses Multiple design sections (unlike all code except for USA-LRFD code!)

                        UseToeApp = False
                        U_FsToeContract = 1.6
                        GC(iIndex).FS_MinClassicToe = 1.5


                        GC(iIndex).Use_CustomFSallSTRtiebacks = True
                        GC(iIndex).FS_TiebackSTR = 0.65
                        GC(iIndex).FS_TiebackSTRhighstrength = 0.6

                    Case 3  'Italian Code NTC2008 
                        st = "ITALIAN Norm. 2008 (ULS)"
                        iWallStrC = 6
                        iInStrC = 12
                        iUtStrC = iInStrC
                        iSoilC = iInStrC
                        alphaUs = 1
                        alphaTA_U = Round(0.8695652173913044, 3)
                        iMemb = 2
                        DITTOcode = True
                        iSoil = 3
                        AllowUserToDeleteAddDS = False

                        FSgeoU = 1.35

                        UseToeApp = True
                        U_FsToeContract = 1
                        GC(iIndex).FS_MinClassicToe = 1.05


                    Case 4 ' UFC TM 5-824-2R 2010 5th edition code LRFD 
                        st = "USA - AASHTO 2010 5th edition bridge design manual"
                        iWallStrC = 0   'This is a service code which we have built ourselves
                        iInStrC = 2
                        iUtStrC = iInStrC
                        iSoilC = iInStrC
                        alphaUs = 1  '<--------------- FOR MULTI-STAGE ANALYSIS IT IS
                        'NOT STRICTLY REQUIRED TO POST-MODIFY SOIL
                        'PARAMETERS - remains untested...
                        'TRY  ALPHA = 1.6  ::  FSc = 1.7
                        alphaTA_U = 0.8
                        iMemb = 1
                        DITTOcode = False
                        iSoil = 0
                        FSgeoU = 1
                        AllowUserToDeleteAddDS = True  ' This code uses Multiple design sections (unlike all code except for USA-LRFD code!)

                        UseToeApp = False
                        U_FsToeContract = 1
                        ' Only this preset supplies recommended geotechnical factors, with four
                        ' descriptions matching the four values.
                        GC(iIndex).HasFS_GeoCustomRecommendations = True
                        ' k_a table delisted:: ::::: T31-10
                        ' Tension Test σtest/σ'ta Test/Criteria || or FS required during performance
                        ReDim GC(iIndex).FS_GeoRecommend(3)
                        ReDim GC(iIndex).FS_GeoDescribe(3)
                        GC(iIndex).FS_GeoRecommend(0) = 1
                        GC(iIndex).FS_GeoDescribe(0) = "For ground anchors that are tested to their ultimate load."
                        ' Rounding to three decimals stores 1.538 here, 1.429 in the next entry,
                        ' and 2 in the last.
                        GC(iIndex).FS_GeoRecommend(1) = Round(1.5384615384615383, 3)    'was = 1.8
                        GC(iIndex).FS_GeoDescribe(1) = "For ground anchors in cohesionless soils with presumptive ultimate bond values (preliminary design)."
                        GC(iIndex).FS_GeoRecommend(2) = Round(1.4285714285714286, 3)    '=2.1
                        GC(iIndex).FS_GeoDescribe(2) = "For ground anchors in cohesive soils with presumptive ultimate bond values (preliminary design)."
                        GC(iIndex).FS_GeoRecommend(3) = Round(2, 3) '2.5
                        GC(iIndex).FS_GeoDescribe(3) = "For ground anchors in rocks with presumptive ultimate bond values (preliminary design)."
                        GC(iIndex).FS_MinClassicToe = 1.05

                    ' This preset matches preset 0 except that it uses a geotechnical factor of 2,
                    ' a wall service factor of 1.5, a minimum toe factor of 1.5, and the custom
                    ' tieback factors.
                    Case 5 'Eurocode 2007 (italian code)

                        st = "Eurocode 2007 (ULS Parts 2, 3, 7), but with FS=1.5"
                        iWallStrC = 2
                        iInStrC = 5
                        iUtStrC = iInStrC
                        iSoilC = iInStrC
                        alphaUs = 1
                        alphaTA_U = Round(0.8695652173913044, 3)
                        iMemb = 2
                        DITTOcode = True
                        iSoil = 2
                        AllowUserToDeleteAddDS = False

                        FSgeoU = 2

                        UseToeApp = True
                        U_FsToeContract = 1.5

                        GC(iIndex).FS_MinClassicToe = 1.5

                        GC(iIndex).Use_CustomFSallSTRtiebacks = True
                        GC(iIndex).FS_TiebackSTR = 0.65
                        GC(iIndex).FS_TiebackSTRhighstrength = 0.6

                End Select

                ' iWallStrC sets all three concrete indexes, covering the wall and both support
                ' checks.
                GC(iIndex).CodeIndex_Wall_CONC = iWallStrC

                GC(iIndex).CodeIndex_SupportALL_CONC = iWallStrC

                GC(iIndex).CodeIndex_SupportULT_CONC = iWallStrC

                GC(iIndex).CodeIndex_Wall_STEEL = iInStrC

                GC(iIndex).CodeIndex_SupportALL_STEEL = iUtStrC

                ' The ULT steel support index takes iSoilC. That equals iUtStrC in every preset
                ' except preset 1, where it is 2 and the others are 0.
                GC(iIndex).CodeIndex_SupportULT_STEEL = iSoilC


                GC(iIndex).Members_DES = iMemb
                GC(iIndex).UsesSoilCode = DITTOcode
                GC(iIndex).CodeIndex_Soil = iSoil

                ' alphaUs becomes FS_ULT, and U_FsToeContract becomes FS_ULTservice, the default
                ' wall factor for each stage.
                GC(iIndex).FS_GEO = FSgeoU
                GC(iIndex).FS_ULT = alphaUs
                GC(iIndex).FS_ULTservice = U_FsToeContract

                GC(iIndex).name = st

                GC(iIndex).AllowUserToDeleteAddDS = AllowUserToDeleteAddDS
                ' Every preset switches this on, and PassStructuralCodeSettings copies it to
                ' UseServiceConcreteCodeIfApplicable.
                GC(iIndex).ApplyConcreteServiceCodeB = True


            Next


        End Sub

        ''' <summary>
        ''' sender is late-bound, so any control with an Items collection that supports Clear and
        ''' Add will work. Names are added in GC order, which makes a list position equal to the
        ''' preset index. Clearing and filling each have their own handler, so a failure in one does
        ''' not stop the other from running.
        ''' </summary>
        Public Sub UpdateList(ByRef sender As Object, ByRef GC() As GeneralCodeMode)
            Dim I As Integer
            Dim IU As Integer

            Try
                sender.Items.Clear()
            Catch ex As Exception

            End Try

            Try
                IU = GC.GetUpperBound(0)
                For I = 0 To IU
                    sender.Items.Add(GC(I).name)
                Next
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Returns False only for a soil-code preset when the link layout does not fit. In that
        ''' layout DS(0) must stand alone, and every later section must be linked with LinkIndex 0.
        ''' For three sections where DS(2) has LinkIndex 1, the result is False.
        ''' </summary>
        Public Function CodeModeCanBeApplied(ByRef DS() As DesignSection, ByRef GC As GeneralCodeMode, ByRef ShowMessageB As Boolean) As Boolean
            Dim dye As Boolean = True
            Dim I As Integer
            Dim IU As Integer

            ' Presets without a soil code do not depend on the section layout.
            If GC.UsesSoilCode = False Then Return True

            Try
                ' A single section cannot break the link rules.
                If DS.GetUpperBound(0) = 0 Then Return True
                If DS(0).LinkToDesignSection = True Then

                    If ShowMessageB Then
                        Dim out As String
                        out = "This code mode cannot be fully applied because the first" & vbNewLine
                        out = out & "design section must not be linked to another design section."
                        MsgBox(out, vbOKOnly, "Warning: Code mode")

                    End If

                    Return False
                End If

                IU = DS.GetUpperBound(0)
                ' Checks start at 1 because DS(0) is the base section that all the others must
                ' point to.
                For I = 1 To IU

                    If DS(I).LinkToDesignSection = False Then

                        If ShowMessageB Then
                            Dim out As String
                            out = "This code mode cannot be fully applied because design section " & I & ": " & DS(I).Name & vbNewLine
                            out = out & "must be linked to the base design section (0)." & vbNewLine
                            out = out & "Change in local design section information dialog."

                            MsgBox(out, vbOKOnly, "Warning: Code mode")

                        End If


                        Return False
                    End If

                    If DS(I).LinkIndex <> 0 Then

                        If ShowMessageB Then
                            Dim out As String
                            out = "This code mode cannot be fully applied because design section " & I & ": " & DS(I).Name & vbNewLine
                            out = out & "must be linked to the base design section (0)."
                            out = out & "Change in local design section information dialog."

                            MsgBox(out, vbOKOnly, "Warning: Code mode")

                        End If

                        Return False
                    End If

                Next

                Return True

            Catch ex As Exception

            End Try

            ' dye is only reached if an exception occurs, and it is still True, so a failed check
            ' allows the mode.
            Return dye
        End Function

        ''' <summary>
        ''' When there is a single section and the preset uses a soil code, soil code cases are
        ''' generated from DS(0). This happens after a Yes answer, or straight away when AskForNewDS
        ''' is False. Structural settings are then applied to whatever sections exist at that point.
        ''' </summary>
        Public Sub PassCodeSettings(ByRef DS() As DesignSection, ByRef AskForNewDS As Boolean, ByRef GC As GeneralCodeMode)
            Dim IU, I As Integer
            Dim out As String
            Dim AddDSB As Boolean = False

            IU = DS.GetUpperBound(0)
            Try
                If IU = 0 Then
                    If GC.UsesSoilCode Then

                        If AskForNewDS Then
                            out = "You are running the program in Fixed Code Mode, this code requires a number of ULS cases to be examined." & vbNewLine
                            out = out & "It is recommended that you allow the program to generate all ULS cases" & vbNewLine
                            out = out & "for Code: " & SoilCodes(GC.CodeIndex_Soil).Name & vbNewLine
                            out = out & "Would you like to generate all the related design sections automatically?"

                            If MsgBox(out, vbYesNo, "Warning: Recommendation") = vbYes Then AddDSB = True
                        Else
                            AddDSB = True
                        End If

                        ' This runs before the structural pass below, so any sections it adds also
                        ' receive the preset's structural settings.
                        If AddDSB Then Call GenerateAllSoilCodeCases(DS, 0, GC.CodeIndex_Soil)

                    End If
                End If

                Call PassStructuralCodeSettingsToAllDS(GC, DS)

            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Applies the preset to each section, then sets up every tieback in the module array using
        ''' only DS(0)'s units and support steel codes.
        ''' </summary>
        Public Sub PassStructuralCodeSettingsToAllDS(ByRef GC As GeneralCodeMode, ByRef DS() As DesignSection)
            Dim I As Integer
            Try
                For I = 0 To DS.GetUpperBound(0)
                    Call PassStructuralCodeSettings(GC, DS(I))
                Next
            Catch ex As Exception

            End Try

            'Code specific settings: Tiebacks
            Dim MaxCM As Double = 120
            ' Converts the 120 threshold from UnitConvert(0) units to the project's units, with
            ' UnitSystem counted from 1. For UnitSystem 1 the factor is 1. This statement sits
            ' outside any Try, so DS must have at least one element.
            MaxCM *= UnitConvert(0).E / UnitConvert(DS(0).ProjectInfo.UnitSystem - 1).E
            Try

                For I = 0 To Tiebacks.GetUpperBound(0)
                    Tiebacks(I).FSgeo = GC.FS_GEO

                    '2.0 DEFAULT
                    Tiebacks(I).AllSTR = SteelCodes(DS(0).MySupportSteelCodeALL).Rtb
                    ' A tieback whose Fy is above the converted threshold uses the steel code's
                    ' RtbFULT instead of Rtb for its allowable factor.
                    If Tiebacks(I).Fy > MaxCM Then
                        Tiebacks(I).AllSTR = SteelCodes(DS(0).MySupportSteelCodeALL).RtbFULT
                    End If

                    ' Fmax uses the ULT support steel code's Rtb, and Fall uses the factor chosen
                    ' above. Both are rounded to two decimals.
                    Tiebacks(I).Fmax = Round(TiebackFmax(Tiebacks(I), DS(0).ProjectInfo, SteelCodes(DS(0).MySupportSteelCodeULT).Rtb), 2)
                    Tiebacks(I).Fall = Round(TiebackFmax(Tiebacks(I), DS(0).ProjectInfo, Tiebacks(I).AllSTR), 2)

                Next
            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Copies the preset's code indexes into the section, then sets the wall and tieback safety
        ''' factors for each stage. SizeStandard is set after the Try, so it is applied even if the
        ''' per-stage step fails.
        ''' </summary>
        Public Sub PassStructuralCodeSettings(ByRef GC As GeneralCodeMode, ByRef DS As DesignSection)

            ' The wall steel index is written to both SteelCodeIndex and MySteelCode, so both hold
            ' the same value.
            DS.SteelCodeIndex = GC.CodeIndex_Wall_STEEL
            DS.MySteelCode = GC.CodeIndex_Wall_STEEL
            ' Wall code:
            DS.ConcCodeIndex = GC.CodeIndex_Wall_CONC 'NOT RELEVANT TO SUPPORTS: INTENDED FOR USE WITH WALL COMPONENTS ONLY!

            'Concrete codes::
            DS.MySupportConcCodeALL = GC.CodeIndex_SupportALL_CONC
            DS.MySupportConcCodeULT = GC.CodeIndex_SupportULT_CONC

            'STEEL codes::
            ' These code indexes are iStrADD   
            DS.MySupportSteelCodeALL = GC.CodeIndex_SupportALL_STEEL
            DS.MySupportSteelCodeULT = GC.CodeIndex_SupportULT_STEEL

            DS.UseServiceConcreteCodeIfApplicable = GC.ApplyConcreteServiceCodeB

            'Concrete cracking
            Try
                Dim II, I As Integer

                II = DS.Stages.GetUpperBound(0)
                ' The crack-width limits come from the ALL support concrete code, which every
                ' preset sets equal to the wall concrete index.
                DS.Crack_AllowWidth_LongTerm = ConcreteCodes(GC.CodeIndex_SupportALL_CONC).Crack_AllowWidth_LongTerm
                DS.Crack_AllowWidth_ShortTerm = ConcreteCodes(GC.CodeIndex_SupportALL_CONC).Crack_AllowWidth_ShortTerm


                Dim iSo, iSC As Integer
                For I = 0 To DS.Stages.GetUpperBound(0)

                    DS.Stages(I).UseWallFS = True
                    ' The preset's service factor is the default, and a stage that uses a soil
                    ' code case with UseWallFS replaces it with that case's F_Wall. For example,
                    ' preset 1 gives 1.6 unless the case overrides it.
                    DS.Stages(I).FS_STR_Wall = GC.FS_ULTservice

                    If DS.Stages(I).SoilCode_Use Then
                        iSo = DS.Stages(I).SoilCode_Index
                        iSC = DS.Stages(I).SoilCode_Case

                        If SoilCodes(iSo).S(iSC).UseWallFS Then
                            DS.Stages(I).UseWallFS = True
                            DS.Stages(I).FS_STR_Wall = SoilCodes(iSo).S(iSC).F_Wall
                        End If
                    End If

                    DS.Stages(I).Use_UserTiebackGEOFS = True
                    DS.Stages(I).FS_TiebackGEO = GC.FS_GEO

                    If DS.UseRightWall Then

                        DS.StagesR(I).UseWallFS = True
                        ' The right wall copies the left stage's final wall factor, including any
                        ' soil code override, so both walls are checked with the same factor.
                        DS.StagesR(I).FS_STR_Wall = DS.Stages(I).FS_STR_Wall

                        DS.StagesR(I).Use_UserTiebackGEOFS = True
                        DS.StagesR(I).FS_TiebackGEO = GC.FS_GEO

                    End If

                Next
            Catch ex As Exception

            End Try

            DS.SizeStandard = GC.Members_DES

        End Sub


    End Class


#End Region

#End Region


#End Region


End Module
