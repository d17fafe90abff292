''' <summary>
''' Support kinds when a support is hit-tested (FormMainNew.DetectMouseIsOver.vb), as Support.Type codes: the
''' tieback reads Tiebacks/HelicalAnchors, the strut and the raker read Struts, the slab Slabs.
''' </summary>
Module modSupports

    Public Enum supportype
        Tieback = 0
        Anchor = 1
        BracedExcavationBrace = 2
        Slab = 3
        FixedRxn = 4
        SpringRxn = 5
    End Enum

End Module
