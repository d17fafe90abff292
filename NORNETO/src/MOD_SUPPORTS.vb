''' <summary>
''' Support kinds as named by the support-length recheck (ModMain.RecheckSupportsLoads.vb, bare SupportTypes) and by
''' the tieback tests of ModMain.WizardSoilCodesTiebacks.vb (MOD_SUPPORTS.SupportTypes). Values are the Support.Type
''' codes: 0 tieback/anchor, 1 strut, 2 raker, 3 slab, 4 fixed support, 5 spring.
''' </summary>
Module MOD_SUPPORTS

    Public Enum SupportTypes
        Anchor = 0
        Tieback = 0
        Strut = 1
        Rakerstrut = 2
        Ribanchor = 3
        Fixity = 4
        Spring = 5
    End Enum

End Module
