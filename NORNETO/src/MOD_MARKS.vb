''' <summary>
''' Queries a USB protection key through a shared ProtectionHelper to learn whether the key is
''' present, which of five modules it unlocks, whether it is a network key and how many network
''' seats are free. CheckMainVersion creates the helper on first use, so it must run before the
''' module, network and seat checks, which use the helper directly. The CheckCurrentUSBstatus
''' overloads chain these checks, set USBkeyFound and VersionIsNetwork, and build a two-line report.
''' </summary>
Module MOD_MARKS

    Public _protectionHelper As ProtectionHelper
    Public demoUPW As String = "YOUR_PROTECTION_PASSWORD" 'You have to set the same password that you used in ProtectionBuilder.
    Public Function CheckMainVersion() As Boolean

        ' The helper is created once here and reused by every later call in the module.
        If _protectionHelper Is Nothing Then _protectionHelper = New ProtectionHelper(Nothing)

        Dim res As Boolean
        ' Any exception is shown in a message box, and res keeps its default of False.
        Try
            res = _protectionHelper.checkBox()
        Catch ex As Exception
            MsgBox(ex.ToString, , "USB error")
        End Try
        Return res
    End Function


    ''' <summary>
    ''' Each CheckModuleN passes the ASCII bytes of demoUPW along with one Modules value, and the
    ''' five functions differ only in that value.
    ''' </summary>
    Public Function CheckModule1() As Boolean
        Dim res As Boolean
        res = _protectionHelper.checkModule(System.Text.Encoding.ASCII.GetBytes(demoUPW), ProtectionHelper.Modules.first)

        Return res
    End Function

    Public Function CheckModule2() As Boolean
        Dim res As Boolean
        res = _protectionHelper.checkModule(System.Text.Encoding.ASCII.GetBytes(demoUPW), ProtectionHelper.Modules.second)

        Return res
    End Function


    Public Function CheckModule3() As Boolean
        Dim res As Boolean
        res = _protectionHelper.checkModule(System.Text.Encoding.ASCII.GetBytes(demoUPW), ProtectionHelper.Modules.third)

        Return res
    End Function


    Public Function CheckModule4() As Boolean
        Dim res As Boolean
        res = _protectionHelper.checkModule(System.Text.Encoding.ASCII.GetBytes(demoUPW), ProtectionHelper.Modules.fourth)

        Return res
    End Function


    Public Function CheckModule5() As Boolean
        Dim res As Boolean
        res = _protectionHelper.checkModule(System.Text.Encoding.ASCII.GetBytes(demoUPW), ProtectionHelper.Modules.fifth)

        Return res
    End Function

    Public Function CheckNetworkVersion() As Boolean
        ' When PerformNetworkCheck is False, the helper is not queried and the function returns
        ' False.
        PerformNetworkCheck = CheckIfNetworkCheckCanBePerformed()

        Dim res As Boolean

        If PerformNetworkCheck Then res = _protectionHelper.isNetworkBox()

        Return res
    End Function


    Public Function CheckCurrentUSBstatus() As String

        VersionIsNetwork = CheckNetworkVersion()
        USBkeyFound = CheckMainVersion()

        If USBkeyFound Then
        End If

        Dim netMaxUsers As Integer
        If VersionIsNetwork And USBkeyFound Then CheckNetLicense(USBkeyFound, netMaxUsers)

        Dim s As String

        s = "USB Key found and is proper: " & USBkeyFound & vbCrLf

        SetLicReportStrings(s)
        s = s & "key is network: " & VersionIsNetwork

        Return s

    End Function

    Public Function CheckCurrentUSBstatus(ByRef s As String) As Boolean

        ' Here the key check runs first, so the helper exists by the time CheckNetworkVersion
        ' queries it.
        USBkeyFound = CheckMainVersion()
        If USBkeyFound = True Then
        End If
        VersionIsNetwork = CheckNetworkVersion()

        Dim netMaxUsers As Integer
        If VersionIsNetwork And USBkeyFound Then CheckNetLicense(USBkeyFound, netMaxUsers)

        s = "USB Key found and is proper: " & USBkeyFound & vbCrLf

        ' This is called between the two report lines, so anything it puts in s comes before the
        ' network line.
        SetLicReportStrings(s)
        s = s & "key is network: " & VersionIsNetwork


        If VersionIsNetwork Then

        End If

        Return USBkeyFound

    End Function

    Public Sub SetLicReportStrings(ByRef s As String)

    End Sub

    Public ShowActivateDialog As Boolean

    ''' <summary>
    ''' Reports the usable seat count through nNetMax and may clear USBfound; it does nothing when
    ''' no key was found.
    ''' </summary>
    Public Sub CheckNetLicense(ByRef USBfound As Boolean, ByRef nNetMax As Integer)
        If (Not USBfound) Then Exit Sub
        Dim tempMax As Byte
        tempMax = _protectionHelper.freeNetworkSeats()
        ' On the first call the license is locked and one fewer than the free seats is reported,
        ' so 5 free gives 4. The subtraction widens to Integer, so 0 free gives -1. firstRun is
        ' then cleared, so later calls report the raw count.
        If ProtectionHelper.firstRun Then
            _protectionHelper.lockLicense()
            nNetMax = tempMax - 1
            If (tempMax < 0) Then
                USBfound = False
                MsgBox(tempMaxNet, , ": Warning")
            End If
            ProtectionHelper.firstRun = False
        Else
            nNetMax = tempMax
        End If
    End Sub


    Public tempMaxNet As String = "Maximum number of network users has been reached."
    Public VerUBS As String

End Module
