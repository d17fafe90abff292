Partial Module MOD_SoilReinforcement

    ''' <summary>SlopeSearch.SUP_Type: 3 adds no support force to the slices (MOD_SlopeStabl.MorgensternPriceForcePlacement.vb).</summary>
    Public Enum OtherOptions
        IgnoreSupports = 3
    End Enum

End Module
