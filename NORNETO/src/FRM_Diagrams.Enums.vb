Partial Public Class FRM_Diagrams

    ''' <summary>Support.Type code 5, the spring support spread over the wall.</summary>
    Private Enum enuSupportType
        distributed = 5
    End Enum

End Class
