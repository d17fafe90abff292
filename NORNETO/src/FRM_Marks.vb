Imports System.Windows.Forms
Imports System

Public Class FRM_Marks
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        
        ' Add any initialization after the InitializeComponent() call.
        _protectionHelper = New ProtectionHelper(demoUPW)

        Me.TXT_Status.Text = CheckCurrentUSBstatus()
        ' ShowDialog runs inside the constructor, so New does not return until the user closes the
        ' dialog; callers must not call Show or ShowDialog again.
        Me.ShowDialog()    'Set as modal to avoid user input before proper checking 
    End Sub
    ''' <summary>
    ''' IsTestB is an output: it receives the licence result after the dialog closes, not what the
    ''' caller passed in.
    ''' </summary>
    Sub New(ByRef IsTestB As Boolean)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _protectionHelper = New ProtectionHelper(demoUPW)
        Me.TXT_Status.Text = CheckCurrentUSBstatus()

        IsTestB = CheckSoilSpecialUBonly() 
        ' VALM is seeded here so the caller gets this result even if no button is pressed.
        Me.VALM = IsTestB
        Me.ShowDialog()    'Set as modal to avoid user input before proper checking 

        ' Read back after closing, because the check buttons may have overwritten VALM while the
        ' dialog was open.
        IsTestB = Me.VALM
    End Sub
    Public VALM As Boolean
    Private Sub BTN_Check_MainLicense_Click(sender As Object, e As EventArgs) Handles BTN_Check_MainLicense.Click
        USBkeyFound = CheckMainVersion()
        Dim USBserial As String
        ' USBserial is only assigned when a key was found, and only read in that same case.
        If USBkeyFound = True Then
            USBserial = _protectionHelper.GetUSBserial
        End If
        If USBkeyFound = True Then
            MsgBox("USB Key found with serial:" & USBserial)
        Else
            MsgBox("USB key does not match software")
        End If 
    End Sub

    Private Sub BTN_CheckALL_Click(sender As Object, e As EventArgs) Handles BTN_CheckALL.Click
        Me.TXT_Status.Text = CheckCurrentUSBstatus()
        Me.VALM = CheckSoilSpecialUBonly()         
    End Sub

    Private Sub BTN_CheckModule1_Click(sender As Object, e As EventArgs) 
        Dim CodeModule As String    ' Code module for check
        CodeModule = "Helical piles"

    End Sub

    Private Sub BTN_CheckModule2_Click(sender As Object, e As EventArgs) 
        Dim CodeModule As String    ' Code module for check
        CodeModule = "Regular pile types"
    End Sub

    Private Sub BTN_CheckModule_3_Click(sender As Object, e As EventArgs) 
        Dim CodeModule As String    ' Code module for check
        CodeModule = "Lateral analysis"
    End Sub

    Private Sub BTN_CheckNetworkUSB_Click(sender As Object, e As EventArgs) Handles BTN_CheckNetworkUSB.Click
        VersionIsNetwork = CheckNetworkVersion()
        If VersionIsNetwork = True Then
            MsgBox("Network key found with maximum users")
        Else
            MsgBox("USB key is not a network version")
        End If
    End Sub

    Private Sub BTN_PCGUARD_Click(sender As Object, e As EventArgs) Handles BTN_PCGUARD.Click
        Dim FRM_P As New FRM_ActivatePC_Guard
        Dim IsTestB As Boolean = FRM_P.VALlicensed
        Dim MSGB As String
        MSGB = "Program is not licensed (PCGC)"
        If IsTestB = True Then MSGB = "Program is licensed (PCGC)"
        MsgBox(MSGB, , "Trench: License check")
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles BTN_Check_License_Status.Click
        Dim IsTestB As Boolean
        Dim DescriptionStr As String = ""
        IsTestB = CheckSoilSpecial(DescriptionStr)

        Me.TXT_Status.Text = GeneralLicStatus
        ' VALM is refreshed so closing the dialog returns the latest check.
        Me.VALM = CheckSoilSpecialUBonly()
    End Sub
End Class
