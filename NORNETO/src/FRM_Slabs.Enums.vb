Partial Public Class FRM_Slabs

    ''' <summary>DesignSection.SizeStandard: 0 all, 1 US, 2 EUR sizes (DeepMainElegant.UpdateGuiDesignSection.vb).</summary>
    Private Enum rebarStandards
        Eurocode2 = 2
    End Enum

End Class
