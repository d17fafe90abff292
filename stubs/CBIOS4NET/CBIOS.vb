' Stand-in for CBIOS4NET.CBIOS (the maker's engine definitions; only the five enums the program's file upgrade uses), written from the program's calls.
Namespace CBIOS4NET

    ''' <summary>
    ''' Engine enumerations. Each value is the one the program itself uses for the same
    ''' DesignSection field (see the comments).
    ''' </summary>
    Public Class CBIOS

        ''' <summary>DesignSection.ProblemType; the program handles problem types 0 to 3.</summary>
        Public Enum PROBLEM_TYPE
            FIRST = 0
        End Enum

        ''' <summary>
        ''' DesignSection.SizeStandard (0 all sizes, 1 US, 2 EUR, 3 UB). No value for ASD is
        ''' evidenced; 0 (all sizes, no filter) is taken because a new design section never sets
        ''' SizeStandard and so holds 0, and files older than 8.084 had no size standard at all.
        ''' </summary>
        Public Enum SIZE_STANDARD
            ASD = 0
        End Enum

        ''' <summary>DesignSection.AutoTiebackMethod: 0-3 are methods, -1 (tested in the redesign) is none.</summary>
        Public Enum AUTO_REDESIGN_TIEBACK_METHOD
            NONE = -1
        End Enum

        ''' <summary>DesignSection.StackDiagramsTypeL/R; a new design section gets L = -1 (none), R = 1 (table).</summary>
        Public Enum STACK_DIAGRAMS_TYPE
            NONE = -1
            TABLE = 1
        End Enum

        ''' <summary>Index into SteelCodes(): 5 is "EC3 2005" (Rtb = 1/1.15).</summary>
        Public Enum STEEL_CODE
            EUROCODE = 5
        End Enum

    End Class

End Namespace
