''' <summary>
''' Splits a full path at its last backslash into a folder and a file name, shows only the file name
''' as its text, and rejoins the two to compare entries.
''' </summary>
Public Class RecentFile

    Private myFilePath As String
    Private myFileName As String

    Sub New(ByVal fileFullPath As String)
        ' The path must contain a backslash, or Substring(0, -1) throws; "C:\a\b.txt" gives folder
        ' "C:\a" and name "b.txt".
        Me.myFilePath = fileFullPath.Substring(0, fileFullPath.LastIndexOf("\"))
        Me.myFileName = fileFullPath.Substring(fileFullPath.LastIndexOf("\") + 1)
    End Sub

    ReadOnly Property FilePath() As String
        Get
            Return Me.myFilePath
        End Get
    End Property
    ReadOnly Property FileName() As String
        Get
            Return Me.myFileName
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return Me.myFileName
    End Function

    Public Function GetFullPath() As String
        Return Me.myFilePath & "\" & Me.myFileName
    End Function

    Public Overrides Function Equals(obj As Object) As Boolean
        If (TypeOf obj Is RecentFile) Then
            Dim rfObj As RecentFile = CType(obj, RecentFile)
            ' Entries match only when their rebuilt full paths are equal strings.
            If rfObj.GetFullPath = Me.GetFullPath Then
                Return True
            End If
        End If
        Return False
    End Function

End Class
