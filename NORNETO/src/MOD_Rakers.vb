''' <summary>
''' Declares one value-type record, Raker, that groups a name, section, shape flags, display color,
''' rotation and numeric properties, with no methods or validation.
''' </summary>
Module MOD_Rakers
    Structure Raker
        Dim Name As String
        Dim Section As String
        ''' <summary>
        ''' The shape flags are separate Booleans, and nothing here keeps them mutually exclusive.
        ''' </summary>
        Dim IsPipe As Boolean
        Dim IsBeam As Boolean
        Dim IsCustom As Boolean
        Dim IsComposite As Boolean
        Dim MyColor As System.Drawing.Color
        Dim Rotation As Double
        Dim E As Double
        Dim Ixx As Double
        Dim Iyy As Double
        Dim A As Double
        Dim D As Double
        Dim tP As Double
        Dim bf As Double
        Dim tf As Double
        Dim tw As Double
        Dim T As Double
        Dim k As Double
        Dim Fy As Double
        Dim Fall As Double
    End Structure
End Module
