Partial Public Class FRM_SummaryPage

    ''' <summary>ProjectInformation.UnitSystem codes: 1 = US, 2 and up = metric.</summary>
    Private Enum e_UnitSystem
        US_ENGLISH = 1
        US_SI1 = 2
    End Enum

    ''' <summary>Wall.WallType code 7, the RT (retaining) wall.</summary>
    Private Enum e_WallType
        wt_Ext_ADWALLRetain_tag = 7
    End Enum

End Class
