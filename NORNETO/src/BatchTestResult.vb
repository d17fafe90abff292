''' <summary>
''' Outcome of comparing batch result files: CompletedB(file, block) is True when result block
''' block + 1 of the compared file matched (ScratchWriter.CompareBatchFiles fills the last row).
''' </summary>
Public Class BatchTestResult
    Public CompletedB(,) As Boolean
End Class
