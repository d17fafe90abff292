' Stand-in for ProtectionHelper (the USB protection key vendor's helper class), written from the program's calls.
' No key device can be reached here, so every answer is the one a machine without the key gets:
' no key, no module, no network key, no free seats. It never reports a key.

''' <summary>
''' Access to the USB protection key. The password must match the one the key was programmed with.
''' </summary>
Public Class ProtectionHelper

    ''' <summary>Licensed modules stored on the key.</summary>
    Public Enum Modules
        first = 1
        second = 2
        third = 3
        fourth = 4
        fifth = 5
    End Enum

    ''' <summary>True until the program has locked a network seat in this process; set by the program.</summary>
    Public Shared firstRun As Boolean = True

    Private ReadOnly password As String

    Public Sub New(ByVal password As String)
        Me.password = password
    End Sub

    ''' <summary>A proper key (matching the password) is present. Without a key: False.</summary>
    Public Function checkBox() As Boolean
        Return KeyPresent()
    End Function

    ''' <summary>The given module is licensed on the key. Without a key: False.</summary>
    Public Function checkModule(ByVal password As Byte(), ByVal [module] As Modules) As Boolean
        ' No key is present, so no module can be licensed.
        Return False
    End Function

    ''' <summary>The key is a network key. Without a key: False.</summary>
    Public Function isNetworkBox() As Boolean
        ' Only a present key can be a network key; none is present.
        Return False
    End Function

    ''' <summary>Free seats of a network key. Without a key: 0.</summary>
    Public Function freeNetworkSeats() As Byte
        Return 0
    End Function

    ''' <summary>Takes a network seat. Without a key there is nothing to lock.</summary>
    Public Sub lockLicense()
    End Sub

    ''' <summary>Serial number of the key. Without a key: empty.</summary>
    Public Function GetUSBserial() As String
        Return ""
    End Function

    ' No key device is reachable from this stand-in.
    Private Function KeyPresent() As Boolean
        Return False
    End Function

End Class
