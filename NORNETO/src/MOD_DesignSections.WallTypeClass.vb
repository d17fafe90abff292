' Turns one wall-type selection index into a matching set of family, pile and material flags, then
' copies the subset the analysis needs onto a Wall. SetWallType maps indices 0 to 25 onto a family
' code (WallType) and a vertical-element code (PileType). It also sets a localized description,
' and every one of those indices assigns the whole flag set, so nothing from an earlier selection
' survives. PassSettingsToWall reads the fields of the instance it is called on, not of an
' argument, so SetWallType must first have filled that same instance. It then writes the codes and
' the reinforcement, shape and fill flags into the Wall, and for some families recomputes W.W from
' the first diaphragm entry. The flags that are not copied stay here for other code to read.
Imports Microsoft.VisualBasic.ControlChars
Imports System.Math

Partial Module MOD_DesignSections


    ''''''''''''''''''''''
    '    TIPOLOGIA DI PARETE
    ''''''''''''''''''''''

    Partial Public Class WallTypeClass
        ''' <summary>
        ''' Set by SetWallType from the LangNumber test: the first string when LangNumber is 1,
        ''' otherwise the second. It is Nothing until SetWallType has run on this instance, and
        ''' PassSettingsToWall never copies it.
        ''' </summary>
        Public Describe As String

        ''' <summary>
        ''' PassSettingsToWall's Select reads this value to decide whether W.W is recomputed.
        ''' SetWallType gives 0 to indices 0–6, 1 to index 7, 2 to indices 8–13, 3 to indices 14–19,
        ''' 4 to index 20, 5 to indices 21–24 and 6 to index 25.
        ''' </summary>
        Public WallType As Integer              'Tipo (0=SoldierPile 1=Sheet_Pile 2=SecantPile 3=TangentPile 4=Diaphragm 5=SPTC 6=Custom)
        ''' <summary>
        ''' SetWallType keeps one code per vertical element across all families. 0 comes with the
        ''' rebar material, 1 with IsSteelBeam, 2 and 3 with IsSteelPipe (only 3 shows the fill
        ''' option), 4 with double channels, 5 with single channels and 6 with IsPlainConcrete. The
        ''' sheet pile entry (index 7) and the custom entry (index 25) get -1.
        ''' </summary>
        Public PileType As Integer             'Si riferisce al tipo di elemento verticale in PARETI DI PALI

        ''' <summary>
        ''' It stays on this instance only, because PassSettingsToWall does not copy it to the Wall.
        ''' It is False for the bare steel soldier pile entries 1, 2, 4 and 5, for sheet piles and
        ''' for the custom entry.
        ''' </summary>
        Public UsesConcreteMAT As Boolean       'La sezione utilizza un materiale cls
        ''' <summary>
        ''' It is True only for the PileType 0 entries (indices 0, 8, 14 and 20), and every case
        ''' sets it to the same value as UsesRebarMAT. It is never True together with
        ''' ShowConcreteEffective.
        ''' </summary>
        Public ShowConcreteTAB As Boolean       'Si attica di un c.a. e si usa la MAT di tipo rebar per la schermatura dell'acciaio
        Public ShowConcreteEffective As Boolean 'Si attica di un c.a. di cui non si schematizza l'acciaio ma viene ridotta l'area per la presenza del tubolare ( es. MP)
        ''' <summary>
        ''' True for the sheet pile entry and for every entry whose PileType is 1 to 5. It is False
        ''' for the rebar, plain concrete and custom entries, and it is not copied to the Wall.
        ''' </summary>
        Public UsesSteelMAT As Boolean          'Utilizza materiale acciaio
        ''' <summary>
        ''' Every case sets it to the same value as ShowConcreteTAB, so it is True only for indices
        ''' 0, 8, 14 and 20.
        ''' </summary>
        Public UsesRebarMAT As Boolean          'Utilizza materiale rebar
        ''' <summary>
        ''' Copied to Wall.UseReinforcement. It is True for the PileType 0 entries and also for the
        ''' plain concrete entries 6, 11 and 18. PassSettingsToWall uses it to decide whether
        ''' families 0, 2 and 3 get a new W.W.
        ''' </summary>
        Public IsReinforcedConcrete As Boolean  'Utilizza c.a.

        ''' <summary>
        ''' True only for indices 6, 11 and 18, and each of these also sets IsReinforcedConcrete.
        ''' Copied to Wall.UsePlainConcrete.
        ''' </summary>
        Public IsPlainConcrete As Boolean 'PALI O MICROPALI SENZ ARMATURA
        ''' <summary>
        ''' True only for the diaphragm entry (index 20), and every pile entry leaves it False. It
        ''' is not copied to the Wall.
        ''' </summary>
        Public ConcreteIsRect As Boolean        'SE IL CLS E' RETTANGOLARE

        ''' <summary>
        ''' True exactly when PileType is 1 to 5. IsSteelBeam, IsSteelPipe and IsSteelChannel then
        ''' say which steel shape it is. Sheet piles leave it False and use IsSheetPile instead.
        ''' </summary>
        Public UsesSteelBeam As Boolean     'Utilizza profilo in acciaio
        ''' <summary>
        ''' True only for index 7, the only entry with WallType 1. It is not copied, so the Wall
        ''' learns the family only through WallType.
        ''' </summary>
        Public IsSheetPile As Boolean
        ''' <summary>
        ''' True only with PileType 1 (indices 1, 9, 15 and 21). Copied to Wall.Beam.IsBeam.
        ''' </summary>
        Public IsSteelBeam As Boolean
        ''' <summary>
        ''' True with PileType 2 and 3. Copied to Wall.Beam.IsPipe, while FillWithConcrete
        ''' separately says whether the pipe is filled.
        ''' </summary>
        Public IsSteelPipe As Boolean

        ''' <summary>
        ''' True only for the PileType 3 entries (3, 10, 16 and 22), always together with
        ''' ShowFillWithConcreteOptions. The empty pipe entry (index 2) keeps it False.
        ''' </summary>
        Public ShowFillWithConcrete As Boolean      'Permette di definire se si trata di tubi vuoti o riempiti di cls
        ''' <summary>
        ''' Among the PileType 3 entries it is False for the soldier pile entry (index 3) and True
        ''' for the secant, tangent and SPTC entries (10, 16 and 22).
        ''' </summary>
        Public EnableFillWithConcrete As Boolean      'Permette il riempimento con CLS
        ''' <summary>
        ''' Every case sets it to the same value as ShowFillWithConcrete.
        ''' </summary>
        Public ShowFillWithConcreteOptions As Boolean
        ''' <summary>
        ''' This is the preset that SetWallType chooses and PassSettingsToWall copies to
        ''' Wall.FillWConcrete. It is True for indices 3 and 22, False for 10 and 16, and False for
        ''' every entry that is not a pipe.
        ''' </summary>
        Public FillWithConcrete As Boolean          'Acciaio PS di diam prescelto riempito di cls 

        ''' <summary>
        ''' True for PileType 4 and 5. Copied to Wall.Beam.IsChannel.
        ''' </summary>
        Public IsSteelChannel As Boolean            'Si tratta di un canale
        ''' <summary>
        ''' True only for PileType 4, so it is never True without IsSteelChannel as well. Copied to
        ''' Wall.UseDoubleChannel.
        ''' </summary>
        Public IsDoubleSteelChannel As Boolean      'Si tratta di canali in coppia

        ''' <summary>
        ''' True only for index 25 (WallType 6). It is not copied, so the Wall sees the custom state
        ''' only through WallType 6.
        ''' </summary>
        Public IsCustom As Boolean              'Si tratta di sezione non codificata
        ''' <summary>
        ''' True for every soldier pile entry (0–6), every tangent entry (14–19) and the filled pipe
        ''' secant and SPTC entries (10 and 22). It is False for the sheet pile, diaphragm, custom
        ''' and other secant and SPTC entries, and it is not copied to the Wall.
        ''' </summary>
        Public EnableOffsetPiles As Boolean     'Si può gestire l'offset dei pali

        ''' <summary>
        ''' Set True only by the WallType 0 entries (indices 0–6). Every other entry leaves it unset
        ''' and relies on the reset to False at the top of SetWallType.
        ''' </summary>
        Public EnableSoldierPileEffects As Boolean      'Si attivano / disattivano i contenuti relativi a soldier pile

        ''' <summary>
        ''' Writes the flags into the instance passed as W, not into Me, for selection index iType.
        ''' Neither parameter is reassigned here, so the caller's variables keep their values. To
        ''' use PassSettingsToWall next, pass the instance that will call it, as in X.SetWallType(X,
        ''' idx) followed by X.PassSettingsToWall(wall).
        ''' </summary>
        Sub SetWallType(ByRef W As WallTypeClass, ByRef iType As Integer)


            'TIPOLOGIA DI PARETE

            W.EnableSoldierPileEffects = False

            ' EnableSoldierPileEffects has just been cleared, so only indices 0–6 end with it
            ' True. An iType outside 0–25 matches no Case. Then every other field, including
            ' Describe, WallType and PileType, keeps its earlier value, and only the soldier pile
            ' flag changes.
            Select Case iType
                ' Indices 0–6 form the soldier pile family (WallType 0), and each one's PileType
                ' equals the index itself. For example, index 4 gives WallType 0 and PileType 4.
                Case 0
                    ' Any LangNumber other than 1 selects the English text, and the same two-way
                    ' test is repeated in every case.
                    If LangNumber = 1 Then
                        W.Describe = "Pali armati con rinforzi"
                    Else
                        W.Describe = "Reinforced concrete soldier pile wall"
                    End If
                    ' PassSettingsToWall copies the family and pile codes set here, along with the
                    ' reinforcement, plain concrete, shape and fill flags below. The material,
                    ' tab, rectangle, sheet pile, custom and offset flags are not copied.
                    W.WallType = 0
                    W.PileType = 0
                    ' Reinforced concrete piles use the concrete and rebar materials with the
                    ' concrete tab shown and no steel material. Because IsReinforcedConcrete is
                    ' True, PassSettingsToWall later recomputes W.W for this entry.
                    W.UsesConcreteMAT = True
                    W.ShowConcreteTAB = True
                    W.UsesRebarMAT = True
                    W.UsesSteelMAT = False
                    W.ShowConcreteEffective = False
                    W.IsReinforcedConcrete = True
                    W.IsPlainConcrete = False
                    W.ConcreteIsRect = False
                    W.IsSheetPile = False
                    W.UsesSteelBeam = False
                    W.IsSteelBeam = False
                    W.IsSteelPipe = False
                    W.ShowFillWithConcrete = False
                    W.ShowFillWithConcreteOptions = False
                    W.FillWithConcrete = False
                    W.EnableFillWithConcrete = False
                    W.IsSteelChannel = False
                    W.IsDoubleSteelChannel = False
                    W.IsCustom = False
                    W.EnableOffsetPiles = True
                    ' Set True here and in cases 1–6. The reset comes before the Select, so
                    ' switching from one of these entries to any later index clears it again.
                    W.EnableSoldierPileEffects = True

                ' Entries 1, 2, 4 and 5 are bare steel elements. They use only the steel material
                ' and leave every concrete flag False, so PassSettingsToWall keeps the existing
                ' W.W for them.
                Case 1
                    If LangNumber = 1 Then
                        W.Describe = "Profili metallici con rinforzi"
                    Else
                        W.Describe = "Soldier pile wall with steel I beam"
                    End If
                    W.WallType = 0
                    W.PileType = 1
                    W.UsesConcreteMAT = False
                    W.ShowConcreteTAB = False
                    W.UsesRebarMAT = False
                    W.UsesSteelMAT = True
                    W.ShowConcreteEffective = False
                    W.IsReinforcedConcrete = False
                    W.IsPlainConcrete = False
                    W.ConcreteIsRect = False
                    W.IsSheetPile = False
                    W.UsesSteelBeam = True
                    W.IsSteelBeam = True
                    W.IsSteelPipe = False
                    W.ShowFillWithConcrete = False
                    W.ShowFillWithConcreteOptions = False
                    W.FillWithConcrete = False
                    W.EnableFillWithConcrete = False
                    W.IsSteelChannel = False
                    W.IsDoubleSteelChannel = False
                    W.IsCustom = False
                    W.EnableOffsetPiles = True
                    W.EnableSoldierPileEffects = True

                ' The empty pipe is the only PileType 2 entry. It keeps all three fill flags and
                ' FillWithConcrete False, so the Wall receives FillWConcrete False.
                Case 2
                    If LangNumber = 1 Then
                        W.Describe = "Micropali (senza riempimento) con rinforzi"
                    Else
                        W.Describe = "Soldier pile wall with empty steel pipe"
                    End If
                    W.WallType = 0
                    W.PileType = 2
                    W.UsesConcreteMAT = False
                    W.ShowConcreteTAB = False
                    W.UsesRebarMAT = False
                    W.UsesSteelMAT = True
                    W.ShowConcreteEffective = False
                    W.IsReinforcedConcrete = False
                    W.IsPlainConcrete = False
                    W.ConcreteIsRect = False
                    W.IsSheetPile = False
                    W.UsesSteelBeam = True
                    W.IsSteelBeam = False
                    W.IsSteelPipe = True
                    W.ShowFillWithConcrete = False
                    W.ShowFillWithConcreteOptions = False
                    W.FillWithConcrete = False
                    W.EnableFillWithConcrete = False
                    W.IsSteelChannel = False
                    W.IsDoubleSteelChannel = False
                    W.IsCustom = False
                    W.EnableOffsetPiles = True
                    W.EnableSoldierPileEffects = True

                ' For this filled pipe the fill option is shown and preset True, but
                ' EnableFillWithConcrete is False. The filled pipe entries of the other families
                ' (10, 16 and 22) set it True.
                Case 3

                    If LangNumber = 1 Then
                        W.Describe = "Micropali (con riempimento) con rinforzi"
                    Else
                        W.Describe = "Soldier pile wall with concrete filled steel pipe"
                    End If
                    W.WallType = 0
                    W.PileType = 3
                    W.UsesConcreteMAT = True
                    W.ShowConcreteTAB = False
                    W.UsesRebarMAT = False
                    W.UsesSteelMAT = True
                    ' ShowConcreteEffective goes together here with UsesConcreteMAT and
                    ' UsesSteelMAT, while IsReinforcedConcrete stays False. So, as with every pipe
                    ' entry, the Wall gets UseReinforcement False.
                    W.ShowConcreteEffective = True
                    W.IsReinforcedConcrete = False
                    W.IsPlainConcrete = False
                    W.ConcreteIsRect = False
                    W.IsSheetPile = False
                    W.UsesSteelBeam = True
                    W.IsSteelBeam = False
                    W.IsSteelPipe = True
                    W.ShowFillWithConcrete = True
                    W.ShowFillWithConcreteOptions = True
                    W.FillWithConcrete = True
                    W.EnableFillWithConcrete = False
                    W.IsSteelChannel = False
                    W.IsDoubleSteelChannel = False
                    W.IsCustom = False
                    W.EnableOffsetPiles = True
                    W.EnableSoldierPileEffects = True

                ' Index 4 sets both IsSteelChannel and IsDoubleSteelChannel. Index 5 below differs
                ' only in its text, in PileType 5 and in clearing IsDoubleSteelChannel.
                Case 4

                    If LangNumber = 1 Then
                        W.Describe = "Profili a doppio C con rinforzi"
                    Else
                        W.Describe = "Soldier pile wall with double channels"
                    End If
                    W.WallType = 0
                    W.PileType = 4
                    W.UsesConcreteMAT = False
                    W.ShowConcreteTAB = False
                    W.UsesRebarMAT = False
                    W.UsesSteelMAT = True
                    W.ShowConcreteEffective = False
                    W.IsReinforcedConcrete = False
                    W.IsPlainConcrete = False
                    W.ConcreteIsRect = False
                    W.IsSheetPile = False
                    W.UsesSteelBeam = True
                    W.IsSteelBeam = False
                    W.IsSteelPipe = False
                    W.ShowFillWithConcrete = False
                    W.ShowFillWithConcreteOptions = False
                    W.FillWithConcrete = False
                    W.EnableFillWithConcrete = False
                    W.IsSteelChannel = True
                    W.IsDoubleSteelChannel = True
                    W.IsCustom = False
                    W.EnableOffsetPiles = True
                    W.EnableSoldierPileEffects = True

                Case 5

                    If LangNumber = 1 Then
                        W.Describe = "Profili a C singoli con rinforzi "
                    Else
                        W.Describe = "Soldier pile wall with single channel"
                    End If
                    W.WallType = 0
                    W.PileType = 5
                    W.UsesConcreteMAT = False
                    W.ShowConcreteTAB = False
                    W.UsesRebarMAT = False
                    W.UsesSteelMAT = True
                    W.ShowConcreteEffective = False
                    W.IsReinforcedConcrete = False
                    W.IsPlainConcrete = False
                    W.ConcreteIsRect = False
                    W.IsSheetPile = False
                    W.UsesSteelBeam = True
                    W.IsSteelBeam = False
                    W.IsSteelPipe = False
                    W.ShowFillWithConcrete = False
                    W.ShowFillWithConcreteOptions = False
                    W.FillWithConcrete = False
                    W.EnableFillWithConcrete = False
                    W.IsSteelChannel = True
                    W.IsDoubleSteelChannel = False
                    W.IsCustom = False
                    W.EnableOffsetPiles = True
                    W.EnableSoldierPileEffects = True

                ' Index 6 sets IsReinforcedConcrete and IsPlainConcrete both True, with no rebar
                ' or steel material. Because of the first flag, PassSettingsToWall still
                ' recomputes W.W for this entry.
                Case 6
                    If LangNumber = 1 Then
                        W.Describe = "Pali senza armatura con rinforzi"
                    Else
                        W.Describe = "Soldier pile wall with soil mix piles"
                    End If
                    W.WallType = 0
                    W.PileType = 6
                    W.UsesConcreteMAT = True
                    W.ShowConcreteTAB = False
                    W.UsesRebarMAT = False
                    W.UsesSteelMAT = False
                    W.IsReinforcedConcrete = True
                    W.IsPlainConcrete = True
                    W.ShowConcreteEffective = False
                    W.ConcreteIsRect = False
                    W.IsSheetPile = False
                    W.UsesSteelBeam = False
                    W.IsSteelBeam = False
                    W.IsSteelPipe = False
                    W.ShowFillWithConcrete = False
                    W.ShowFillWithConcreteOptions = False
                    W.FillWithConcrete = False
                    W.EnableFillWithConcrete = False
                    W.IsSteelChannel = False
                    W.IsDoubleSteelChannel = False
                    W.IsCustom = False
                    W.EnableOffsetPiles = True
                    W.EnableSoldierPileEffects = True

                ' Sheet piles are the only WallType 1 entry: steel material, IsSheetPile True and
                ' PileType -1, with every beam, pipe and channel flag False. PassSettingsToWall's
                ' Case 1 then leaves W.W alone.
                Case 7

                    If LangNumber = 1 Then
                        W.Describe = "Palancole"
                    Else
                        W.Describe = "Steel sheet pile wall"
                    End If
                    W.WallType = 1
                    W.PileType = -1
                    W.UsesConcreteMAT = False
                    W.ShowConcreteTAB = False
                    W.UsesRebarMAT = False
                    W.UsesSteelMAT = True
                    W.ShowConcreteEffective = False
                    W.IsReinforcedConcrete = False
                    W.IsPlainConcrete = False
                    W.ConcreteIsRect = False
                    W.IsSheetPile = True
                    W.UsesSteelBeam = False
                    W.IsSteelBeam = False
                    W.IsSteelPipe = False

                    W.ShowFillWithConcrete = False
                    W.ShowFillWithConcreteOptions = False
                    W.FillWithConcrete = False
                    W.EnableFillWithConcrete = False
                    W.IsSteelChannel = False
                    W.IsDoubleSteelChannel = False
                    W.IsCustom = False
                    ' This case does not set EnableSoldierPileEffects, so it stays False from the
                    ' reset, as it does for every case from here on.
                    W.EnableOffsetPiles = False

                ' Indices 8–13 form the secant family (WallType 2). Their PileType follows the
                ' element rather than the index: 0, 1, 3, 6, 4 and 5 in order. Only index 10 of
                ' this family allows offset piles.
                Case 8
                    If LangNumber = 1 Then
                        W.Describe = "Pali secanti armati"
                    Else
                        W.Describe = "Secant pile wall with reinforced concrete piles"
                    End If
                    W.WallType = 2
                    W.PileType = 0
                    W.UsesConcreteMAT = True
                    W.ShowConcreteTAB = True
                    W.UsesRebarMAT = True
                    W.UsesSteelMAT = False
                    W.IsReinforcedConcrete = True
                    W.IsPlainConcrete = False
                    W.ShowConcreteEffective = False
                    W.ConcreteIsRect = False
                    W.IsSheetPile = False
                    W.UsesSteelBeam = False
                    W.IsSteelBeam = False
                    W.IsSteelPipe = False
                    W.ShowFillWithConcrete = False
                    W.ShowFillWithConcreteOptions = False
                    W.FillWithConcrete = False
                    W.EnableFillWithConcrete = False
                    W.IsSteelChannel = False
                    W.IsDoubleSteelChannel = False
                    W.IsCustom = False
                    W.EnableOffsetPiles = False

                ' This entry has the same beam shape flags as soldier pile index 1, and in
                ' addition sets ShowConcreteEffective True.
                Case 9
                    If LangNumber = 1 Then
                        W.Describe = "Pali secanti armati con profili metallici"
                    Else
                        W.Describe = "Secant pile wall with steel I beam"
                    End If
                    W.WallType = 2
                    W.PileType = 1
                    W.UsesConcreteMAT = False
                    W.ShowConcreteTAB = False
                    W.UsesRebarMAT = False
                    W.UsesSteelMAT = True
                    W.ShowConcreteEffective = True
                    W.IsReinforcedConcrete = False
                    W.IsPlainConcrete = False
                    W.ConcreteIsRect = False
                    W.IsSheetPile = False
                    W.UsesSteelBeam = True
                    W.IsSteelBeam = True
                    W.IsSteelPipe = False
                    W.ShowFillWithConcrete = False
                    W.ShowFillWithConcreteOptions = False
                    W.FillWithConcrete = False
                    W.EnableFillWithConcrete = False
                    W.IsSteelChannel = False
                    W.IsDoubleSteelChannel = False
                    W.IsCustom = False
                    W.EnableOffsetPiles = False

                ' In this secant filled pipe the fill option is shown and enabled but preset
                ' False. The Wall therefore receives FillWConcrete False unless FillWithConcrete
                ' is changed before PassSettingsToWall runs.
                Case 10
                    If LangNumber = 1 Then
                        W.Describe = "  Pali secanti Micropali (con riempimento)"
                    Else
                        W.Describe = "Secant pile wall with concrete filled steel pipe"
                    End If
                    W.WallType = 2
                    W.PileType = 3
                    W.UsesConcreteMAT = True
                    W.ShowConcreteTAB = False
                    W.UsesRebarMAT = False
                    W.UsesSteelMAT = True
                    W.ShowConcreteEffective = True
                    W.IsReinforcedConcrete = False
                    W.IsPlainConcrete = False
                    W.ConcreteIsRect = False
                    W.IsSheetPile = False
                    W.UsesSteelBeam = True
                    W.IsSteelBeam = False
                    W.IsSteelPipe = True
                    W.ShowFillWithConcrete = True
                    W.ShowFillWithConcreteOptions = True
                    W.FillWithConcrete = False
                    W.EnableFillWithConcrete = True
                    W.IsSteelChannel = False
                    W.IsDoubleSteelChannel = False
                    W.IsCustom = False
                    W.EnableOffsetPiles = True

                ' Index 11 has the same flags as index 6 apart from WallType 2, EnableOffsetPiles
                ' False and the soldier pile flag. So PassSettingsToWall recomputes W.W for it
                ' too.
                Case 11
                    If LangNumber = 1 Then
                        W.Describe = "Pali secanti non armati "
                    Else
                        W.Describe = "Secant pile wall with soil mix (unreinforced concrete)"
                    End If
                    W.WallType = 2
                    W.PileType = 6
                    W.UsesConcreteMAT = True
                    W.ShowConcreteTAB = False
                    W.UsesRebarMAT = False
                    W.UsesSteelMAT = False
                    W.ShowConcreteEffective = False
                    W.IsReinforcedConcrete = True
                    W.IsPlainConcrete = True
                    W.ConcreteIsRect = False
                    W.IsSheetPile = False
                    W.UsesSteelBeam = False
                    W.IsSteelBeam = False
                    W.IsSteelPipe = False
                    W.ShowFillWithConcrete = False
                    W.ShowFillWithConcreteOptions = False
                    W.FillWithConcrete = False
                    W.EnableFillWithConcrete = False
                    W.IsSteelChannel = False
                    W.IsDoubleSteelChannel = False
                    W.IsCustom = False
                    W.EnableOffsetPiles = False

                ' Channel entries 12 and 13 differ from the soldier pile channels 4 and 5. They
                ' also set UsesConcreteMAT and ShowConcreteEffective and clear EnableOffsetPiles.
                ' Index 13 differs from 12 only in text, PileType and IsDoubleSteelChannel.
                Case 12
                    If LangNumber = 1 Then
                        W.Describe = "Pali secanti armati con profili a doppio C "
                    Else
                        W.Describe = "Secant pile wall with double channels"
                    End If
                    W.WallType = 2
                    W.PileType = 4
                    W.UsesConcreteMAT = True
                    W.ShowConcreteTAB = False
                    W.UsesRebarMAT = False
                    W.UsesSteelMAT = True
                    W.ShowConcreteEffective = True
                    W.IsReinforcedConcrete = False
                    W.IsPlainConcrete = False
                    W.ConcreteIsRect = False
                    W.IsSheetPile = False
                    W.UsesSteelBeam = True
                    W.IsSteelBeam = False
                    W.IsSteelPipe = False
                    W.ShowFillWithConcrete = False
                    W.ShowFillWithConcreteOptions = False
                    W.FillWithConcrete = False
                    W.EnableFillWithConcrete = False
                    W.IsSteelChannel = True
                    W.IsDoubleSteelChannel = True
                    W.IsCustom = False
                    W.EnableOffsetPiles = False

                Case 13
                    If LangNumber = 1 Then
                        W.Describe = "Pali secanti armati con profili a C singoli"
                    Else
                        W.Describe = "Secant pile wall with single channel"
                    End If
                    W.WallType = 2
                    W.PileType = 5
                    W.UsesConcreteMAT = True
                    W.ShowConcreteTAB = False
                    W.UsesRebarMAT = False
                    W.UsesSteelMAT = True
                    W.ShowConcreteEffective = True
                    W.IsReinforcedConcrete = False
                    W.IsPlainConcrete = False
                    W.ConcreteIsRect = False
                    W.IsSheetPile = False
                    W.UsesSteelBeam = True
                    W.IsSteelBeam = False
                    W.IsSteelPipe = False
                    W.ShowFillWithConcrete = False
                    W.ShowFillWithConcreteOptions = False
                    W.FillWithConcrete = False
                    W.EnableFillWithConcrete = False
                    W.IsSteelChannel = True
                    W.IsDoubleSteelChannel = False
                    W.IsCustom = False
                    W.EnableOffsetPiles = False

                ' Indices 14–19 form the tangent family (WallType 3). Their PileType values are 0,
                ' 1, 3, 4, 6 and 5 in order, and all six set EnableOffsetPiles True.
                Case 14
                    If LangNumber = 1 Then
                        W.Describe = "Pali allineati armati"
                    Else
                        W.Describe = "Tangent pile wall with reinforced concrete piles"
                    End If
                    W.WallType = 3
                    W.PileType = 0
                    W.UsesConcreteMAT = True
                    W.ShowConcreteTAB = True
                    W.UsesRebarMAT = True
                    W.UsesSteelMAT = False
                    W.ShowConcreteEffective = False
                    W.IsReinforcedConcrete = True
                    W.IsPlainConcrete = False
                    W.ConcreteIsRect = False
                    W.IsSheetPile = False
                    W.UsesSteelBeam = False
                    W.IsSteelBeam = False
                    W.IsSteelPipe = False
                    W.ShowFillWithConcrete = False
                    W.ShowFillWithConcreteOptions = False
                    W.FillWithConcrete = False
                    W.EnableFillWithConcrete = False
                    W.IsSteelChannel = False
                    W.IsDoubleSteelChannel = False
                    W.IsCustom = False
                    W.EnableOffsetPiles = True

                ' This entry's steel and concrete flags match tangent channel entries 17 and 19;
                ' only the shape flags and PileType differ.
                Case 15
                    If LangNumber = 1 Then
                        W.Describe = "Pali allineati armati con profili metallici"
                    Else
                        W.Describe = "Tangent pile wall with steel I beam"
                    End If
                    W.WallType = 3
                    W.PileType = 1
                    W.UsesConcreteMAT = True
                    W.ShowConcreteTAB = False
                    W.UsesRebarMAT = False
                    W.UsesSteelMAT = True
                    W.ShowConcreteEffective = True
                    W.IsReinforcedConcrete = False
                    W.IsPlainConcrete = False
                    W.ConcreteIsRect = False
                    W.IsSheetPile = False
                    W.UsesSteelBeam = True
                    W.IsSteelBeam = True
                    W.IsSteelPipe = False
                    W.ShowFillWithConcrete = False
                    W.ShowFillWithConcreteOptions = False
                    W.FillWithConcrete = False
                    W.EnableFillWithConcrete = False
                    W.IsSteelChannel = False
                    W.IsDoubleSteelChannel = False
                    W.IsCustom = False
                    W.EnableOffsetPiles = True

                ' Index 16 has the same flags as secant index 10 apart from WallType: the fill
                ' option is shown and enabled but preset False.
                Case 16
                    If LangNumber = 1 Then
                        W.Describe = "Micropali (con riempimento)"
                    Else
                        W.Describe = "Tangent pile wall with concrete filled steel pipe"
                    End If
                    W.WallType = 3
                    W.PileType = 3
                    W.UsesConcreteMAT = True
                    W.ShowConcreteTAB = False
                    W.UsesRebarMAT = False
                    W.UsesSteelMAT = True
                    W.ShowConcreteEffective = True
                    W.IsReinforcedConcrete = False
                    W.IsPlainConcrete = False
                    W.ConcreteIsRect = False
                    W.IsSheetPile = False
                    W.UsesSteelBeam = True
                    W.IsSteelBeam = False
                    W.IsSteelPipe = True
                    W.ShowFillWithConcrete = True
                    W.ShowFillWithConcreteOptions = True
                    W.FillWithConcrete = False
                    W.EnableFillWithConcrete = True
                    W.IsSteelChannel = False
                    W.IsDoubleSteelChannel = False
                    W.IsCustom = False
                    W.EnableOffsetPiles = True

                Case 17
                    If LangNumber = 1 Then
                        W.Describe = "Pali allineati armati con profili a doppio C"
                    Else
                        W.Describe = "Tangent pile wall with double channels"
                    End If
                    W.WallType = 3
                    W.PileType = 4
                    W.UsesConcreteMAT = True
                    W.ShowConcreteTAB = False
                    W.UsesRebarMAT = False
                    W.UsesSteelMAT = True
                    W.ShowConcreteEffective = True
                    W.IsReinforcedConcrete = False
                    W.IsPlainConcrete = False
                    W.ConcreteIsRect = False
                    W.IsSheetPile = False
                    W.UsesSteelBeam = True
                    W.IsSteelBeam = False
                    W.IsSteelPipe = False
                    W.ShowFillWithConcrete = False
                    W.ShowFillWithConcreteOptions = False
                    W.FillWithConcrete = False
                    W.EnableFillWithConcrete = False
                    W.IsSteelChannel = True
                    W.IsDoubleSteelChannel = True
                    W.IsCustom = False
                    W.EnableOffsetPiles = True

                ' Index 18 is plain concrete with the same pattern as indices 6 and 11, so
                ' IsReinforcedConcrete True leads PassSettingsToWall to recompute W.W.
                Case 18
                    If LangNumber = 1 Then
                        W.Describe = "Pali allineati non armati"
                    Else
                        W.Describe = "Tangent pile wall with soil mix (unreinforced concrete)"
                    End If
                    W.WallType = 3
                    W.PileType = 6
                    W.UsesConcreteMAT = True
                    W.ShowConcreteTAB = False
                    W.UsesRebarMAT = False
                    W.UsesSteelMAT = False
                    W.ShowConcreteEffective = False
                    W.IsReinforcedConcrete = True
                    W.IsPlainConcrete = True
                    W.ConcreteIsRect = False
                    W.IsSheetPile = False
                    W.UsesSteelBeam = False
                    W.IsSteelBeam = False
                    W.IsSteelPipe = False
                    W.ShowFillWithConcrete = False
                    W.ShowFillWithConcreteOptions = False
                    W.FillWithConcrete = False
                    W.EnableFillWithConcrete = False
                    W.IsSteelChannel = False
                    W.IsDoubleSteelChannel = False
                    W.IsCustom = False
                    W.EnableOffsetPiles = True

                Case 19
                    If LangNumber = 1 Then
                        W.Describe = "Pali allineati armati con profili a C singoli"
                    Else
                        W.Describe = "Tangent pile wall with single channel"
                    End If
                    W.WallType = 3
                    W.PileType = 5
                    W.UsesConcreteMAT = True
                    W.ShowConcreteTAB = False
                    W.UsesRebarMAT = False
                    W.UsesSteelMAT = True
                    W.ShowConcreteEffective = True
                    W.IsReinforcedConcrete = False
                    W.IsPlainConcrete = False
                    W.ConcreteIsRect = False
                    W.IsSheetPile = False
                    W.UsesSteelBeam = True
                    W.IsSteelBeam = False
                    W.IsSteelPipe = False
                    W.ShowFillWithConcrete = False
                    W.ShowFillWithConcreteOptions = False
                    W.FillWithConcrete = False
                    W.EnableFillWithConcrete = False
                    W.IsSteelChannel = True
                    W.IsDoubleSteelChannel = False
                    W.IsCustom = False
                    W.EnableOffsetPiles = True

                ' This diaphragm is the only WallType 4 entry and the only one with ConcreteIsRect
                ' True. Its rebar flags match the other PileType 0 entries, and PassSettingsToWall
                ' recomputes W.W for it without testing UseReinforcement.
                Case 20
                    If LangNumber = 1 Then
                        W.Describe = "Diaframmi "
                    Else
                        W.Describe = "Diaphragm wall (slurry wall US)"
                    End If
                    W.WallType = 4
                    W.PileType = 0
                    W.UsesConcreteMAT = True
                    W.ShowConcreteTAB = True
                    W.UsesRebarMAT = True
                    W.UsesSteelMAT = False
                    W.ShowConcreteEffective = False
                    W.IsReinforcedConcrete = True
                    W.IsPlainConcrete = False
                    W.ConcreteIsRect = True
                    W.IsSheetPile = False
                    W.UsesSteelBeam = False
                    W.IsSteelBeam = False
                    W.IsSteelPipe = False
                    W.ShowFillWithConcrete = False
                    W.ShowFillWithConcreteOptions = False
                    W.FillWithConcrete = False
                    W.EnableFillWithConcrete = False
                    W.IsSteelChannel = False
                    W.IsDoubleSteelChannel = False
                    W.IsCustom = False
                    W.EnableOffsetPiles = False

                ' Indices 21–24 form the SPTC family (WallType 5), with PileType 1, 3, 4 and 5 in
                ' order. All four use the concrete and steel materials with ShowConcreteEffective,
                ' and none is reinforced concrete. The empty Case 5 branch leaves W.W alone.
                Case 21
                    If LangNumber = 1 Then
                        W.Describe = "Paratie SPTC con profili metallici"
                    Else
                        W.Describe = "SPTC wall with steel I beam"
                    End If
                    W.WallType = 5
                    W.PileType = 1
                    W.UsesConcreteMAT = True
                    W.ShowConcreteTAB = False
                    W.UsesRebarMAT = False
                    W.UsesSteelMAT = True
                    W.ShowConcreteEffective = True
                    W.IsReinforcedConcrete = False
                    W.IsPlainConcrete = False
                    W.ConcreteIsRect = False
                    W.IsSheetPile = False
                    W.UsesSteelBeam = True
                    W.IsSteelBeam = True
                    W.IsSteelPipe = False
                    W.ShowFillWithConcrete = False
                    W.ShowFillWithConcreteOptions = False
                    W.FillWithConcrete = False
                    W.EnableFillWithConcrete = False
                    W.IsSteelChannel = False
                    W.IsDoubleSteelChannel = False
                    W.IsCustom = False
                    W.EnableOffsetPiles = False

                ' This is the only pipe entry that sets both FillWithConcrete and
                ' EnableFillWithConcrete True. It is also the only SPTC entry with
                ' EnableOffsetPiles True.
                Case 22
                    If LangNumber = 1 Then
                        W.Describe = "Paratie SPTC con micropali (con riempimento)"
                    Else
                        W.Describe = "SPTC wall with steel pipe filled with concrete"
                    End If
                    W.WallType = 5
                    W.PileType = 3
                    W.UsesConcreteMAT = True
                    W.ShowConcreteTAB = False
                    W.UsesRebarMAT = False
                    W.UsesSteelMAT = True
                    W.ShowConcreteEffective = True
                    W.IsReinforcedConcrete = False
                    W.IsPlainConcrete = False
                    W.ConcreteIsRect = False
                    W.IsSheetPile = False
                    W.UsesSteelBeam = True
                    W.IsSteelBeam = False
                    W.IsSteelPipe = True
                    W.ShowFillWithConcrete = True
                    W.ShowFillWithConcreteOptions = True
                    W.FillWithConcrete = True
                    W.EnableFillWithConcrete = True
                    W.IsSteelChannel = False
                    W.IsDoubleSteelChannel = False
                    W.IsCustom = False
                    W.EnableOffsetPiles = True

                Case 23
                    If LangNumber = 1 Then
                        W.Describe = " Paratie SPTC con profili a doppio C"
                    Else
                        W.Describe = "SPTC with double channels"
                    End If
                    W.WallType = 5
                    W.PileType = 4
                    W.UsesConcreteMAT = True
                    W.ShowConcreteTAB = False
                    W.UsesRebarMAT = False
                    W.UsesSteelMAT = True
                    W.ShowConcreteEffective = True
                    W.IsReinforcedConcrete = False
                    W.IsPlainConcrete = False
                    W.ConcreteIsRect = False
                    W.IsSheetPile = False
                    W.UsesSteelBeam = True
                    W.IsSteelBeam = False
                    W.IsSteelPipe = False
                    W.ShowFillWithConcrete = False
                    W.ShowFillWithConcreteOptions = False
                    W.FillWithConcrete = False
                    W.EnableFillWithConcrete = False
                    W.IsSteelChannel = True
                    W.IsDoubleSteelChannel = True
                    W.IsCustom = False
                    W.EnableOffsetPiles = False

                Case 24
                    If LangNumber = 1 Then
                        W.Describe = "Paratie SPTC con profili a C singoli"
                    Else
                        W.Describe = "SPTC wall with single channel"
                    End If
                    W.WallType = 5
                    W.PileType = 5
                    W.UsesConcreteMAT = True
                    W.ShowConcreteTAB = False
                    W.UsesRebarMAT = False
                    W.UsesSteelMAT = True
                    W.ShowConcreteEffective = True
                    W.IsReinforcedConcrete = False
                    W.IsPlainConcrete = False
                    W.ConcreteIsRect = False
                    W.IsSheetPile = False
                    W.UsesSteelBeam = True
                    W.IsSteelBeam = False
                    W.IsSteelPipe = False
                    W.ShowFillWithConcrete = False
                    W.ShowFillWithConcreteOptions = False
                    W.FillWithConcrete = False
                    W.EnableFillWithConcrete = False
                    W.IsSteelChannel = True
                    W.IsDoubleSteelChannel = False
                    W.IsCustom = False
                    W.EnableOffsetPiles = False

                ' Like sheet piles, the custom entry uses PileType -1, but it is the only entry
                ' with WallType 6.
                Case 25
                    If LangNumber = 1 Then
                        W.Describe = "Paratia personalizzata"
                    Else
                        W.Describe = "Custom wall - user defined"
                    End If
                    W.WallType = 6
                    ' The custom entry sets every material and section flag False except IsCustom.
                    ' PassSettingsToWall has no branch for WallType 6, so the wall's W is left as
                    ' it was.
                    W.PileType = -1
                    W.UsesConcreteMAT = False
                    W.ShowConcreteTAB = False
                    W.UsesRebarMAT = False
                    W.UsesSteelMAT = False
                    W.ShowConcreteEffective = False
                    W.IsReinforcedConcrete = False
                    W.IsPlainConcrete = False
                    W.ConcreteIsRect = False
                    W.IsSheetPile = False
                    W.UsesSteelBeam = False
                    W.IsSteelBeam = False
                    W.IsSteelPipe = False
                    W.ShowFillWithConcrete = False
                    W.ShowFillWithConcreteOptions = False
                    W.FillWithConcrete = False
                    W.EnableFillWithConcrete = False
                    W.IsSteelChannel = False
                    W.IsDoubleSteelChannel = False
                    W.IsCustom = True
                    W.EnableOffsetPiles = False

            End Select

        End Sub

        ''' <summary>
        ''' Copies this instance's family code, pile code and analysis flags into the Wall passed
        ''' in, then may recompute W.W according to the family. It reads Me, so SetWallType must
        ''' already have filled this same instance. On a new instance, WallType 0 and all-False
        ''' flags are copied, and Case 0 then skips W.W because UseReinforcement is False.
        ''' </summary>
        Sub PassSettingsToWall(ByRef W As Wall)

            ' This value is written before the Select below, which tests W.WallType and so sees
            ' the code just copied from this instance.
            W.WallType = WallType           ' TIPO 
            W.PileType = PileType

            ' Plain concrete entries (6, 11 and 18) also carry IsReinforcedConcrete True. The Wall
            ' then gets UseReinforcement and UsePlainConcrete both True, and that True value also
            ' drives the W.W branch below.
            W.UseReinforcement = IsReinforcedConcrete  '!!ECCEZIONE: se c.a utilizza anche plain concrete
            W.UsePlainConcrete = IsPlainConcrete

            ' In every SetWallType entry at most one of IsSteelChannel, IsSteelBeam and
            ' IsSteelPipe is True. So at most one of Beam.IsChannel, Beam.IsBeam and Beam.IsPipe
            ' ends up True.
            W.UseDoubleChannel = IsDoubleSteelChannel
            W.Beam.IsChannel = IsSteelChannel
            W.Beam.IsBeam = IsSteelBeam
            W.Beam.IsPipe = IsSteelPipe

            ' A change made to FillWithConcrete on this instance after SetWallType reaches the
            ' Wall only through this line. The Wall keeps the old value until this method runs
            ' again.
            W.FillWConcrete = FillWithConcrete ' Acciaio PS di diam prescelto riempito di cls

            ' Only families 0, 2, 3 and 4 can change W.W; the branches for 1 and 5 are empty.
            Select Case W.WallType


                Case 0, 2, 3
                    If W.UseReinforcement Then
                        ' Takes D from the first W.Diaphragm entry, which must exist, and scales
                        ' it by GeneralInfo.ConvDX. The result is rounded to two decimals with
                        ' Math.Round's default round-half-to-even. So a product of 59.999999
                        ' becomes 60, and one of 0.125 becomes 0.12.
                        W.W = Round(W.Diaphragm(0).D * GeneralInfo.ConvDX, 2)
                    End If
                ' Sheet piles leave W.W as it was.
                Case 1

                ' The diaphragm uses the same formula as the pile walls but skips the
                ' UseReinforcement test. SetWallType gives its only entry IsReinforcedConcrete
                ' True in any case.
                Case 4
                    'eventualmente si potrebbe passare l'area della sezione fittizia

                    W.W = Round(W.Diaphragm(0).D * GeneralInfo.ConvDX, 2)

                ' SPTC walls leave W.W untouched, so a value set earlier on the Wall survives a
                ' switch to this family.
                Case 5

            End Select

        End Sub

    End Class

End Module
