''' <summary>
''' A point in sheet coordinates used by the report sketches.
''' </summary>
Public Structure MyPointF
    Public X As Double
    Public Y As Double
End Structure
