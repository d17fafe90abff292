' Reads machine identifiers through WMI (the C: volume serial number and a processor ID) and runs
' license checks that share the public flags declared below. GetMyLisence and GetMyLisenceRTOnly
' each default to True and return early when the build or unlock flags allow it; otherwise they
' clear CheckfromsourseB and build an .ini path inside ParentDirectory. ReadSfile is a separate
' check: it passes only when a text file under ParentDirectory holds one exact marker line.
Imports Microsoft.Win32
Imports System

Module MOD_Lisence
    ''' <summary>
    ''' Starts True; GetMyLisence sets it False once it gets past its early exits and builds the
    ''' file path.
    ''' </summary>
    Public IsFirstCheckLIC As Boolean = True
    ''' <summary>
    ''' Both license checks reset this to False; GetMyLisence does so only after its early exits.
    ''' </summary>
    Public CheckfromsourseB As Boolean = False
    Public sourseBtext As String
    Public SourceBauth As String
    Const AUTHID_RELEASE_COPY_PRO As Integer = 1
    Public Function GetMyLisenceFileUltraPro() As Boolean

        Try

            Exit Function
        Catch ex As Exception

        End Try
    End Function

    Public Function GetHDSerial() As String

        ' Queries WMI for drive C: only; if the volume serial is Nothing, the ToString call below
        ' throws.
        Dim disk As New Management.ManagementObject(
            "Win32_LogicalDisk.DeviceID=""C:""")
        Dim diskVSN As Management.PropertyData = disk.Properties("VolumeSerialNumber")


        GetHDSerial = diskVSN.Value.ToString()

    End Function
    Public Function GetCPUId() As String

        Dim processorId_Renamed As String = String.Empty
        Dim cpudetails As String = String.Empty
        Dim mc As New System.Management.ManagementClass("Win32_Processor")
        Dim moc As System.Management.ManagementObjectCollection = mc.GetInstances()
        Dim mo As System.Management.ManagementObject
        For Each mo In moc
            ' Only the first processor's ID is kept, so extra sockets are ignored; with no
            ' instances the result is an empty string.
            If processorId_Renamed = String.Empty Then
                processorId_Renamed = mo.Properties("ProcessorId").Value.ToString()
            End If
        Next
        GetCPUId = processorId_Renamed
    End Function
    Public Function CreateGenCode(ByVal s As String) As String
        Dim ss As String
        Dim tc As Integer
        Dim Lstr As Integer = s.Length
        For i As Integer = 0 To Lstr - 1
            ss = s.Substring(i, 1)
            tc = Rnd(60) + 14
        Next
    End Function

    Public Function GetMyLisence(ByVal ShowMSG As Boolean) As Boolean
        ' The result stays True unless the error branch below sets it False.
        GetMyLisence = True


        ' When VersionRelease is False, the check always passes and no other state is touched.
        If VersionRelease = False Then
            GetMyLisence = True
            Exit Function
        End If
        Err().Clear()
        If VersionUnlocked Then Exit Function


        CheckfromsourseB = False


        On Error Resume Next

        If Err().Number Then
            MsgBox("Unable to connect to the license server. Please contact your vendor.")
            GetMyLisence = False
            Exit Function
        End If
        Dim i As Long = 0

        Dim MyFilePath As String = ParentDirectory
        ' Drops one trailing backslash so the join below gives one separator, e.g. "C:\App\"
        ' becomes "C:\App\DEEP08mps2B.ini".
        Dim onePath As Integer = MyFilePath.LastIndexOf("\")
        If onePath = MyFilePath.Length - 1 Then
            MyFilePath = MyFilePath.Remove(onePath, 1)
        End If

        Dim MyFN As String = "DEEP08mps2B.ini"
        Dim MyP0 As String = "pentagon_,_object_CHLOROSIS"
        Dim MyP2 As String = "teachably_BURPED_CORSETING"
        Dim MyP20 As Long = 704519
        MyFN = MyFilePath + "\" + MyFN
        IsFirstCheckLIC = False

        Exit Function
    End Function
    ''' <summary>
    ''' Differs from GetMyLisence: it has no VersionRelease bypass, it clears CheckfromsourseB
    ''' before the VersionUnlocked exit, and it leaves IsFirstCheckLIC unchanged.
    ''' </summary>
    Public Function GetMyLisenceRTOnly(ByVal ShowMSG As Boolean) As Boolean
        GetMyLisenceRTOnly = True


        Err().Clear()

        CheckfromsourseB = False
        If VersionUnlocked Then Exit Function


        On Error Resume Next

        If Err().Number Then
            MsgBox("Unable to connect to the license server. Please contact your vendor.")
            GetMyLisenceRTOnly = False
        End If
        Dim i As Long = 0

        Dim MyFilePath As String = ParentDirectory
        Dim onePath As Integer = MyFilePath.LastIndexOf("\")
        If onePath = MyFilePath.Length - 1 Then
            MyFilePath = MyFilePath.Remove(onePath, 1)
        End If

        Dim MyFN As String = "DEEP08mpsr1.ini"
        Dim MyP0 As String = "dodGing_+_malamute_3_colliding"
        Dim MyP2 As String = "teachably_BURPED_CORSETING"
        Dim MyP20 As Long = 6996087
        MyFN = MyFilePath + "\" + MyFN


    End Function
    Public Function ReadSfile() As Boolean
        ReadSfile = False
        Dim Pinfo As String
        ' ParentDirectory is joined with no separator here, so it must already end in a backslash.
        Dim FN As String = ParentDirectory & "TXTdata\sfile.txt"

        Dim str As String
        Try
            ' File number 49 is closed first in case an earlier read left it open; the error is
            ' ignored if it was not open.
            FileClose(49)
        Catch ex As Exception

        End Try

        Try
            FileOpen(49, FN, OpenMode.Input)
            While Not EOF(49)              ' 检查自否到文件末。
                Pinfo = LineInput(49)        ' 将每一行读入变量中。
                ' Each line is followed by CRLF, so a one-line file "X" gives "X" & vbCrLf.
                str = str & Pinfo & vbCrLf      ' 串接成一长串
            End While

            ' Passes only if the file holds exactly this one line; a second line or a missing file
            ' leaves the result False.
            If str = "S010-D1023" & vbCrLf Then
                ReadSfile = True
            End If
        Catch ex As Exception

        End Try

        Try
            FileClose(49)
        Catch ex As Exception

        End Try


    End Function
End Module
