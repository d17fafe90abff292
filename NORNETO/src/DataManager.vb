''' <summary>
''' Named codes of the integer fields used by the design-section checks: water mode
''' (GroundWater.Mode: 1 hydrostatic, 2 simplified 1D flow, 3 2D flow net, 4 user defined,
''' as the water-mode ribbon maps them) and support type (Support.Type: 0 tieback).
''' </summary>
Public NotInheritable Class DataManager
    Public Enum enumWaterMode
        Hydrostatic = 1
        Simplified = 2
        FlowNet2D = 3
        Custom = 4
    End Enum
    Public Enum enumSupport
        Tieback = 0
    End Enum
End Class
