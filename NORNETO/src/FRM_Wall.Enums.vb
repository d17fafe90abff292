Partial Public Class FRM_Wall

    ''' <summary>ProjectInformation.UnitSystem code 2, the first metric system (UnitConvert index 1).</summary>
    Private Enum enuUnitSystem
        SI = 2
    End Enum

End Class
