Partial Public Class FormMainNew

    ''' <summary>ProjectInformation.UnitSystem codes: 1 = imperial (k, klf), 2 = SI (kN).</summary>
    Private Enum Language
        IMPERIAL = 1
        SI = 2
    End Enum

End Class
