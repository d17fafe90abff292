''' <summary>
''' Licence checks of the start-up gate and of the licence status dialog (FRM_Marks). A licence
''' is granted only by the licence service of the current mode: the USB protection key
''' (ProtectionHelper, through MOD_MARKS) or the cloud licence service (DXremote.dcloud).
''' </summary>
Module MOD_ecense

    ''' <summary>When True the start-up shows the PC activation form again after the check.</summary>
    Public GeneralDemoMode As Boolean = False
    ''' <summary>Text of the last licence check, shown by FRM_Marks.</summary>
    Public GeneralLicStatus As String = ""
    ''' <summary>
    ''' Set when SKIPSWCHK.TXT exists in the program folder: the software-key (PC activation)
    ''' route is not offered by the checks, only the USB key or the cloud service can license.
    ''' </summary>
    Public SKipSWCHK As Boolean = False

    ''' <summary>
    ''' Main licence check of the start-up loop. MessageS comes in as the text to show the user
    ''' (empty on the first pass) and goes out with the outcome; "Exit" asks the caller to end the
    ''' program without a further message. Returns True only when the licence service of the
    ''' current mode grants a licence.
    ''' </summary>
    Public Function CheckSoilSpecial(ByRef MessageS As String) As Boolean
        Dim Granted As Boolean = False
        Dim sKey As String = ""
        Select Case DXremote.LicenseMode
            Case LicenseModeEnum.CloudBased, LicenseModeEnum.None
                Granted = CheckCloudLicense(MessageS)
            Case LicenseModeEnum.SoftwareKey
                ' The software key is activated through FRM_ActivatePC_Guard, which the caller shows
                ' when this check fails; here only the USB key can confirm a licence.
                Granted = CheckSoilSpecialUBonly()
                If Not Granted Then
                    If SKipSWCHK Then
                        GeneralLicStatus = "Software key check skipped. " & GeneralLicStatus
                    Else
                        GeneralLicStatus = "Software key not activated. " & GeneralLicStatus
                    End If
                End If
            Case Else
                Granted = CheckSoilSpecialUBonly()
        End Select
        If Not Granted And MessageS <> "Exit" Then
            If MessageS <> "" Then GeneralLicStatus = MessageS & vbCrLf & GeneralLicStatus
        End If
        Return Granted
    End Function

    ''' <summary>
    ''' Licence check through the USB protection key only: key present and proper, and a network
    ''' seat for a network key (MOD_MARKS.CheckCurrentUSBstatus).
    ''' </summary>
    Public Function CheckSoilSpecialUBonly() As Boolean
        Dim s As String = ""
        Dim Found As Boolean
        Try
            If _protectionHelper Is Nothing Then _protectionHelper = New ProtectionHelper(demoUPW)
            Found = CheckCurrentUSBstatus(s)
        Catch ex As Exception
            Found = False
            s = "USB key check failed: " & ex.Message
        End Try
        If Found Then
            GeneralLicStatus = "Licensed (USB key)." & vbCrLf & s
        Else
            GeneralLicStatus = "License not found: no proper USB key." & vbCrLf & s
        End If
        Return Found
    End Function

    ''' <summary>
    ''' Cloud licence: granted only by the cloud licence service client created at start-up. The
    ''' client offers no licence grant, so no cloud licence is found.
    ''' </summary>
    Private Function CheckCloudLicense(ByRef MessageS As String) As Boolean
        If DXremote.dcloud Is Nothing Then
            GeneralLicStatus = "License not found: not connected to the cloud licence server."
            Return False
        End If
        GeneralLicStatus = "License not found: the cloud licence server granted no licence."
        Return False
    End Function

End Module
