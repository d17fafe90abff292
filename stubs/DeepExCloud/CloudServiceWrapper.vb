' Stand-in for DeepExCloud.CloudServiceWrapper (the cloud licence service client), written from the program's calls.
Namespace DeepExCloud

    ''' <summary>
    ''' Client of the cloud licence service. The program only creates it (cloud licence mode);
    ''' this stand-in contacts no address and holds no licence, so creating it succeeds and
    ''' nothing is licensed through it.
    ''' </summary>
    Public Class CloudServiceWrapper

        Public Sub New()
        End Sub

    End Class

End Namespace
