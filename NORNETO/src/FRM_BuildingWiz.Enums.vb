Partial Public Class FRM_BuildingWiz

    ''' <summary>ProjectInformation.UnitSystem codes: 1 = English, 2 = international.</summary>
    Private Enum UnitSystems
        ''' <summary>
        ''' Keep these numbers equal to the stored UnitSystem codes; don't renumber them.
        ''' </summary>
        ENGLISH = 1
        INTERNATIONAL = 2
    End Enum

End Class
