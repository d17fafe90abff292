' Sets up wall type descriptions: a new instance starts as a steel sheet pile wall, and
' SetDefaultWallTypes fills a table with one instance per wall type index.
Option Strict Off
Option Explicit On

Partial Module MOD_DesignSections

    Partial Public Class WallTypeClass
        Public ImageIndex As Integer = 0


        ''' <summary>
        ''' Defaults describe a steel sheet pile with no concrete, rebar, beam, channel or custom
        ''' options and no offset or soldier pile effects.
        ''' </summary>
        Public Sub New()

            Describe = "Sheet pile wall"
            WallType = 1
            PileType = -1
            UsesConcreteMAT = False
            ShowConcreteTAB = False
            ShowConcreteEffective = False
            UsesRebarMAT = False
            UsesSteelMAT = True

            IsReinforcedConcrete = False
            IsPlainConcrete = False

            ConcreteIsRect = False

            IsSheetPile = True
            UsesSteelBeam = False
            IsSteelBeam = False
            IsSteelPipe = False
            ShowFillWithConcrete = False
            FillWithConcrete = False
            ShowFillWithConcreteOptions = False
            EnableFillWithConcrete = False
            IsSteelChannel = False
            IsDoubleSteelChannel = False

            IsCustom = False

            EnableOffsetPiles = False
            EnableSoldierPileEffects = False

        End Sub
        ''' <summary>
        ''' Replaces W with 26 entries, indexes 0 to 25. Each entry's ImageIndex and the index
        ''' passed to SetWallType equal its position.
        ''' </summary>
        Public Sub SetDefaultWallTypes(ByRef W() As WallTypeClass)
            Dim i As Integer

            ReDim W(25)

            For i = 0 To W.GetUpperBound(0)
                W(i) = New WallTypeClass()
                W(i).ImageIndex = i
                W(i).SetWallType(W(i), i)
            Next i
        End Sub

    End Class

End Module
