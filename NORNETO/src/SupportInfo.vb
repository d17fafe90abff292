''' <summary>
''' Support kinds for the slab dialog (FRM_Slabs.vb), as Support.Type codes (3 = slab). A class, so
''' that its SupportType does not clash with ModMain.SupportType.
''' </summary>
Friend NotInheritable Class SupportInfo

    Public Enum SupportType
        SlabSupport = 3
    End Enum

End Class
