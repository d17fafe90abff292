''' <summary>
''' Progress window shown while a calculation runs. The calculation writes its message into
''' TXT_Update and calls Refresh (Update_myCalcprogress) so the text is painted before the work goes
''' on.
''' </summary>
Public Class Calc_Update

    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()
        AddControlFormToXml(Me, xDoc, node)

    End Sub

    ''' <summary>
    ''' The window starts with the current calculation message. It is not shown here: the caller
    ''' calls Show.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()
        Try
            TXT_Update.Text = ModMain.Calc_Message
        Catch ex As Exception
        End Try
    End Sub

    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub

End Class
