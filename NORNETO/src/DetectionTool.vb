''' <summary>
''' Kinds of clickable drawn items (DetectionPath.Type). Everything but a slope slice is built
''' with type 0 (the element the path belongs to is known from where the path is stored).
''' </summary>
Public Class DetectionTool
    Public Enum DetectableType As Integer
        General = 0
        slidingSurface = 1
    End Enum
End Class
