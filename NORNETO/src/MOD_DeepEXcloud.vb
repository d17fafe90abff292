''' <summary>
''' Licence mode selection and the cloud licence service client of the start-up licence gate
''' (DeepMainElegant.Startup.vb). The mode starts as None, which the start-up turns into
''' CloudBased.
''' </summary>
Module MOD_DeepEXcloud

    ''' <summary>How the program is licensed.</summary>
    Public Enum LicenseModeEnum As Integer
        None = 0
        CloudBased = 1
        LocalUSB = 2
        SoftwareKey = 3
    End Enum

    ''' <summary>Licence state shared by the start-up gate and the licence checks.</summary>
    Public Class DXremote
        ''' <summary>Licensing method in use.</summary>
        Public Shared LicenseMode As LicenseModeEnum = LicenseModeEnum.None
        ''' <summary>Client of the cloud licence service; created by the start-up in cloud mode.</summary>
        Public Shared dcloud As DeepExCloud.CloudServiceWrapper
    End Class

End Module
