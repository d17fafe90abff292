Partial Module MOD_Buildings
    ''' <summary>
    ''' Both arrays are Nothing until first ReDim; check before indexing.
    ''' </summary>
    Public Buildings() As Building         ' this VARIABLE contains ALL buildings created
    Public BuildingBeams() As BuildingBeam ' this VARIABLE contains ALL building beams created

End Module
